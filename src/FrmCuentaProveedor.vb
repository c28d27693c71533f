' Shows a supplier's account statement report for a chosen date range. The constructors store the
' session, the optional date bounds and the supplier. CargarReporte builds the report from those
' dates, that supplier and the id of CuentaProveedor, then hands it to the viewer. The report
' reloads when the search button is clicked or when this form's tab page becomes the selected tab.
Imports modEntities
Imports modReportes
Imports modEstilos

Public Class FrmCuentaProveedor

    Private _proveedor As proveedor
    Private _CuentaProveedor As cuenta

    Public ReadOnly Property Pestaña() As TabPage
        Get
            Return tbpCuenta
        End Get
    End Property


#Region "Constructores"
    Public Sub New(ByVal varSession As ClsVariablesSesion, ByVal desde As Date?, ByVal hasta As Date?)
        ' Delegates with no supplier, so the report later receives Nothing for it.
        MyClass.New(varSession, Nothing, desde, hasta)
    End Sub

    Public Sub New(ByVal varSession As ClsVariablesSesion, ByVal Proveedor As proveedor, ByVal desde As Date?, ByVal hasta As Date?)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Replaces the shared session instance, which the Load handler reads to apply styles.
        ClsVariablesSesion.Instancia = varSession

        ' Without a value, the picker keeps its designer default.
        If desde.HasValue Then
            Me.dtpDesdeCuenta.Value = desde.Value
        End If

        If hasta.HasValue Then
            Me.dtpHastaCuenta.Value = hasta.Value
        End If

        Me._proveedor = Proveedor
    End Sub

#End Region

#Region "Funciones"
    Public Sub FrmCuentaProveedor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
    End Sub

    Public Property CuentaProveedor As modEntities.cuenta

        Get
            ' Creating an empty account on first read keeps CargarReporte's read of the id from
            ' failing on Nothing.
            If _CuentaProveedor Is Nothing Then _CuentaProveedor = New cuenta()
            Return _CuentaProveedor
        End Get
        Set(value As modEntities.cuenta)
            _CuentaProveedor = value
        End Set

    End Property

    Public Sub CargarReporte()
        Dim reporte As New rptEstadoCuentaProveedor()

        'obtiene la cuenta del proveedor
        reporte.CargarDatos(Me.dtpDesdeCuenta.Value, Me.dtpHastaCuenta.Value, _proveedor, Nothing, True, Me.CuentaProveedor.id)

        'carga el reporte
        Me.rvCuenta.Report = reporte

        'refresca el reporte
        Me.rvCuenta.RefreshReport()
    End Sub

    Public Sub btnBuscarCuenta_Click(sender As Object, e As EventArgs) Handles btnBuscarCuenta.Click

        Me.CargarReporte()

    End Sub

    Public Sub tbcPestanias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcCuenta.SelectedIndexChanged
        ' Reloads only when this tab page is the selected tab of its parent TabControl; the click
        ' handler ignores its arguments, so passing Nothing is harmless.
        If TypeOf Pestaña.Parent Is TabControl AndAlso CType(Pestaña.Parent, TabControl).SelectedTab Is Pestaña Then
            btnBuscarCuenta_Click(Nothing, Nothing)
        End If
    End Sub

#End Region
End Class
