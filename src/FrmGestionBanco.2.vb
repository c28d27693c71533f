' Shows one bank account's purchase invoices, payment orders and account statement as tabs in a
' single maximized window. The constructor stores the account and picks the first supplier linked
' to its branch, if there is one. On load, three other forms are built with that supplier and
' account, and their tab pages are moved into this form's tab control. After that, selecting a tab
' runs the matching form's search.
Imports modEntities
Imports modTesoreria

Public Class FrmGestionBanco
    Dim Cls As New ClsBanco
    Friend WithEvents frmOP As FrmOrdenesDePago
    Friend WithEvents frmEC As FrmCuentaProveedor
    Friend WithEvents frmFac As FrmFacturasCompra
    ''' <summary>
    ''' Stays False until every tab is added, so selection changes raised while pages are being
    ''' added do not run searches on forms not yet created.
    ''' </summary>
    Dim refrescar As Boolean = False

    Public Sub New(bcoSucCta As banco_sucursal_cuenta)
        Me.InitializeComponent()

        Cls.BancoSucursalCuenta = bcoSucCta
        ' With no supplier on the branch, Cls.Proveedor keeps whatever default ClsBanco gives it.
        If Cls.BancoSucursalCuenta.Banco_sucursal.lst_Proveedor.Count > 0 Then Cls.Proveedor = Cls.BancoSucursalCuenta.Banco_sucursal.lst_Proveedor.First

        Me.WindowState = FormWindowState.Maximized

    End Sub

    Private Sub FrmGestionBanco_Load(sender As Object, e As EventArgs) Handles Me.Load

        AdecuarEstilos()
        AgregarPestanias()

        refrescar = True

        ' Runs the search for the tab selected at start, since no selection change follows the
        ' flag being set.
        tbcBanco_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    Private Sub AdecuarEstilos()
        modEstilos.ClsEstilo.AplicarEstilo(Me, Instancia)

        Me.Text &= " " & Cls.BancoSucursalCuenta.v_Descripcion

        modEstilos.ClsEstilo.AplicarPropiedad(lblTituloCuenta, "ForeColor", "ColorResaltado")
        lblTituloCuenta.Text = Cls.BancoSucursalCuenta.v_DescripcionLarga

    End Sub

    Private Sub AgregarPestanias()

        frmFac = New FrmFacturasCompra(Cls.Proveedor, Instancia)
        frmFac.CuentaAFiltrar = Cls.BancoSucursalCuenta.Cuenta
        ' The Load handler is called directly because this form is never shown; only its tab page
        ' is borrowed.
        frmFac.FrmFacturasCompra_Load(Nothing, Nothing)
        tbcBanco.TabPages.Add(frmFac.tbpFacturasCompra)


        frmOP = New FrmOrdenesDePago(Cls.Proveedor, Instancia)
        frmOP.cfg_mostrarFormasDePago = FrmOrdenesDePago.mostrarFormasDePago.MOSTRAR
        frmOP.CuentaProveedor = Cls.BancoSucursalCuenta.Cuenta
        frmOP.Iniciar()
        tbcBanco.TabPages.Add(frmOP.tbpPageOrdenesDePago)
        frmOP.cmsOrdenDePago.Items.Remove(frmOP.btnVincularRecibo)

        frmEC = New FrmCuentaProveedor(Instancia, Cls.Proveedor, Cls.FirstDay(DateTime.MinValue), Cls.LastDay(DateTime.MinValue))
        frmEC.FrmCuentaProveedor_Load(Nothing, Nothing)
        frmEC.CuentaProveedor = Cls.BancoSucursalCuenta.Cuenta
        tbcBanco.TabPages.Add(frmEC.tbpCuenta)

    End Sub

    Private Sub tbcBanco_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcBanco.SelectedIndexChanged
        If refrescar Then
            ' Cases match on tab page names, so the three names must differ or the first matching
            ' Case wins.
            Select Case tbcBanco.SelectedTab.Name

                Case frmFac.tbpFacturasCompra.Name
                    frmFac.btnBuscarFacturas_Click(Nothing, Nothing)

                Case frmOP.tbpPageOrdenesDePago.Name
                    frmOP.btnBuscarOrdenDePago_Click(Nothing, Nothing)

                Case frmEC.tbpCuenta.Name
                    frmEC.btnBuscarCuenta_Click(Nothing, Nothing)

            End Select
        End If
    End Sub

End Class
