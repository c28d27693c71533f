' Four constructors prepare the same purchase-registration form for different entry points: a
' plain or petty-cash expense, a typed purchase document, an existing invoice, or an intake line.
' Each one fills the shared Cls supplier and invoice state and the ClsCom communication line, sets
' flags, and then calls Inicializar. After that it trims tabs, disables panels and renames the
' form. nombreForm keeps the designer name before any rename. Me.Name ends as a key such as
' FrmGastos, FrmNotaCDCompra or FrmRegistracionServ, and the last assignment wins.
Imports modEntities
Imports modWebServices
Imports modFunciones
Imports modReportes
Imports modServicios
Imports modComunicacion
Imports System.Threading
Imports modStock
Imports modVentas
Imports modTesoreria
Imports modRecursos.Resources
Imports modTarjeta
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Data


Partial Public Class FrmRegistracionProv_2015
    Inherits System.Windows.Forms.Form

    Private ClsCom As New ClsComunicacion
    Private ClsServ As New ClsServicios
    Dim min As Integer = 26, max As Integer = 110


    ''' <summary>
    ''' Presupuesto
    ''' </summary>
    Public Sub New(ByVal Prov As modEntities.proveedor, Optional ByVal Comunic As modEntities.comunicacion = Nothing, Optional ByVal Conciliado As Boolean = True, Optional ByVal cajaChica As Boolean = False)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        nombreForm = Me.Name
        ' In petty-cash mode the payment-method group is shown and the payment-detail link is
        ' hidden; outside it the reverse holds.
        gbxFormaPago.Visible = cajaChica
        If cajaChica Then Me.Name = "FrmGastosCajaChica" Else Me.Name = "FrmGastos"
        lklDetallarPago.Visible = Not cajaChica
        Cls.Proveedor = Prov
        Cls.Factura.tipo_factura = "COMPRA"

        ClsCom.Comunicacion_linea.Comunicacion = Comunic
        Cls.Factura.conciliado = Conciliado
        Cls.Factura.v_real = True
        permitirColores = False
        Inicializar()
        ' These tabs are removed after Inicializar, so expense lines are the only line type
        ' offered.
        tbcLineas.TabPages.Remove(tbpMercaderia)
        tbcLineas.TabPages.Remove(tbpConcepto)
        tbcLineas.TabPages.Remove(tbpServicio)

    End Sub

    ''' <summary>
    ''' Orden de pago
    ''' </summary>
    Public Sub New(ByVal Prov As modEntities.proveedor, ByVal tipoFactura As String, Optional ByVal Comunic As modEntities.comunicacion = Nothing,
                   Optional ByVal Conciliado As Boolean = True, Optional ByVal Real As Boolean = True, Optional ByVal SoloComposturas As Boolean = False,
                   Optional ByVal permitirCambiarColor As Boolean = False)
        InitializeComponent()
        nombreForm = Me.Name
        Cls.Proveedor = Prov
        Cls.Factura.tipo_factura = tipoFactura
        ' Credit and debit purchase notes get their own form name, while nombreForm still holds
        ' the designer name.
        If tipoFactura = "NC COMPRA" Or tipoFactura = "ND COMPRA" Then Me.Name = "FrmNotaCDCompra"
        ClsCom.Comunicacion_linea.Comunicacion = Comunic
        Cls.Factura.conciliado = Conciliado
        Cls.Factura.v_real = Real
        ' These flags are assigned before Inicializar is called; azul is simply the inverse of
        ' Real.
        azul = Not Real
        composturas = SoloComposturas
        permitirColores = permitirCambiarColor
        Inicializar()
        ' Non-real registrations lock the red and green panels and use the FrmRegistracionOtra
        ' name.
        If Not Real Then
            pnlRojo.Enabled = False
            pnlVerde.Enabled = False
            Me.Name = "FrmRegistracionOtra"
        End If
        If SoloComposturas Then
            For Each pagTab As TabPage In tbcLineas.TabPages
                If pagTab IsNot tbpServicio And pagTab IsNot tbpConcepto Then tbcLineas.TabPages.Remove(pagTab)
            Next
            ' Service-only mode opens on the service tab and renames the form.
            tbcLineas.SelectedTab = tbpServicio
            Me.Name = "FrmRegistracionServ"
        End If
    End Sub

    Public Sub New(ByVal factura As modEntities.factura, Optional ByVal persistir As Boolean = True, Optional ByVal permitirCambiarColor As Boolean = False, Optional ByVal duplicarFactura As Boolean = False)
        InitializeComponent()
        nombreForm = Me.Name

        ' With persistir the form edits the result of Clone rather than the caller's instance;
        ' otherwise changes land directly on the passed invoice.
        If persistir Then Cls.Factura = factura.Clone Else Cls.Factura = factura
        ' The supplier is the first one of the invoice's entity; LINQ First throws if that list is
        ' empty.
        Cls.Proveedor = Cls.Factura.Entidad.lst_Proveedor.First
        ClsCom.Comunicacion_linea = Cls.Factura.Comunicacion_linea
        permitirColores = permitirCambiarColor
        Inicializar()
        guardar = persistir

        duplicarFact = duplicarFactura

        With Cls.Factura
            ' Any journal entry with reg_real False marks the invoice azul; with no extra invoices
            ' as well, the no-debt box is checked.
            If .Proceso.lst_libro_diario.Exists(Function(x) x.reg_real = False) Then
                azul = True
                If .lst_FacturaExtra.Count = 0 Then chkSinDeuda.Checked = True
            End If

            .v_real = .EsReal
            ' A duplicated invoice keeps its colour panels usable even when it is not real.
            If Not .v_real And Not duplicarFactura Then
                pnlRojo.Enabled = False
                pnlVerde.Enabled = False
                Me.Name = "FrmRegistracionOtra"
            End If

            ' Any line tied to an order (orden_id not 0) switches to service mode.
            composturas = .lst_FacturaLinea.Exists(Function(x) x.orden_id <> 0)
            If composturas Then Me.Name = "FrmRegistracionServ"

            ' With no line of gasto_tipo_id 0, including an invoice with no lines at all, only the
            ' expense tab remains.
            If Not .lst_FacturaLinea.Exists(Function(x) x.gasto_tipo_id = 0) Then
                tbcLineas.TabPages.Remove(tbpMercaderia)
                tbcLineas.TabPages.Remove(tbpConcepto)
                tbcLineas.TabPages.Remove(tbpServicio)
                Me.Name = "FrmGastos"
            End If

            If .lst_OrdenPagoLinea.Count > 0 Then
                ' Petty cash is recognised when the first payment-order line's order shares the
                ' invoice's process.
                If .lst_OrdenPagoLinea.First.Orden_pago.Proceso.proceso_id = .proceso_id Then
                    gbxFormaPago.Visible = True
                    Me.Name = "FrmGastosCajaChica"
                End If
            End If

            ' Only invoices already stored (id above 0) get a modification log text.
            If .id > 0 Then Cls.descripcionLog = "MODIFICACION FACTURA Nro: " + .nro_factura + " " + .fecha.ToShortDateString + ". Proveedor: " + Cls.Proveedor.v_ProveedorAyN + ". Importe: $" + .v_TotalFactura.ToString + ". Observ: " + .observacion

            ' Both spellings of the note types are accepted; this runs last, so it overrides
            ' earlier names.
            If .tipo_factura = "NC COMPRA" Or .tipo_factura = "ND COMPRA" Or .tipo_factura = "NC_COMPRA" Or .tipo_factura = "ND_COMPRA" Then Me.Name = "FrmNotaCDCompra"

        End With

    End Sub

    Public Sub New(ByVal mesaEntradaLinea As modEntities.mesa_entrada_linea, ByVal conciliado As Boolean, Optional permitirCambiarColor As Boolean = False)
        InitializeComponent()
        nombreForm = Me.Name
        Cls.MesaEntradaLinea = mesaEntradaLinea
        Cls.Factura.tipo_factura = "COMPRA"
        Cls.Factura.conciliado = conciliado
        Cls.Proveedor = mesaEntradaLinea.Proveedor
        ' The communication comes from the intake line's parent entry rather than from a caller
        ' argument.
        ClsCom.Comunicacion_linea.Comunicacion = mesaEntradaLinea.Mesa_entrada.Comunicacion_Linea.Comunicacion
        permitirColores = permitirCambiarColor
        Inicializar()
    End Sub

End Class
