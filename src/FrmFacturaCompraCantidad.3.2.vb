' Builds a purchase invoice, or a purchase credit note, for one supplier, and fills the form's
' header from that supplier. Each constructor first sets the document type, its row state and
' Cls.Proveedor, then calls Inicializar, which reads Cls.Proveedor to set the invoice's entity,
' letter and branch. The purchase-order constructor also gathers the lines of every selected order
' and sets each line's pending partial quantity. Settings read through parametro decide which
' remito and search controls appear.
Imports modEntities
Imports modFunciones
Imports modEstilos

Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds composite-format strings at field initialization; if decPrecio were 2 this yields
    ''' "{0:C2}", currency with two decimals.
    ''' </summary>
    Dim strFormatDec As String = "{0:C" & CStr(decPrecio) & "}"
    Dim strFormatDecImpuesto As String = "{0:C" & CStr(decImpuesto) & "}"
    Dim strFormatDecIva As String = "{0:C" & CStr(decIVA) & "}"

    ''' <summary>
    ''' Inicializa la factura a partir de las ordenes de compra seleccionadas
    ''' </summary>
    Public Sub New(ByVal LstOrdenCompra As List(Of ordencompra), ByVal conciliado As Boolean, ByVal proveedor As proveedor, VariableSesion As ClsVariablesSesion)


        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        Cls.Factura.tipo_factura = "COMPRA"
        Cls.Factura.EstadoFila = "N"c
        Cls.Factura.conciliado = conciliado
        Cls.Proveedor = proveedor

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        If Not LstOrdenCompra Is Nothing AndAlso LstOrdenCompra.Count > 0 Then
            ' Lines of all selected orders are appended into one shared list, in order, with no
            ' duplicate check.
            For Each vOC In LstOrdenCompra
                Cls.lstOrdenCompraLinea.AddRange(vOC.lst_OrdencompraLinea)
            Next

            For Each vLinea In Cls.lstOrdenCompraLinea
                ' Orders whose state is exactly "RECIBIDO" take their pending-to-receive quantity;
                ' orders in any other state take their pending-to-invoice quantity.
                vLinea.vCantidadPendienteParcialFact = If(vLinea.Ordencompra.estado = "RECIBIDO", vLinea.vCantidadPendienteARecibirFact, vLinea.v_CantidadPendienteFacturaLinea)
            Next
        End If
        ' Runs only after Cls.Proveedor is assigned, because Inicializar dereferences it
        ' immediately.
        Inicializar()
    End Sub
    Public Sub New(ByVal proveedor As proveedor, ByVal conciliado As Boolean, ByVal Tipofactura As String)


        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.Factura.tipo_factura = Tipofactura
        Cls.Factura.EstadoFila = "N"c
        Cls.Factura.conciliado = conciliado
        Cls.Proveedor = proveedor

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Inicializar()
    End Sub
    ''' <summary>
    ''' With esParcial False, builds a credit note from an existing invoice; with True, edits that
    ''' invoice in place.
    ''' </summary>
    Public Sub New(ByVal Fc As factura, Optional esParcial As Boolean = False)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        Me.esParcial = esParcial

        If Not Me.esParcial Then
            ' Two separate clones keep the source invoice untouched; NotaCredito keeps the
            ' original values while Factura is turned into a new "NC COMPRA" row.
            Cls.Factura = Fc.Clone()
            Cls.NotaCredito = Fc.Clone()
            Cls.Factura.tipo_factura = "NC COMPRA"
            Cls.Factura.conciliado = Cls.NotaCredito.conciliado
            ' First throws if the entity has no suppliers.
            Cls.Proveedor = Cls.NotaCredito.Entidad.lst_Proveedor.First
            Cls.Factura.EstadoFila = "N"c
        Else
            ' Uses the passed object itself, so edits made here show on the caller's instance, and
            ' it is marked "U" as an update.
            Cls.Factura = Fc
            Cls.Factura.tipo_factura = "COMPRA"
            Cls.Proveedor = Cls.Factura.Entidad.lst_Proveedor.First
            Cls.Factura.EstadoFila = "U"c
        End If

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        Inicializar()
    End Sub

    Private Sub Inicializar()

        dgvLineas.AutoGenerateColumns = False
        dgvFacturaImpuesto.AutoGenerateColumns = False

        Cls.Factura.Entidad = Cls.Proveedor.Entidad
        Cls.Factura.entidad_id = Cls.Proveedor.entidad_id

        ClsEstilo.AplicarPropiedad(Label22, "ForeColor", "ColorResaltado")
        ClsEstilo.AplicarPropiedad(lblTotalFactura, "ForeColor", "ColorResaltado")

        ' Letter by VAT condition, e.g. "MONOTRIBUTISTA" gives "C"; any unlisted value, including
        ' Nothing, falls through to "B".
        If Cls.Proveedor.condicioniva = "RESPONSABLE INSCRIPTO" Then
            Cls.Factura.tipo = "A"
        ElseIf Cls.Proveedor.condicioniva = "MONOTRIBUTISTA" Or Cls.Proveedor.condicioniva = "MONOTRIBUTO EVENTUAL" Or Cls.Proveedor.condicioniva = "EXENTO" Then
            Cls.Factura.tipo = "C"
        Else
            Cls.Factura.tipo = "B"
        End If

        ' The branch comes from the shared session instance.
        Cls.Factura.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id

        With Cls.Proveedor
            lbaRazonSocial.Text = .razon_social
            lbaLegajo.Text = .legajo
            lbaCuit.Text = .Entidad.cuil
            lbaTitular.Text = .Entidad.AyN
            lbaCuentaCte.Text = "al " & Cls.LastDay(Date.MinValue) & " " & .CuentaCte(Cls.LastDay(Date.MinValue))
        End With

        txtObservaciones.Text = Cls.Factura.observacion

        ' Reads the setting with default "NO"; the remito controls show only when the value is
        ' exactly "SI".
        If parametro.GetValor("CARGAR_REMITO_EN_FACTURALINEA_COMPRA", "NO", "Muestra los controles para cargar el numero de remito en una linea de factura de compra") = "SI" Then
            lblNroRemito.Visible = True
            txtNroRemito1.Visible = True
            txtNroRemito2.Visible = True
            nro_remito.Visible = True
        Else
            lblNroRemito.Visible = False
            txtNroRemito1.Visible = False
            txtNroRemito2.Visible = False
            nro_remito.Visible = False
        End If

        ' When the value is not "SI", buscaPorDesc and the label keep their current values.
        If parametro.GetValor("BUSCAR POR DESCRIPCION FAC COMPRA", "NO", "Busca por descripción en Factura Compra al presionar enter.  Por defecto busca por código.-") = "SI" Then
            Label13.Text = "Descr:"
            buscaPorDesc = True
        End If

        If esParcial Then
            ' Splits the stored number at the hyphen, e.g. "0001-00001234" gives "0001" and
            ' "00001234"; a number without a hyphen throws on index 1.
            txtComprobante1.Text = Cls.Factura.nro_factura.Split("-"c)(0)
            txtComprobante2.Text = Cls.Factura.nro_factura.Split("-"c)(1)
            'Deshabilito los campos que no se pueden modificar
            cbxTipo.Enabled = False
            ' Date, type and due date are locked for a partial invoice, and the date picker shows
            ' the stored date.
            dtpFecha.Enabled = False
            dtpFecha.Value = Cls.Factura.fecha
            chkVencimiento.Enabled = False
            dtpVencimiento.Enabled = False
        End If

    End Sub

    Private Sub InicializarComboBoxIva()
        With cbxIvaProducto
            ' Each IVA combo gets its own ListaIvaCompra(True) call, binds id as value and
            ' v_nombre as text, and is resized after binding.
            .DataSource = Cls.ListaIvaCompra(True)
            .ValueMember = "id"
            .DisplayMember = "v_nombre"
        End With
        FuncUtiles.cbxAjustaAncho(cbxIvaProducto)
        With cbxIvaConcepto
            .DataSource = Cls.ListaIvaCompra(True)
            .ValueMember = "id"
            .DisplayMember = "v_nombre"
        End With
        FuncUtiles.cbxAjustaAncho(cbxIvaConcepto)

        With cbxIvaGasto
            .DataSource = Cls.ListaIvaCompra(True)
            .ValueMember = "id"
            .DisplayMember = "v_nombre"
        End With
        FuncUtiles.cbxAjustaAncho(cbxIvaGasto)

    End Sub

End Class
