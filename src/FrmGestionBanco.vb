' Shows one bank branch account as a maximized form whose tabs are borrowed from three other
' forms: purchase invoices, payment orders and the supplier account statement. The constructor
' stores the account and its first linked supplier, Load applies styles and builds the tabs, and
' from then on every tab change reruns the search of the form that owns the selected page. The
' refrescar flag keeps that search from running until all three forms exist.
Imports modEntidad.ClsEntidades
Imports modEstilos.ClsEstilo
Imports modFunciones.ClsFunciones
Imports modEntities.ClsVariablesSesion

Public Class FrmGestionBanco
    Private Cls As New modTesoreria.ClsBanco

    'variables
    Friend WithEvents frmOP As FrmOrdenesDePago
    Friend WithEvents frmEC As FrmCuentaProveedor
    Friend WithEvents frmFac As FrmFacturasCompra
    Private refrescar As Boolean = False

    Public Sub New(ByVal bcoSucCta As modEntities.banco_sucursal_cuenta)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        Cls.BancoSucursalCuenta = bcoSucCta

        ' With no linked supplier, Cls.Proveedor keeps whatever ClsBanco holds by default, and
        ' that value is what the three embedded forms receive.
        If Cls.BancoSucursalCuenta.Banco_sucursal.lst_Proveedor.Count > 0 Then
            Cls.Proveedor = Cls.BancoSucursalCuenta.Banco_sucursal.lst_Proveedor.First
        End If

        Me.WindowState = FormWindowState.Maximized

    End Sub

    Private Sub FrmGestionBanco_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.AdecuarEstilos()
        Me.AgregarPestanias()

        ' Set only after AgregarPestanias, so any selection change raised while pages are added
        ' does nothing before frmOP and frmEC are created.
        Me.refrescar = True

        ' The handler ignores sender and e, so this runs the first search for whichever tab is
        ' selected after loading.
        Me.tbcBanco_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub AdecuarEstilos()

        AplicarEstilo(Me, Instancia)

        Me.Text = Me.Text & " " & Cls.BancoSucursalCuenta.v_Descripcion

        AplicarPropiedad(lblTituloCuenta, "ForeColor", "ColorResaltado")
        Me.lblTituloCuenta.Text = Cls.BancoSucursalCuenta.v_DescripcionLarga
    End Sub
    Private Sub AgregarPestanias()
        '*****************************************************************************************************
        '                            Pestaña panel facturas de compra
        '*****************************************************************************************************
        Me.frmFac = New FrmFacturasCompra(Cls.Proveedor, modEntities.ClsVariablesSesion.Instancia)
        frmFac.CuentaAFiltrar = Cls.BancoSucursalCuenta.Cuenta
        ' These forms are never shown, so their Load handlers are called directly before their tab
        ' pages are moved into tbcBanco.
        frmFac.FrmFacturasCompra_Load(Nothing, Nothing)
        Me.tbcBanco.TabPages.Add(frmFac.tbpFacturasCompra)
        '*****************************************************************************************************
        '                            Pestaña panel ordenes de pago
        '*****************************************************************************************************

        frmOP = New FrmOrdenesDePago(Cls.Proveedor, modEntities.ClsVariablesSesion.Instancia)
        frmOP.cfg_mostrarFormasDePago = FrmOrdenesDePago.mostrarFormasDePago.MOSTRAR
        frmOP.CuentaProveedor = Cls.BancoSucursalCuenta.Cuenta
        frmOP.Iniciar()
        Me.tbcBanco.TabPages.Add(frmOP.tbpPageOrdenesDePago)
        ' This view drops the link-receipt action from the payment-orders context menu.
        frmOP.cmsOrdenDePago.Items.Remove(frmOP.btnVincularRecibo)

        '*****************************************************************************************************
        '                           Pestaña Estado de cuenta
        '*****************************************************************************************************
        Me.frmEC = New FrmCuentaProveedor(modEntities.ClsVariablesSesion.Instancia,
                                              Cls.Proveedor,
                                              Cls.FirstDay, Cls.LastDay)
        frmEC.FrmCuentaProveedor_Load(Nothing, Nothing)
        ' Set after the load; the statement search only runs later, on tab selection.
        frmEC.CuentaProveedor = Cls.BancoSucursalCuenta.Cuenta
        Me.tbcBanco.TabPages.Add(frmEC.tbpCuenta)

    End Sub

    Private Sub tbcBanco_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbcBanco.SelectedIndexChanged

        If Me.refrescar Then

            ' Pages are matched by Name, so the three page names must differ; if they match, the
            ' first Case wins.
            Select Case Me.tbcBanco.SelectedTab.Name

                Case Me.frmFac.tbpFacturasCompra.Name
                    Me.frmFac.btnBuscarFacturas_Click(Nothing, Nothing)
                Case Me.frmOP.tbpPageOrdenesDePago.Name
                    Me.frmOP.btnBuscarOrdenDePago_Click(Nothing, Nothing)
                Case Me.frmEC.tbpCuenta.Name
                    Me.frmEC.btnBuscarCuenta_Click(Nothing, Nothing)

            End Select

        End If

    End Sub

End Class
