' Hosts the purchase-invoice tab. The constructors store the session, and optionally the supplier,
' before anything loads. Iniciar calls the form's load handler directly, so another form can drive
' this tab. setFechas can set the date filters before that load, and UbicarFactura reruns the
' search to select one invoice.
Imports Spire.Pdf
Imports Spire.Pdf.Widget
Imports modEntities.ClsFunciones
Imports modEntities.ClsMain
Imports modEntities
Partial Public Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

    Protected Friend WithEvents dgvFacturaImpuesto As System.Windows.Forms.DataGridView

    Dim bgsFacturas As New BindingSource
    Dim bgsDetalleF As New BindingSource
    Dim Cls As New ClsFacturasCompra
    Dim ClsEst As New modEstilos.ClsEstilo

    Dim marcaAzul = "*"

#Region "Seguridad x Jerarquia"

    ''' <summary>
    ''' Read once when the form is created, with 0 as the default; the parameter's own text defines
    ''' 1 as requiring authorization.
    ''' </summary>
    Private pideAutorizacion As Boolean = parametro.GetValor("FACTURAR COMPRA CON AUTORIZACION",
                                                      0,
                                                      "1= Controla Autorización al registrar Factura Compra y Caja Chica en Gestión de Proveedor --> Pestaña Facturas; 0= No controla autorización.")
    Dim ClsFactCompraCantidad As New ClsFacturaCompraCantidad
    Private CantDecimalesAMostrar As Integer = cfg_Configuracion.Param_CANTIDAD_DECIMALES_A_MOSTRAR_EN_CALCULOS

#End Region

    Public Sub New(ByVal Proveedor As proveedor, ByVal VariableDeSesion As ClsVariablesSesion)
        InitializeComponent()
        ' Replaces the shared session instance, so every later reader of
        ' ClsVariablesSesion.Instancia sees this session.
        ClsVariablesSesion.Instancia = VariableDeSesion
        Cls.Proveedor = Proveedor
    End Sub

    Public Sub Iniciar()
        FrmFacturasCompra_Load(Me, Nothing)
    End Sub

    Public Sub New(ByVal VariableDeSesion As ClsVariablesSesion)
        InitializeComponent()
        ClsVariablesSesion.Instancia = VariableDeSesion
    End Sub

    Public ReadOnly Property Pestaña() As TabPage
        Get
            Return Me.tbpFacturasCompra
        End Get
    End Property
    Public Sub RefrescarOrdenesEntrega()
        btnBuscarFacturas_Click(Nothing, Nothing)
    End Sub
    Public Sub setFechas(desde As Date, hasta As Date)
        ' A Date compared to Nothing matches its default value. An unset desde therefore discards
        ' the given hasta and uses a range from two months before today to one month after.
        If desde = Nothing Then
            desde = Cls.FirstDay(FechaHoy.AddMonths(-2))
            hasta = Cls.LastDay(FechaHoy.AddMonths(+1))
        End If
        Me.dtpDesde.Value = desde
        Me.dtpHasta.Value = hasta
    End Sub
    Public Sub Iniciar(desde As Date, hasta As Date)
        setFechas(desde, hasta)
        FrmFacturasCompra_Load(Me, Nothing)
    End Sub
    Public Sub UbicarFactura(unaFactura As factura)
        dtpDesde.Value = unaFactura.fecha
        dtpHasta.Value = unaFactura.fecha
        ' The range is narrowed to the invoice's own date, and the branch filter is set to 0
        ' before the search runs.
        cbxSucursales.SelectedValue = 0
        btnBuscarFacturas_Click(Nothing, Nothing)
        For Each fil As DataGridViewRow In dgvFacturas.SelectedRows
            fil.Selected = False
        Next
        For Each fil As DataGridViewRow In dgvFacturas.Rows
            ' Every bound row is cast to factura, and only the first row with a matching id is
            ' selected and made current.
            If CType(fil.DataBoundItem, factura).id = unaFactura.id Then
                fil.Selected = True
                dgvFacturas.CurrentCell = fil.Cells(colTipo.Index)
                Exit For
            End If
        Next
        ' Invoked explicitly after the search, even when no row matched.
        dgvFacturas_SelectionChanged(Nothing, Nothing)
    End Sub
End Class
