' Sets up a purchase invoice form through several constructors, one per entry path: editing an
' existing invoice, invoicing delivery notes, invoicing purchase orders, starting a blank invoice
' of a given type, and building a credit note or partial edit from an invoice. Each constructor
' fills the shared state in Cls (Factura, Proveedor, delivery note or order lines) and then calls
' Inicializar. Inicializar reads Cls.Proveedor, so every constructor must assign it first.
' InicializarComboBoxIva binds the three IVA combos and preselects the default rate on the product
' combo.
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports modEntidad
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modPermisos
Imports modTesoreria
Imports modVentas.FrmComprobantesPendientesVenta
Imports modRecursos

Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal factura As modEntities.factura, ByVal VariableSesion As ClsVariablesSesion)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        'Se utiliza este constructor para modificar el encabezado y detalle de Facturas de Compra
        Cls.Factura = factura
        ' First throws if the invoice's entity has no provider. This assignment must come before
        ' Inicializar, which reads Cls.Proveedor.
        Cls.Proveedor = Cls.Factura.Entidad.lst_Proveedor.First
        Inicializar()
        Cls.Factura.v_real = Not Cls.Factura.EsFicticia  'Esta propiedad de la factura se usa para definir si debe grabar en tabla cha o no
        With Cls.Factura
            ' The log text is built from the values as loaded, so it records the invoice as it was
            ' when the form opened. "U" then marks the row for update rather than insert.
            Cls.descripcionLog = "MODIFICACION FACTURA Nro: " & .nro_factura & " " & .fecha.ToShortDateString & ". Proveedor: " & Cls.Proveedor.v_ProveedorAyN & ". Importe: $" & .v_TotalFactura.ToString & ". Observ: " & .observacion
            .EstadoFila = "U"c
        End With
    End Sub

    Public Sub New(ByVal proveedor As proveedor, ByVal ListaRemito As List(Of modEntities.remito), ByVal conciliado As Boolean, ByVal VariableSesion As ClsVariablesSesion, Optional ByVal ServicioDeCompraMercaderia As Boolean = False, Optional ByVal NotaCredito As Boolean = False, Optional agrupado As Boolean = False)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.lstRemito = ListaRemito
        ' The lines of every selected delivery note are read through the session connection and
        ' merged into one list, so a single invoice can cover several notes.
        For Each r In ListaRemito
            Dim lstrlinea = remito_linea.FillListByRemito(r.id, ClsVariablesSesion.Instancia.getConn)
            Cls.lstRemitoLinea.AddRange(lstrlinea)
        Next
        ' Each line's working partial quantity starts at its current quantity still pending
        ' invoicing. The form can then change it without touching the source value.
        For Each l In Cls.lstRemitoLinea
            l.vCantidadPendienteParcialFL = l.v_CantidadPendienteFacturaLinea
        Next
        Agrupa = agrupado
        ' A credit note gets type "NC COMPRA". Otherwise the type is "COMPRA". Both are new rows
        ' ("N").
        If NotaCredito Then
            Cls.Factura.tipo_factura = "NC COMPRA"
        Else
            Cls.Factura.tipo_factura = "COMPRA"
        End If
        Cls.Factura.conciliado = conciliado
        Cls.Factura.EstadoFila = "N"c
        Cls.Proveedor = proveedor
        CargarServiocCompraMercaderia = ServicioDeCompraMercaderia

        Inicializar()
    End Sub

    Public Sub New(ByVal LstOrdenCompra As List(Of ordencompra), ByVal conciliado As Boolean, ByVal proveedor As proveedor, ByVal VariableSesion As ClsVariablesSesion)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.Factura.tipo_factura = "COMPRA"
        Cls.Factura.EstadoFila = "N"c
        Cls.Factura.conciliado = conciliado
        Cls.Proveedor = proveedor
        ' A Nothing or empty list leaves the order lines empty. Otherwise each line gets its
        ' pending-to-invoice quantity computed before the form is shown.
        If LstOrdenCompra IsNot Nothing AndAlso LstOrdenCompra.Count > 0 Then
            For Each orden In LstOrdenCompra
                Cls.lstOrdenCompraLinea.AddRange(orden.lst_OrdencompraLinea)
            Next
            For Each OrdenCompraLinea In Cls.lstOrdenCompraLinea
                OrdenCompraLinea.vCantidadPendienteParcialFact = ClsFacturaCompraCantidad.CantidadPendienteFacturar(OrdenCompraLinea)
            Next
        End If

        Inicializar()
    End Sub

    ''' <summary>
    ''' Starts a blank new invoice with the type supplied by the caller and no preloaded lines.
    ''' </summary>
    Public Sub New(ByVal proveedor As proveedor, ByVal conciliado As Boolean, ByVal Tipofactura As String)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.Factura.tipo_factura = Tipofactura
        Cls.Factura.EstadoFila = "N"c
        Cls.Factura.conciliado = conciliado
        Cls.Proveedor = proveedor
        Inicializar()
    End Sub

    Public Sub New(ByVal Fc As factura, Optional ByVal esParcial As Boolean = False)
        InitializeComponent()

        Me.esParcial = esParcial
        ' In the credit note path, Factura and NotaCredito each receive a clone of the given
        ' invoice. Factura becomes the new "NC COMPRA" row, while NotaCredito keeps the source
        ' values that conciliado and the provider are read from.
        If Not Me.esParcial Then
            Cls.Factura = Fc.Clone
            Cls.NotaCredito = Fc.Clone
            Cls.Factura.tipo_factura = "NC COMPRA"
            Cls.Factura.conciliado = Cls.NotaCredito.conciliado
            Cls.Proveedor = Cls.NotaCredito.Entidad.lst_Proveedor.First
            Cls.Factura.EstadoFila = "N"c
        Else
            ' In the partial path the given invoice is edited in place, not cloned, and saved as
            ' an update.
            Cls.Factura = Fc
            Cls.Factura.tipo_factura = "COMPRA"
            Cls.Proveedor = Cls.Factura.Entidad.lst_Proveedor.First
            Cls.Factura.EstadoFila = "U"c
        End If
        Inicializar()
    End Sub

    Private Sub Inicializar()
        dgvLineas.AutoGenerateColumns = False
        dgvFacturaImpuesto.AutoGenerateColumns = False

        ' The invoice's entity always comes from the provider, which overrides any entity the
        ' invoice already had.
        Cls.Factura.Entidad = Cls.Proveedor.Entidad
        Cls.Factura.entidad_id = Cls.Proveedor.entidad_id
        ClsEstilo.AplicarPropiedad(Label22, "ForeColor", "ColorResaltado")
        ClsEstilo.AplicarPropiedad(lblTotalFactura, "ForeColor", "ColorResaltado")
        ' The letter comes from the provider's IVA condition. For example, "RESPONSABLE INSCRIPTO"
        ' gives "A" and "EXENTO" gives "C". Any other value, including an empty one, falls to "B".
        Select Case Cls.Proveedor.condicioniva
            Case "RESPONSABLE INSCRIPTO"
                Cls.Factura.tipo = "A"
            Case "MONOTRIBUTISTA", "MONOTRIBUTO EVENTUAL", "EXENTO"
                Cls.Factura.tipo = "C"
            Case Else
                Cls.Factura.tipo = "B"
        End Select

        Cls.Factura.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
        With Cls.Proveedor
            lbaRazonSocial.Text = .razon_social
            lbaLegajo.Text = .legajo
            lbaCuit.Text = .Entidad.cuil
            lbaTitular.Text = .Entidad.AyN
            ' Shows the provider's current account balance as at Cls.LastDay.
            lbaCuentaCte.Text = "al " & Cls.LastDay & " " & .CuentaCte(Cls.LastDay)
        End With
        txtObservaciones.Text = Cls.Factura.observacion
        ' Only the exact value "SI" shows the delivery note number controls. A missing parameter
        ' falls back to "NO", which hides them.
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

        If parametro.GetValor("BUSCAR POR DESCRIPCION FAC COMPRA", "NO", "Busca por descripción en Factura Compra al presionar enter.  Por defecto busca por código.-") = "SI" Then
            Label13.Text = "Descr:"
            buscaPorDesc = True
        End If
        If esParcial Then
            ' The number is expected in the form "point-number". For example, "0003-00000125"
            ' gives "0003" and "00000125". A number without a dash makes index (1) throw.
            txtComprobante1.Text = Cls.Factura.nro_factura.Split("-"c)(0)
            txtComprobante2.Text = Cls.Factura.nro_factura.Split("-"c)(1)
            cbxTipo.Enabled = False
            dtpFecha.Enabled = False
            dtpFecha.Value = Cls.Factura.fecha
            chkVencimiento.Enabled = False
            dtpVencimiento.Enabled = False
        End If
    End Sub

    Private Sub InicializarComboBoxIva()
        Dim ivaPorDefecto As String
        With cbxIvaProducto
            .DataSource = Cls.ListaIvaCompra(True)
            .ValueMember = "id"
            .DisplayMember = "v_nombre"
            FuncUtiles.cbxAjustaAncho(cbxIvaProducto)
            ivaPorDefecto = parametro.GetValor("IVA COMPRA POR DEFECTO", "21", "Porcentaje de iva a tomar por defecto en facturas de COMPRA cuando no está definido en sus componentes de costos.")
            If IsNumeric(ivaPorDefecto) Then
                ' Rates are compared rounded to two decimals, so "21" matches 21.0. A non-numeric
                ' parameter or a rate not in the list leaves the combo's default selection
                ' unchanged.
                Dim IvaDef = Cls.ListaIvaCompra(True).Find(Function(i) Math.Round(i.v_PorcIva, 2) = Math.Round(CDbl(ivaPorDefecto), 2))
                If IvaDef IsNot Nothing Then
                    cbxIvaProducto.SelectedItem = IvaDef
                End If
            End If

        End With
        ' The concept and expense combos are bound the same way, each through a separate
        ' ListaIvaCompra(True) call. They get no default rate preselected.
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
