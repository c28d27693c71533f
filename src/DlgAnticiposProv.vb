' Shows a supplier's advance journal entries in the inherited customer instalment dialog: the
' constructor stores the filters, and loading the form runs the search that fills the grid.
Imports MySql.Data.MySqlClient
Imports modFunciones
Imports modEntities
Imports modTesoreria
Public Class DlgAnticiposProv
    Inherits DlgCuotasCliente
    Private ClsProv As ClsPagosProveedores = New ClsPagosProveedores
    Private cuenta As cuenta
    ''' <summary>
    ''' Nullable so the reconciliation filter can be left unset; it is passed unchanged to
    ''' CargarAnticipos.
    ''' </summary>
    Private conciliado As Boolean?
    Public Sub New(ClsVarSes As ClsVariablesSesion, proveedor As proveedor, cuenta As cuenta, Optional conciliado As Boolean? = Nothing, Optional blacklist_libro_diario As List(Of libro_diario) = Nothing)
        MyBase.New(ClsVariablesSesion.Instancia, True, True, False)
        InitializeComponent()
        ClsProv.Proveedor = proveedor
        Me.cuenta = cuenta
        Me.conciliado = conciliado
        ClsProv.lst_LibroDiarioBlack = blacklist_libro_diario
        Me.AgruparPorCuenta = AgruparPorCuenta
    End Sub
    Private Sub DlgCuenta_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Anticipos de Proveedor " + ClsProv.Proveedor.v_ProveedorAyN
        ' Runs the search with Nothing arguments so the grid is filled when the dialog opens.
        btnBuscar_Click(Nothing, Nothing)

    End Sub
    Protected Sub btnBuscar_Click(sender As Object, e As EventArgs)
        ClsProv.CargarAnticipos(cuenta, conciliado, True)
        ' Shared with the inherited Cls so the base dialog sees the loaded entries.
        Cls.lst_LibroDiario = ClsProv.lst_LibroDiario
        dgvCuotas.DataSource = New SortList(Of libro_diario)(Cls.lst_LibroDiario)
    End Sub

End Class
