' Drives the purchase-invoice side of the program. It keeps the invoice being edited along with
' its lines, taxes, provider and the loaded remitos and purchase orders. It builds invoice lines
' from those sources or from cheques and product selections, and writes the result to the
' database. PersistirFacturaCompra and PersistirNotaCredDebCantidad insert the header before its
' lines, match each line's quantity against the pending quantities of the loaded remito and
' purchase-order lines, and then hand the invoice to ClsCompraContable. ActualizarComponentesCosto
' rewrites a product's cost and price components for each price list when a save asks for it.
' AnularFactura reverses an invoice with counter-entries, EliminarFactura deletes it with its
' dependants, and FacturaLineasSource and its companions mirror the lines into per-grid
' DataTables.
Imports modEntities
Imports Telerik.WinControls.UI
Imports MySql.Data.MySqlClient
Imports modReportes
Imports modVentas
Imports modComunicacion
Imports modServicios
Imports modWebServices
Imports modFunciones

''' <summary>
''' Every entity and list property below follows one pattern: a getter that finds its field Nothing
''' creates an empty instance, so readers never get Nothing. Callers reset an entity to a blank one
''' by assigning Nothing and reading it again, which CargarOrdenEnFactura and AgregarLineas rely on.
''' Each Insert, Update and Delete in the class is given Me.getConn and Me.gettrn, so they all run
''' on whatever connection and transaction that pair supplies.
''' </summary>
Public Class ClsFacturaCompraCantidad
    Inherits ClsMain
    Private _Factura As factura
    Private _FacturaLinea As factura_linea
    Private _FacturaImpuesto As factura_impuesto
    Private _Remito As remito
    Private _Producto As producto
    Private _Pago As pago
    Private _Proveedor As proveedor
    Private _NotaCredDeb As factura
    Private _NotaCredito As factura
    Private _NotaDebito As factura
    Private _ProductoCalculo As producto_calculo
    ''' <summary>
    ''' Filled by AnularFactura and EliminarFactura with the text stored in the log row (and, for
    ''' annulment, in the communication line and the new process), and left there for the caller to
    ''' read afterwards.
    ''' </summary>
    Public Property descripcionLog As String
    Private _CredDebTipo As cred_deb_tipo
    Private _OrdenCompra As ordencompra
    Private _Ficha As Tab
    ''' <summary>
    ''' Holds the pair of flags that the Ficha property hands out.
    ''' </summary>
    Public Structure Tab
        Dim EstadoInicial As Boolean
        Dim Visible As Boolean
    End Structure
    Private _lstProducto As List(Of producto)
    Private _lstDebCred As List(Of cred_deb_tipo)
    Private _lstRemito As List(Of remito)
    Private _lstRemitoLinea As List(Of remito_linea)
    Private _lstOrdenCompraLinea As List(Of ordencompra_linea)
    ''' <summary>
    ''' Caches one DataTable per grid, keyed by TableName equal to the grid's Name. The table field
    ''' below points at whichever table FacturaLineasSource or FacturaLineasSourceNC loaded last,
    ''' and every ActualizarSource overload writes into that one.
    ''' </summary>
    Private listaTablas As New List(Of DataTable)
    Private table As New DataTable
    Private tableNC As New DataTable
    Private listaTablasNC As New List(Of DataTable)
    ''' <summary>
    ''' The getter first overwrites the stored _Ficha with its two arguments and then returns it.
    ''' Because Tab is a Structure, the caller receives a copy, so editing the returned fields does
    ''' not change _Ficha; only the setter replaces it. For example, reading Ficha(True, False)
    ''' returns EstadoInicial True and Visible False, and leaves _Ficha holding those same values.
    ''' </summary>
    Public Property Ficha(estadoInicial As Boolean, visible As Boolean) As Tab
        Get
            _Ficha.EstadoInicial = estadoInicial
            _Ficha.Visible = visible
            Return _Ficha
        End Get
        Set(value As Tab)
            _Ficha = value
        End Set
    End Property
    Public Property CredDebTipo As cred_deb_tipo
        Get
            If _CredDebTipo Is Nothing Then _CredDebTipo = New cred_deb_tipo
            Return _CredDebTipo
        End Get
        Set(value As cred_deb_tipo)
            _CredDebTipo = value
        End Set
    End Property
    Public Property Producto As producto
        Get
            If _Producto Is Nothing Then _Producto = New producto
            Return _Producto
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property
    Public Property ProductoCalculo As producto_calculo
        Get
            If _ProductoCalculo Is Nothing Then _ProductoCalculo = New producto_calculo
            Return _ProductoCalculo
        End Get
        Set(value As producto_calculo)
            _ProductoCalculo = value
        End Set
    End Property

    Public Property FacturaLinea As factura_linea
        Get
            If _FacturaLinea Is Nothing Then _FacturaLinea = New factura_linea
            Return _FacturaLinea
        End Get
        Set(value As factura_linea)
            _FacturaLinea = value
        End Set
    End Property
    Public Property FacturaImpuesto As factura_impuesto
        Get
            If _FacturaImpuesto Is Nothing Then _FacturaImpuesto = New factura_impuesto
            Return _FacturaImpuesto
        End Get
        Set(value As factura_impuesto)
            _FacturaImpuesto = value
        End Set
    End Property
    Public Property Factura As factura
        Get
            If _Factura Is Nothing Then _Factura = New factura
            Return _Factura
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property
    Public Property Pago As pago
        Get
            If _Pago Is Nothing Then _Pago = New pago
            Return _Pago
        End Get
        Set(value As pago)
            _Pago = value
        End Set
    End Property

    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property
    Public Property NotaCredDeb As factura
        Get
            If _NotaCredDeb Is Nothing Then _NotaCredDeb = New factura
            Return _NotaCredDeb
        End Get
        Set(value As factura)
            _NotaCredDeb = value
        End Set
    End Property
    Public Property NotaCredito As factura
        Get
            If _NotaCredito Is Nothing Then _NotaCredito = New factura
            Return _NotaCredito
        End Get
        Set(value As factura)
            _NotaCredito = value
        End Set
    End Property
    Public Property NotaDebito As factura
        Get
            If _NotaDebito Is Nothing Then _NotaDebito = New factura
            Return _NotaDebito
        End Get
        Set(value As factura)
            _NotaDebito = value
        End Set
    End Property
    Public Property Remito As remito
        Get
            If _Remito Is Nothing Then _Remito = New remito
            Return _Remito
        End Get
        Set(value As remito)
            _Remito = value
        End Set
    End Property

    Public Property OrdenCompra As ordencompra
        Get
            If _OrdenCompra Is Nothing Then _OrdenCompra = New ordencompra
            Return _OrdenCompra
        End Get
        Set(value As ordencompra)
            _OrdenCompra = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced as a whole by every FindProductos and FindProductosFiltros call, so it always holds
    ''' the result of the latest search.
    ''' </summary>
    Public Property lstProducto As List(Of producto)
        Get
            If _lstProducto Is Nothing Then _lstProducto = New List(Of producto)
            Return _lstProducto
        End Get
        Set(value As List(Of producto))
            _lstProducto = value
        End Set
    End Property
    Public Property lstDebCred As List(Of cred_deb_tipo)
        Get
            If _lstDebCred Is Nothing Then _lstDebCred = New List(Of cred_deb_tipo)
            Return _lstDebCred
        End Get
        Set(value As List(Of cred_deb_tipo))
            _lstDebCred = value
        End Set
    End Property
    Public Property lstRemito As List(Of remito)
        Get
            If _lstRemito Is Nothing Then _lstRemito = New List(Of remito)
            Return _lstRemito
        End Get
        Set(value As List(Of remito))
            _lstRemito = value
        End Set
    End Property
    ''' <summary>
    ''' The remito lines being invoiced. Both persist methods lower each line's
    ''' vCantidadPendienteParcialFL as they assign quantities and nothing in this class raises it
    ''' again, so the counter carries over between invoice lines within one save.
    ''' </summary>
    Public Property lstRemitoLinea As List(Of remito_linea)
        Get
            If _lstRemitoLinea Is Nothing Then _lstRemitoLinea = New List(Of remito_linea)
            Return _lstRemitoLinea
        End Get
        Set(value As List(Of remito_linea))
            _lstRemitoLinea = value
        End Set
    End Property
    ''' <summary>
    ''' Purchase-order lines used by CargarOrdenEnFactura to create invoice lines, and by
    ''' PersistirFacturaCompra, which consumes their vCantidadPendienteParcialFact counter in the
    ''' same way that remito lines are consumed.
    ''' </summary>
    Public Property lstOrdenCompraLinea As List(Of ordencompra_linea)
        Get
            If _lstOrdenCompraLinea Is Nothing Then _lstOrdenCompraLinea = New List(Of ordencompra_linea)
            Return _lstOrdenCompraLinea
        End Get
        Set(value As List(Of ordencompra_linea))
            _lstOrdenCompraLinea = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the calculation rows of the current line's product whose type name is "flete" in any
    ''' letter case, because the stored name is lowered before the comparison.
    ''' </summary>
    Public Function CargarListaOtrosCalculos() As List(Of producto_calculo)
        Return Me.FacturaLinea.Producto.lstProductoCalculo.FindAll(Function(x) x.Tipo_producto_calculo.tipo.ToLower = "flete")
    End Function

    ''' <summary>
    ''' Flips the sign of every line price in place, so calling it twice restores the original
    ''' amounts.
    ''' </summary>
    Public Sub ImportesNegativos()
        For Each fl As factura_linea In Factura.lst_FacturaLinea
            fl.precio *= -1
        Next
    End Sub
    ''' <summary>
    ''' Collapses the invoice lines into one entry per product, summing their quantities and taking
    ''' the Producto of the first line in each group. Example: lines for product 7 with quantities 2
    ''' and 3 plus one line for product 9 with quantity 1 give two entries, 7 with 5 and 9 with 1.
    ''' </summary>
    Public Function BlackList() As List(Of producto_cantidad)
        Dim newList As New List(Of producto_cantidad)
        For Each linea As KeyValuePair(Of Decimal, producto) In (From fl In Factura.lst_FacturaLinea
                                                                Group fl By fl.producto_id Into grupo = Group
                                Select New KeyValuePair(Of Decimal, producto)(grupo.Sum(Function(x) x.cantidad), grupo.First.Producto))
            Dim producto_cantidad As New producto_cantidad
            producto_cantidad.producto_id = linea.Value.id
            producto_cantidad.Producto = linea.Value
            producto_cantidad.v_CantidadSeleccionada = linea.Key
            newList.Add(producto_cantidad)
        Next

        Return newList
    End Function
    ''' <summary>
    ''' Builds the VAT choices for a purchase. An in-memory 0% entry comes first unless
    ''' incluirIvaCero is False, followed by the catalog taxes whose group is IVA and whose type is
    ''' CREDITO, both compared in upper case.
    ''' </summary>
    Public Function ListaIvaCompra(Optional ByVal incluirIvaCero As Boolean = True) As List(Of impuesto)
        Dim lstImpe As New List(Of impuesto)
        If incluirIvaCero Then
            lstImpe.Add(New impuesto() With {.valor = 0, .nombre = "IVA", .grupo = "IVA"})
        End If
        lstImpe.AddRange(ClsEnumerados.Instancia.lst_impuesto.Where(Function(imp) imp.grupo.ToUpper = "IVA" And imp.tipo.ToUpper = "CREDITO").ToList())
        Return lstImpe
    End Function
    ''' <summary>
    ''' Prepares the current invoice to act as a credit or debit note. NotaCredDeb is set to the
    ''' same Factura object rather than a copy, so the changes made here are also visible through
    ''' Factura.
    ''' </summary>
    Public Sub CrearNotaCredDeb()
        NotaCredDeb = Factura
        For Each linea As factura_linea In NotaCredDeb.lst_FacturaLinea
            ' Every line is moved to the first currency in the catalog list.
            linea.moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
            Dim c As New cred_deb
            c.Factura_linea = linea
            c.factura_linea_id = linea.id
            ' The note's own line starts as a clone with its id cleared, so that it is treated as
            ' a row that has not been saved yet, while Factura_linea keeps the original line.
            c.Cred_Deb_Linea = linea.Clone
            c.Cred_Deb_Linea.id = 0
            c.cred_deb_linea_id = 0
            ' The reason dialog appears only for lines that have no cred_deb yet, so calling this
            ' method a second time neither asks again nor adds duplicates. Cancelling the dialog
            ' stores an empty reason.
            If linea.lst_CredDeb.Count = 0 Then
                Dim frmMotivoNC As New FrmMotivoNC(linea.descripcion)
                If frmMotivoNC.ShowDialog = DialogResult.OK Then
                    c.observaciones = frmMotivoNC.Tag
                Else
                    c.observaciones = ""
                End If
                linea.lst_CredDeb.Add(c)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Saves the current invoice as a new document. It inserts a process, then a cloned header,
    ''' then one clone per live line, and links each new line to its original through the line's
    ''' cred_deb. It also links the new lines to pending remito quantities, records rejected cheques
    ''' as returned to the provider, copies the taxes, marks the remitos delivered and posts the
    ''' accounting.
    ''' </summary>
    Public Sub PersistirNotaCredDebCantidad()
        ' The process row is inserted first because the header needs its id in proceso_id.
        Dim proceso As New proceso(Factura.tipo_factura, Factura.nro_factura, Factura.fecha, "") With {.observacion = Factura.observacion}
        proceso.Insert(Me.getConn, Me.gettrn)
        Dim nfactura As New factura
        nfactura = Factura.Clone
        nfactura.proceso_id = proceso.id
        nfactura.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
        nfactura.Insert(Me.getConn, Me.gettrn)
        ' The in-memory line list of the new header is emptied only after the header insert. It is
        ' then refilled with the newly inserted line clones, so nfactura ends up listing rows that
        ' carry real ids.
        nfactura.lst_FacturaLinea.Clear()
        With Factura
            For Each fl As factura_linea In .lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
                ' Expects every live line to carry a CredDeb. factura_linea_id is taken from the
                ' original line that cred_deb points to, and cred_deb_linea_id from the clone just
                ' inserted.
                Dim cd As cred_deb = fl.CredDeb
                Dim nfl As New factura_linea
                nfl = fl.Clone
                nfl.factura_id = nfactura.id
                nfl.moneda_id = fl.moneda_id
                nfl.Insert(Me.getConn, Me.gettrn)
                cd.factura_linea_id = cd.Factura_linea.id
                cd.cred_deb_linea_id = nfl.id
                ' The link row is written only when the original line exists in the database (id
                ' above 0), so lines that were never saved get a new line but no cred_deb row.
                If cd.factura_linea_id > 0 Then
                    cd.Insert(Me.getConn, Me.gettrn)
                End If
                ' Spreads the line quantity over the pending remito lines of the same product in
                ' list order. Example: a line of 10 against pending 4 and 8 links 4 from the first
                ' (pending becomes 0, 6 left) and 6 from the second (pending becomes 2, loop
                ' ends). A later invoice line of the same product then starts from that remaining
                ' 2.
                If lstRemitoLinea.Any Then
                    Dim fact_linea As Decimal = nfl.cantidad
                    'Vamos recorriendo el deposito desde el más viejo al más nuevo
                    'Para ir actualizando la cantidad vendida y el stock pendiente de las líneas de movimiento
                    'de los remitos.
                    'Si la cantidad vendida llega a ser igual a la cantidad de la fcLinea quiere decir que
                    'se armo el batch asociado a la fcLinea
                    For Each rl As remito_linea In lstRemitoLinea.FindAll(Function(x) x.vCantidadPendienteParcialFL > 0 AndAlso x.producto_id = nfl.producto_id)
                        Dim fclin_rlin As New factura_linea_remito_linea
                        If rl.vCantidadPendienteParcialFL >= fact_linea Then
                            fclin_rlin.remito_linea_id = rl.id
                            fclin_rlin.factura_linea_id = nfl.id
                            fclin_rlin.cantidad = fact_linea
                            fclin_rlin.Insert(Me.getConn, Me.gettrn)
                            ' The line takes the remito number of the first remito it is linked
                            ' to, and only while the number is still "-" or empty. A line spread
                            ' over several remitos therefore shows just the first one.
                            If nfl.nro_remito = "-" Or nfl.nro_remito = "" Then
                                nfl.nro_remito = fclin_rlin.Remito_linea.Remito.num_remito
                                nfl.Update(Me.getConn, Me.gettrn)
                            End If
                            rl.vCantidadPendienteParcialFL -= fact_linea
                            Exit For
                        Else
                            fclin_rlin.remito_linea_id = rl.id
                            fclin_rlin.factura_linea_id = nfl.id
                            fclin_rlin.cantidad = rl.vCantidadPendienteParcialFL
                            fclin_rlin.Insert(Me.getConn, Me.gettrn)
                            If nfl.nro_remito = "-" Or nfl.nro_remito = "" Then
                                nfl.nro_remito = fclin_rlin.Remito_linea.Remito.num_remito
                                nfl.Update(Me.getConn, Me.gettrn)
                            End If
                            rl.vCantidadPendienteParcialFL -= rl.vCantidadPendienteParcialFL
                            fact_linea -= fclin_rlin.cantidad
                            If fact_linea <= 0 Then
                                Exit For
                            End If
                        End If
                    Next
                End If
                'Si tiene cheque rechazado lo actualizo a en poder del proveedor
                If fl.Cheque_Movimiento.Cheque.id > 0 Then
                    With fl.Cheque_Movimiento
                        .cheque_id = .Cheque.id
                        .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                        .movimiento_estado_id = movimiento_estado.getIdEstado("EN PROVEEDOR - RECHAZADO", "NEUTRO")
                        .fechahora = ClsMain.FechaHora
                        .factura_linea_id = nfl.id
                        .Insert(Me.getConn, Me.gettrn)
                        ' rechazado is given exactly the movement's fechahora. EliminarFactura
                        ' compares these two values to decide whether to reset the cheque when
                        ' this movement is removed.
                        .Cheque.rechazado = .fechahora
                        .Cheque.Update(Me.getConn, Me.gettrn)
                    End With
                End If
                nfactura.lst_FacturaLinea.Add(nfl)
            Next
            ' Only taxes not marked "D" are copied, and each is re-pointed at the new header
            ' before it is inserted.
            For Each fi As factura_impuesto In .lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
                With fi
                    .factura_id = nfactura.id
                    .Insert(Me.getConn, Me.gettrn)
                End With
            Next
            ' Every loaded remito is stamped as delivered at the current time, whether or not any
            ' of its lines received a quantity above.
            If lstRemito.Count > 0 Then
                For Each rm As remito In lstRemito
                    rm.entregado = ClsMain.FechaHora
                    rm.Update(Me.getConn, Me.gettrn)
                Next
            End If
        End With
        ' The new ids are copied back to Factura before the accounting call, so ClsCompraContable
        ' works with the persisted header and process rather than the unsaved source.
        Factura.id = nfactura.id
        Factura.proceso_id = nfactura.proceso_id
        ClsCompraContable.CompraContable_nueva(Factura, ClsEnumerados.Instancia.lst_Moneda.First, ClsVariablesSesion.Instancia)
    End Sub
    ''' <summary>
    ''' Saves Factura according to its EstadoFila: "N" inserts it, and "U" with an id updates it.
    ''' Any other state skips the header and goes straight to the lines. Lines are then saved and
    ''' matched against remito and purchase-order quantities, costs are updated on request, and
    ''' taxes are synced. The accounting runs last unless guardaParcial is set. idListaPrecio is not
    ''' read here.
    ''' </summary>
    Public Sub PersistirFacturaCompra(Optional ByVal actualizarCosto As Boolean = False, Optional ByVal idListaPrecio As Integer = 0, Optional ByVal lstFlAct As List(Of factura_linea) = Nothing, Optional ByVal guardaParcial As Boolean = False, Optional ByVal monedaCargaId As Integer = 1)
        With Factura
            ' For a new invoice, the process row is inserted first so its id can go into
            ' proceso_id. The branch and user come from the session, and the header id comes from
            ' the value Insert returns.
            If Factura.EstadoFila = "N" Then
                'ALTA
                'GENERO EL PROCESO
                Dim proceso As New proceso("REGISTRO FACTURA COMPRA", "", Nothing, "") With {.fecha_operacion = .fecha}
                .proceso_id = proceso.Insert(Me.getConn, Me.gettrn)
                .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                .id = .Insert(Me.getConn, Me.gettrn)
            ElseIf (Factura.EstadoFila = "U" And Factura.id > 0) Then
                'MODIFICACION
                'VALIDACION PARA EVITAR POSIBLES INCONSISTENCIAS EN LA BASE DE DATOS
                'VERIFICA QUE NO EXISTA REMITO_LINEA EN FCLINEA
                If Not .lst_FacturaLinea.Exists(Function(x) x.lst_factura_Linea_Remito_Linea.Any) Then
                    ActualizarFacturaCompra()
                Else
                    .Update(Me.getConn, Me.gettrn)
                End If
                ' The process timestamp is refreshed on every update so that it reflects the
                ' latest edit.
                Factura.Proceso.fechahora = ClsMain.FechaHora
                Factura.Proceso.Update(Me.getConn, Me.gettrn)
            End If

            ' The filtered copy is taken up front with ToList, so lines marked "D" are neither
            ' saved nor matched. Every line is forced to the first catalog currency before
            ' InsertUpdate.
            For Each fl As factura_linea In .lst_FacturaLinea.Where(Function(l) l.EstadoFila <> "D").ToList()
                fl.factura_id = Factura.id
                fl.moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                fl.InsertUpdate(Me.getConn, Me.gettrn)
                ' Same spreading rule as in PersistirNotaCredDebCantidad. Example: a line of 5
                ' with one pending remito line of 8 links 5 and leaves 3 pending for the next line
                ' of the same product in this save. A line of quantity 0 still records one link of
                ' 0 against the first matching remito line.
                If lstRemitoLinea.Any Then
                    Dim fact_linea As Decimal = fl.cantidad
                    'Vamos recorriendo el deposito desde el más viejo al más nuevo
                    'Para ir actualizando la cantidad vendida y el stock pendiente de las líneas de movimiento
                    'de los remitos.
                    'Si la cantidad vendida llega a ser igual a la cantidad de la fcLinea quiere decir que
                    'se armo el batch asociado a la fcLinea
                    For Each rl As remito_linea In lstRemitoLinea.FindAll(Function(x) x.vCantidadPendienteParcialFL > 0 AndAlso x.producto_id = fl.producto_id)
                        Dim fl_rl As New factura_linea_remito_linea
                        If rl.vCantidadPendienteParcialFL >= fact_linea Then
                            fl_rl.remito_linea_id = rl.id
                            fl_rl.factura_linea_id = fl.id
                            fl_rl.cantidad = fact_linea
                            fl_rl.Insert(Me.getConn, Me.gettrn)
                            If fl.nro_remito = "-" Or fl.nro_remito = "" Then
                                fl.nro_remito = fl_rl.Remito_linea.Remito.num_remito
                                fl.Update(Me.getConn, Me.gettrn)
                            End If
                            rl.vCantidadPendienteParcialFL -= fact_linea
                            Exit For
                        Else
                            fl_rl.remito_linea_id = rl.id
                            fl_rl.factura_linea_id = fl.id
                            fl_rl.cantidad = rl.vCantidadPendienteParcialFL
                            fl_rl.Insert(Me.getConn, Me.gettrn)
                            If fl.nro_remito = "-" Or fl.nro_remito = "" Then
                                fl.nro_remito = fl_rl.Remito_linea.Remito.num_remito
                                fl.Update(Me.getConn, Me.gettrn)
                            End If
                            rl.vCantidadPendienteParcialFL -= rl.vCantidadPendienteParcialFL
                            fact_linea -= fl_rl.cantidad
                            If fact_linea <= 0 Then
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Purchase-order lines are consumed the same way through
                ' vCantidadPendienteParcialFact. Example: a line of 6 against order lines pending
                ' 2 and 10 links 2 and 4, which leaves 6 pending on the second. No remito number
                ' is involved here.
                If lstOrdenCompraLinea.Any Then
                    Dim fact_linea As Decimal = fl.cantidad
                    'Vamos recorriendo los ordenes desde el más viejo al más nuevo
                    'Para ir actualizando la cantidad vendida de las líneas de las ordenes.
                    'Si la cantidad vendida llega a ser igual a la cantidad de la fcLinea quiere decir que
                    'se armo el batch asociado a la fcLinea
                    For Each rl As ordencompra_linea In lstOrdenCompraLinea.FindAll(Function(x) x.vCantidadPendienteParcialFact > 0 AndAlso x.producto_id = fl.producto_id)
                        Dim fl_rl As New ordencompra_linea_comprobante_linea
                        If rl.vCantidadPendienteParcialFact >= fact_linea Then
                            fl_rl.ordencompra_linea_id = rl.id
                            fl_rl.factura_linea_id = fl.id
                            fl_rl.cantidad = fact_linea
                            fl_rl.Insert(Me.getConn, Me.gettrn)
                            rl.vCantidadPendienteParcialFact -= fact_linea
                            Exit For
                        Else
                            fl_rl.ordencompra_linea_id = rl.id
                            fl_rl.factura_linea_id = fl.id
                            fl_rl.cantidad = rl.vCantidadPendienteParcialFact
                            fl_rl.Insert(Me.getConn, Me.gettrn)
                            rl.vCantidadPendienteParcialFact -= rl.vCantidadPendienteParcialFact
                            fact_linea -= fl_rl.cantidad
                            If fact_linea <= 0 Then
                                Exit For
                            End If
                        End If
                    Next
                End If
                'Inserto/actualizo los precios para las distintas listas de precio
                If fl.producto_id > 0 And actualizarCosto Then
                    If lstFlAct.Exists(Function(x) x.producto_id = fl.producto_id) Then
                        ActualizarComponentesCosto(fl, monedaCargaId)
                    End If
                End If
            Next
            ' Unlike the lines, taxes marked "D" are deleted here after their factura_id is
            ' cleared. All other taxes are attached to the header and inserted or updated.
            For Each fi As factura_impuesto In .lst_FacturaImpuesto
                If fi.EstadoFila = "D" Then
                    fi.factura_id = 0
                    fi.Delete(Me.getConn, Me.gettrn)
                Else
                    fi.factura_id = Factura.id
                    fi.InsertUpdate(Me.getConn, Me.gettrn)
                End If
            Next
        End With
        ' guardaParcial skips the accounting step only. Header, lines, links, costs and taxes have
        ' already been written by this point.
        If Not guardaParcial Then
            Dim mon As New moneda
            mon = ClsEnumerados.Instancia.lst_Moneda.First
            ClsCompraContable.CompraContable_nueva(Factura, mon, ClsVariablesSesion.Instancia)
        End If
    End Sub

    ''' <summary>
    ''' Converts one imported JSON purchase into an unsaved factura of type COMPRA. It copies the
    ''' header, the load currency and its rate, and one line per JSON line. Nothing is written to
    ''' the database here.
    ''' </summary>
    Public Function CargarFacturaFromImportFcCompraJson(ByVal fac_json As fc_compra_json) As factura
        Dim facImp As New factura
        With facImp
            .nro_factura = fac_json.nro_factura
            .fecha = fac_json.vFecha
            .tipo = fac_json.tipo
            .tipo_factura = "COMPRA"
            .vMonedaCargaIdAdic = fac_json.MonedaCarga.id
            .vCotizacionAdic = fac_json.MonedaCarga.cotizacion
            For Each fcLinImpJs As fc_compra_json.ln_fc_compra In fac_json.lineas
                Dim fcLin As New factura_linea
                With fcLin
                    .cod_bar = fcLinImpJs.codigo
                    .producto_id = fcLinImpJs.producto_id
                    .Producto = fcLinImpJs.npProducto
                    .gasto_tipo_id = fcLinImpJs.gasto_tipo_id
                    .Gasto_tipo = fcLinImpJs.npGastoTipo
                    .vencimiento = fcLinImpJs.npVencimientoGasto
                    .sucursal_id = fcLinImpJs.npSucursalGastoId
                    .cantidad = fcLinImpJs.vCantDecimal
                    .descripcion = fcLinImpJs.descripcion
                    .precio = fcLinImpJs.vImporteSinBonificacionDec
                    .iva = fcLinImpJs.iva
                    .bonificacion = fcLinImpJs.vBonificacionDec
                    ' The bonus type is upper-cased so that later comparisons do not depend on the
                    ' case used in the file.
                    .vTipoBonif = fcLinImpJs.tipo_bonificacion.ToUpper
                    'Asignamos el tipo de iva adicional de la línea importada
                    .vTipoIvaAdic = fcLinImpJs.npImpIva.vTipoIvaAdic
                    .npImpIva = fcLinImpJs.npImpIva
                End With
                facImp.lst_FacturaLinea.Add(fcLin)
            Next
        End With
        Return facImp

    End Function
    ''' <summary>
    ''' For each price list of the line, this rebuilds the product's calculation rows for gross
    ''' cost, VAT, luxury tax, utility, sale price and freight. It then recalculates the product and
    ''' any products in its cost group. Existing rows are reused, duplicates are marked "D", and
    ''' missing rows are created through crearComponentePC. A monedaCargaId of 0 is treated as 1.
    ''' </summary>
    Public Sub ActualizarComponentesCosto(ByVal fl As factura_linea, ByVal monedaCargaId As Integer)
        If monedaCargaId = 0 Then monedaCargaId = 1
        Dim o_ClsProd As New ClsProducto
        ' Takes a snapshot of the company's current rows before clearing the product's list. From
        ' here on the list holds only rows touched by this call, and because it is cleared once,
        ' rows accumulate across all price lists.
        Dim lstPcActualmente As List(Of producto_calculo) = fl.Producto.lstProductoCalculo.FindAll(Function(x) x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id)
        fl.Producto.lstProductoCalculo.Clear()
        ' With no price list chosen on the line, only the configured default list is processed.
        If fl.vListaPrecioActualizar Is Nothing OrElse fl.vListaPrecioActualizar.Count = 0 Then
            fl.vListaPrecioActualizar.Add(cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO)
        End If
        For Each lp In fl.vListaPrecioActualizar
            With lp
                ' These two start as Nothing on every pass, so a row from one price list is not
                ' carried into the next.
                Dim pcUtilidad As producto_calculo = Nothing
                Dim pcPrecioVenta As producto_calculo = Nothing
                'Actualizamos el costo bruto
                'Si costo bruto se encuentra en el formulario
                If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc As tipo_producto_calculo) tpc.tipo = "COSTO BRUTO" AndAlso tpc.formacalculo = "Importe") Then
                    Dim tpcCosto As tipo_producto_calculo = fl.vListaTipoProdCalculoActualizar.Where(Function(c) c.tipo = "COSTO BRUTO" AndAlso c.formacalculo = "Importe").First
                    Dim pc As New producto_calculo

                    If lstPcActualmente.FindAll(Function(x) x.tipo_producto_calculo_id = tpcCosto.id AndAlso x.lista_precio_id = .id).Count > 1 Then
                        pc = Nothing
                        For Each pcBorrar In lstPcActualmente.FindAll(Function(x) x.tipo_producto_calculo_id = tpcCosto.id AndAlso x.lista_precio_id = .id).ToList()
                            pcBorrar.EstadoFila = "D"
                            fl.Producto.lstProductoCalculo.Add(pcBorrar)
                        Next
                    Else
                        pc = lstPcActualmente.Find(Function(x) x.tipo_producto_calculo_id = tpcCosto.id AndAlso x.lista_precio_id = .id)
                    End If
                    If pc Is Nothing Then
                        Call crearComponentePC(fl, pc, tpcCosto, monedaCargaId, lp.id)
                    End If
                    If Not pc Is Nothing Then
                        pc.moneda_id = monedaCargaId
                        pc.importe = fl.vCostoBrutoAct
                        fl.Producto.lstProductoCalculo.Add(pc)
                    End If
                End If
                '
                'IVA
                If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc As tipo_producto_calculo) tpc.tipo = "IVA" AndAlso tpc.formacalculo = "Porcentaje") Then
                    Dim tpcIva As tipo_producto_calculo = fl.vListaTipoProdCalculoActualizar.Where(Function(c) c.tipo = "IVA" AndAlso c.formacalculo = "Porcentaje").First
                    Dim pc As producto_calculo = lstPcActualmente.Find(Function(x) x.tipo_producto_calculo_id = tpcIva.id AndAlso x.lista_precio_id = lp.id)
                    'Si no tenía un iva asignado y se pone un iva distinto a 0% y gravado
                    'se crea el iva
                    If pc Is Nothing AndAlso (fl.v_ivaAct > 0 OrElse Not fl.vTipoIvaAdic = "G") Then
                        Call crearComponentePC(fl, pc, tpcIva, ClsEnumerados.Instancia.lst_Moneda.First.id, lp.id)
                    End If
                    'Si no es nulo el iva
                    If Not pc Is Nothing Then
                        'Si el iva actualmente vale 0% se actualiza ese valor
                        pc.moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                        pc.importe = fl.v_ivaAct
                        'Si el iva tiene algun tipo de Iva Adicional se asigna el nuevo calculo del iva
                        If Not fl.vTipoIvaAdic = "G" Then
                            pc.vTipoIvaAdic = fl.vTipoIvaAdic
                        Else
                            pc.vTipoIvaAdic = ""
                        End If
                        fl.Producto.lstProductoCalculo.Add(pc)
                    End If
                End If
                'Suntuario
                If ClsEnumerados.Instancia.lst_impuesto.Exists(Function(x) x.grupo = "SUNTUARIO") Then
                    If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc As tipo_producto_calculo) tpc.tipo = "SUNTUARIO" AndAlso tpc.formacalculo = "Porcentaje") Then
                        Dim tpcSuntuario As tipo_producto_calculo = fl.vListaTipoProdCalculoActualizar.Where(Function(c) c.tipo = "SUNTUARIO" AndAlso c.formacalculo = "Porcentaje").First
                        Dim pcSuntuario As producto_calculo = lstPcActualmente.Find(Function(x) x.tipo_producto_calculo_id = tpcSuntuario.id AndAlso x.lista_precio_id = lp.id)
                        If pcSuntuario Is Nothing AndAlso fl.suntuario > 0 Then
                            Call crearComponentePC(fl, pcSuntuario, tpcSuntuario, ClsEnumerados.Instancia.lst_Moneda.First.id, lp.id)
                        End If
                        'Si no es nulo el suntuario
                        If Not pcSuntuario Is Nothing Then
                            pcSuntuario.moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                            pcSuntuario.importe = fl.suntuario
                            fl.Producto.lstProductoCalculo.Add(pcSuntuario)
                        End If
                    End If
                End If
                'Determino si la utilidad o precio lo calculamos con el porcentaje que viene del archivo o importe fijo
                Dim vDefinePrecioNuevo As Boolean = fl.vAdicPrecioCalculadoNuevo
                '1) Utilidad: si el precio no lo toma del archivo pero tiene utilidad adic. nueva y precio prov se calcula
                If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc As tipo_producto_calculo) tpc.tipo = "UTILIDAD" AndAlso tpc.formacalculo = "Porcentaje") Then
                    Dim tpcUtilidad As tipo_producto_calculo = fl.vListaTipoProdCalculoActualizar.Where(Function(c) c.tipo = "UTILIDAD" AndAlso c.formacalculo = "Porcentaje").First
                    'Se agrega el porcentaje de utilidad adicional si lo importó
                    If fl.vAdicUtilidad > 0 Then
                        vDefinePrecioNuevo = True
                    End If
                    'Cuando la utilidad tuviera distinto nombre
                    Dim vIsAdicUtilidad As Boolean = fl.vLstNombresAdicionales().Exists(Function(x) x Like factura_linea.vNombreAdicUtilidad)
                    pcUtilidad = lstPcActualmente.Find(Function(x) x.tipo_producto_calculo_id = tpcUtilidad.id AndAlso x.lista_precio_id = lp.id)
                    Dim vImporteUtil As Decimal = fl.vAdicUtilidad
                    If pcUtilidad Is Nothing AndAlso vDefinePrecioNuevo Then
                        Call crearComponentePC(fl, pcUtilidad, tpcUtilidad, ClsEnumerados.Instancia.lst_Moneda.First.id, lp.id)
                    End If
                    If Not pcUtilidad Is Nothing Then
                        If vIsAdicUtilidad Then
                            pcUtilidad.moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                            pcUtilidad.importe = vImporteUtil
                            fl.Producto.lstProductoCalculo.Add(pcUtilidad)
                        End If
                    End If
                Else
                    ' When utility is not among the types to update, pcUtilidad is still Nothing
                    ' from the start of this pass. A new row is then created with the type of the
                    ' product's first existing percentage UTILIDAD row, which the product must
                    ' therefore already have.
                    If pcUtilidad Is Nothing AndAlso vDefinePrecioNuevo Then
                        Dim tpcUtilMon1 As producto_calculo = lstPcActualmente.Where(Function(c) c.Tipo_producto_calculo.tipo = "UTILIDAD" AndAlso c.Tipo_producto_calculo.formacalculo = "Porcentaje").First
                        Call crearComponentePC(fl, pcUtilidad, tpcUtilMon1.Tipo_producto_calculo, ClsEnumerados.Instancia.lst_Moneda.First.id, lp.id)
                        fl.Producto.lstProductoCalculo.Add(pcUtilidad)
                    End If
                End If
                ' The sale-price flag mirrors the utility one. It starts as the opposite of the
                ' calculated-price flag and is forced on by an imported fixed price above 0.
                ' Unlike utility, the sale price keeps the load currency.
                Dim vDefinePrecioFijo As Boolean = Not fl.vAdicPrecioCalculadoNuevo
                '2) Precio de venta
                If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc As tipo_producto_calculo) tpc.tipo = "PRECIO VENTA" AndAlso tpc.formacalculo = "Importe") Then
                    Dim tpcPrecioVenta As tipo_producto_calculo = fl.vListaTipoProdCalculoActualizar.Where(Function(c) c.tipo = "PRECIO VENTA" AndAlso c.formacalculo = "Importe").First
                    'Se agrega el precio fijo nuevo si lo importó
                    If fl.vAdicPrecioFijoNuevo > 0 Then
                        vDefinePrecioFijo = True
                    End If
                    'Cuando lo importamos
                    Dim vIsAdicPrecioNuevo As Boolean = fl.vLstNombresAdicionales().Exists(Function(x) x Like factura_linea.vNombreAdicPrecioFijoNuevo)
                    pcPrecioVenta = lstPcActualmente.Find(Function(x) x.tipo_producto_calculo_id = tpcPrecioVenta.id AndAlso x.lista_precio_id = lp.id)
                    Dim vImportePrecioNuevo As Decimal = fl.vAdicPrecioFijoNuevo
                    If pcPrecioVenta Is Nothing AndAlso vDefinePrecioFijo Then
                        Call crearComponentePC(fl, pcPrecioVenta, tpcPrecioVenta, monedaCargaId, lp.id)
                    End If
                    If Not pcPrecioVenta Is Nothing Then
                        If vIsAdicPrecioNuevo Then
                            pcPrecioVenta.moneda_id = monedaCargaId
                            pcPrecioVenta.importe = vImportePrecioNuevo
                            fl.Producto.lstProductoCalculo.Add(pcPrecioVenta)
                        End If
                    End If
                Else
                    If pcPrecioVenta Is Nothing AndAlso vDefinePrecioFijo Then
                        Dim tpcPrecioFijoMon1 As producto_calculo = lstPcActualmente.Where(Function(c) c.Tipo_producto_calculo.tipo = "PRECIO VENTA" AndAlso c.Tipo_producto_calculo.formacalculo = "Importe").First
                        Call crearComponentePC(fl, pcPrecioVenta, tpcPrecioFijoMon1.Tipo_producto_calculo, monedaCargaId, lp.id)
                        fl.Producto.lstProductoCalculo.Add(pcPrecioVenta)
                    End If
                End If
                'Si se define el precio matenemos la utilidad y cambiamos el precio variable a no
                'Si se define la utilidad mantenemos el precio fijo y cambiamos la utilidad  variable a no
                If fl.vAdicPrecioCalculadoNuevo Then 'se asigna el precio fijo como calculado
                    pcUtilidad.define_precio = True
                    If Not pcPrecioVenta Is Nothing Then pcPrecioVenta.define_precio = False
                Else 'se asigna la utilidad como calculada
                    pcPrecioVenta.define_precio = True
                    If Not pcUtilidad Is Nothing Then pcUtilidad.define_precio = False
                End If
                'flete
                If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc As tipo_producto_calculo) tpc.tipo = "FLETE" AndAlso tpc.formacalculo = "Porcentaje") Then
                    Dim tpcFlete As tipo_producto_calculo = fl.vListaTipoProdCalculoActualizar.Where(Function(c) c.tipo = "FLETE" AndAlso c.formacalculo = "Porcentaje").First
                    Dim pcFlete As producto_calculo = lstPcActualmente.Find(Function(x) x.tipo_producto_calculo_id = tpcFlete.id AndAlso x.lista_precio_id = lp.id)
                    If pcFlete Is Nothing Then
                        Call crearComponentePC(fl, pcFlete, tpcFlete, ClsEnumerados.Instancia.lst_Moneda.First.id, lp.id)
                    End If
                    If Not pcFlete Is Nothing Then
                        pcFlete.moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                        pcFlete.importe = fl.vFletePorcAct
                        fl.Producto.lstProductoCalculo.Add(pcFlete)
                    End If
                End If
                'Si el flete tiene vFleteImpAct lo agrego al producto calculo
                If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc As tipo_producto_calculo) tpc.tipo = "FLETE" AndAlso tpc.formacalculo = "Importe") Then
                    Dim tpcFlete As tipo_producto_calculo = fl.vListaTipoProdCalculoActualizar.Where(Function(c) c.tipo = "FLETE" AndAlso c.formacalculo = "Importe").First
                    Dim pcFlete As producto_calculo = New producto_calculo
                    If lstPcActualmente.FindAll(Function(x) x.tipo_producto_calculo_id = tpcFlete.id AndAlso x.lista_precio_id = lp.id).Count > 1 Then
                        pcFlete = Nothing
                        For Each pcBorrar In lstPcActualmente.FindAll(Function(x) x.tipo_producto_calculo_id = tpcFlete.id AndAlso x.lista_precio_id = lp.id).ToList()
                            pcBorrar.EstadoFila = "D"
                            fl.Producto.lstProductoCalculo.Add(pcBorrar)
                        Next
                    Else
                        pcFlete = lstPcActualmente.Find(Function(x) x.tipo_producto_calculo_id = tpcFlete.id AndAlso x.lista_precio_id = lp.id)
                    End If
                    If pcFlete Is Nothing Then
                        Call crearComponentePC(fl, pcFlete, tpcFlete, monedaCargaId, lp.id)
                    End If
                    If Not pcFlete Is Nothing Then
                        pcFlete.moneda_id = fl.vFleteImpMonedaId
                        pcFlete.importe = fl.vFleteImpAct
                        fl.Producto.lstProductoCalculo.Add(pcFlete)
                    End If
                End If
                Dim lstProductos As New List(Of producto)
                lstProductos.Add(fl.Producto)
                Dim lstProdGrupo As New List(Of producto)
                ' When the product belongs to a cost-component group, the group receives only
                ' those requested types that it declares updatable, and the products it returns
                ' are recalculated together with this one. lstProdGrupo is recreated on each
                ' price-list pass.
                If fl.Producto.vGrupoComponenteCosto.id > 0 Then
                    If Not lstProdGrupo.Exists(Function(p) p.id = fl.Producto.id) Then
                        lstProdGrupo.Add(fl.Producto)
                        Dim lstProCosMes As New List(Of producto)
                        fl.Producto.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar = fl.vListaTipoProdCalculoActualizar.Where(Function(x) fl.Producto.vGrupoComponenteCosto.vlstComponentesGrupoActualizables.Exists(Function(y) y = x.tipo)).ToList()
                        lstProCosMes = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(fl.Producto, lstProdGrupo, False)
                        If lstProCosMes.Any Then
                            lstProductos.AddRange(lstProCosMes)
                            lstProdGrupo.AddRange(lstProCosMes)
                        End If
                    End If
                End If

                'Si no hay costo de armado de prod pero si hay componente en pf o vta debemos recalcular los costos si cambió el precio de los comp
                If cfg_Configuracion.Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS Then
                    Dim o_ClsProdActualizCosto As New modStock.ClsProducto
                    o_ClsProdActualizCosto.actualizarCostosProductosFabricados(lstProductos)
                End If


                ' Each collected product is recalculated for the current price list only, using
                ' the current timestamp.
                For Each p As producto In lstProductos
                    'Si tiene componentes los lstProductos con el utlimo producto (A), recalcula los costos y precios
                    o_ClsProd.ActualizarProductosCalculos(p, ClsMain.FechaHora, lp.id, True, False, Nothing, 0)
                Next
            End With
        Next
    End Sub
    ''' <summary>
    ''' pc is ByRef, so the caller's variable is replaced by the new row. The row is marked "N",
    ''' stamped with the current time and the session user, and tied to the product, price list and
    ''' calculation type. Only VAT rows copy the line's non-"G" additional VAT type.
    ''' </summary>
    Private Sub crearComponentePC(ByVal fl As factura_linea, ByRef pc As producto_calculo, ByVal tpc As tipo_producto_calculo, ByVal monedaCargaId As Integer, ByVal plid As Integer)
        pc = New producto_calculo
        With pc
            .producto_id = fl.producto_id
            .lista_precio_id = plid
            .Tipo_producto_calculo = tpc
            .tipo_producto_calculo_id = .Tipo_producto_calculo.id
            .moneda_id = monedaCargaId
            .fechahora = ClsMain.FechaHora
            .EstadoFila = "N"
            .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
            'Si iva y cambia tipoIva le asigno vTipoIvaAdic
            If tpc.tipo = "IVA" AndAlso Not fl.vTipoIvaAdic = "G" Then
                .vTipoIvaAdic = fl.vTipoIvaAdic
            End If
        End With
    End Sub
    ''' <summary>
    ''' Deletes the current debit/credit type when it is marked "D" and otherwise inserts or updates
    ''' it. A failed delete is rethrown with a Spanish message that keeps the original text.
    ''' </summary>
    Public Sub PersistirCreDeb()
        With CredDebTipo
            If .EstadoFila = "D" Then
                Try
                    .Delete(Me.getConn, Me.gettrn)
                Catch ex As Exception
                    Throw New Exception("La eliminacion no pudo realizarse." & vbCrLf & ex.Message)
                End Try
            Else
                .InsertUpdate(Me.getConn, Me.gettrn)
            End If
        End With
        ' The cached catalog list is cleared after any change, so the old list is not reused.
        ClsEnumerados.Instancia.lst_credDebTipo = Nothing
    End Sub
    ''' <summary>
    ''' Called from PersistirFacturaCompra only when no line has remito links. It works on a clone
    ''' and deletes the process's journal entries before the header update, so the accounting step
    ''' at the end of the save starts with none.
    ''' </summary>
    Private Sub ActualizarFacturaCompra()
        Dim nFactura As New factura
        nFactura = Factura.Clone
        For Each lAct As libro_diario In nFactura.Proceso.lst_libro_diario
            lAct.Delete(Me.getConn, Me.gettrn)
        Next
        nFactura.lst_FacturaLinea = Nothing
        For Each fl As factura_linea In nFactura.lst_FacturaLinea
            fl.Delete(Me.getConn, Me.gettrn)
        Next
        nFactura.Update(Me.getConn, Me.gettrn)
    End Sub

    ''' <summary>
    ''' Inserts each line's stock item before the line, so that producto_stk_id holds the returned
    ''' id when the line itself is saved. Factura.id must already be set.
    ''' </summary>
    Public Sub IngresoMercaderia()
        For Each lin As factura_linea In Factura.lst_FacturaLinea
            lin.factura_id = Factura.id
            lin.moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
            lin.producto_stk_id = lin.Producto_stk.Insert(Me.getConn, Me.gettrn)
            lin.Insert(Me.getConn, Me.gettrn)
        Next
    End Sub
    ''' <summary>
    ''' Fetches every purchase invoice of the provider's entity. A non-empty text then keeps those
    ''' whose number contains it, with case-sensitive matching done in memory. Callers should pass
    ''' an empty string rather than Nothing.
    ''' </summary>
    Public Function FillByFcCompra(ByVal Comprobante As String) As List(Of factura)
        If Comprobante.Length = 0 Then
            Return factura.FillListByTipoEntidad(Me.getConn, Me.Proveedor.entidad_id, "COMPRA", True)
        Else
            Return factura.FillListByTipoEntidad(Me.getConn, Me.Proveedor.entidad_id, "COMPRA", True).Where(Function(f) f.nro_factura.Contains(Comprobante)).ToList()
        End If
    End Function
    ''' <summary>
    ''' Filters the cached sector list down to the session's branch.
    ''' </summary>
    Public Function SectoresEnSucursal() As List(Of sector)
        Return ClsEnumerados.Instancia.lst_Sector.Where(Function(s) s.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id).ToList
    End Function
    ''' <summary>
    ''' Fills the purchase report from the current Factura and opens the viewer as a non-modal
    ''' window.
    ''' </summary>
    Public Sub ImprimirFacturaCompra()
        Dim FrmFcCompra As New FrmConsultaReports
        Dim rptFcCompra As New rptFacturaCompra
        rptFcCompra.CargarDatos(Factura)
        FrmFcCompra.ReportViewer1.Report = rptFcCompra
        FrmFcCompra.ReportViewer1.RefreshReport()
        FrmFcCompra.Show()
    End Sub

    ''' <summary>
    ''' Reuses the cached table for this grid name, or creates and registers it, and makes it the
    ''' current table for later ActualizarSource calls. Columns are added only while the table has
    ''' none, and rows are rebuilt from the lines on every call.
    ''' </summary>
    Public Function FacturaLineasSource(ByVal grilla As DataGridView) As DataTable
        table = listaTablas.Find(Function(x) x.TableName = grilla.Name)
        If table Is Nothing Then
            table = New DataTable
            table.TableName = grilla.Name
            listaTablas.Add(table)
        End If
        If table.Columns.Count = 0 Then
            CrearColumnasFijas()
        End If
        table.Rows.Clear()
        With Factura
            For Each linea As factura_linea In .lst_FacturaLinea
                Dim tRow As DataRow = table.NewRow
                tRow("id") = linea.id
                tRow("cantidad") = linea.cantidad
                tRow("cod_bar") = linea.cod_bar
                tRow("nro_remito") = linea.nro_remito
                tRow("descripcion") = linea.descripcion
                ' A line priced at 0 shows a 0% bonus without reading v_BonificacionPorcentaje.
                If linea.precio = 0 Then
                    tRow("v_BonificacionPorcentaje") = 0
                Else
                    tRow("v_BonificacionPorcentaje") = linea.v_BonificacionPorcentaje
                End If
                tRow("v_PrecioSinIva") = linea.v_PrecioSinIva
                tRow("precio") = linea.precio
                tRow("utilidad") = linea.vAdicUtilidad
                tRow("v_BonificacionSinIva") = linea.v_BonificacionSinIva
                tRow("bonificacion") = linea.bonificacion
                tRow("iva") = linea.iva
                tRow("v_SubtotalBruto") = linea.v_SubtotalBruto
                tRow("v_Vencimiento") = linea.v_Vencimiento
                ' The line object itself is stored in the row. ActualizarSource finds a row by
                ' comparing this reference with FacturaLinea.
                tRow("factura_linea") = linea
                table.Rows.Add(tRow)
            Next
        End With
        Return table
    End Function
    ''' <summary>
    ''' Only the exact parameter value "NO" gives an integer quantity column, and any other value
    ''' gives Decimal. GetValor is also given "NO" as its default value.
    ''' </summary>
    Private Sub CrearColumnasFijas()
        table.Columns.Add("id", GetType(Int32))
        Dim versionProgramaEsDecimal As String = ""
        versionProgramaEsDecimal = parametro.GetValor("PRODUCTO CANTIDAD CON DECIMALES", "NO", "SI: si es sistema maneja cantidades de productos con decimales, NO: si solo maneja cantidades entera")
        If versionProgramaEsDecimal.Equals("NO") Then
            table.Columns.Add("cantidad", GetType(Int32))
        Else
            table.Columns.Add("cantidad", GetType(Decimal))
        End If
        table.Columns.Add("cod_bar", GetType(String))
        table.Columns.Add("nro_remito", GetType(String))
        table.Columns.Add("descripcion", GetType(String))
        table.Columns.Add("v_PrecioSinIva", GetType(Decimal))
        table.Columns.Add("precio", GetType(Decimal))
        table.Columns.Add("utilidad", GetType(Decimal))
        table.Columns.Add("v_BonificacionSinIva", GetType(Decimal))
        table.Columns.Add("bonificacion", GetType(Decimal))
        table.Columns.Add("v_BonificacionPorcentaje", GetType(Decimal))
        table.Columns.Add("iva", GetType(String))
        table.Columns.Add("v_SubtotalBruto", GetType(Decimal))
        table.Columns.Add("v_Vencimiento", GetType(String))
        table.Columns.Add("factura_linea", GetType(factura_linea))
    End Sub
    ''' <summary>
    ''' Refreshes the row whose stored factura_linea is the very object held in FacturaLinea. i only
    ''' acts as a guard, so -1 does nothing. If no row holds that object, the table comes back
    ''' unchanged. The iva cell here receives vImporteIva, where FacturaLineasSource writes the
    ''' rate.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, ByVal i As Integer) As DataTable
        Dim tRow As DataRow
        If i > -1 Then
            tRow = Nothing
            For Each row As DataRow In table.Rows
                If row("factura_linea") Is FacturaLinea Then
                    tRow = row
                    Exit For
                End If
            Next
            If Not tRow Is Nothing Then
                'Seteamos los valores del Grid en base a las propiedades del Objeto
                'principal donde se tomaron valores para poder hacer calculos
                With FacturaLinea
                    tRow("id") = .id
                    tRow("nro_remito") = .nro_remito
                    tRow("cantidad") = .cantidad
                    tRow("cod_bar") = .cod_bar
                    tRow("descripcion") = .descripcion
                    tRow("v_PrecioSinIva") = .v_PrecioSinIva
                    tRow("precio") = .precio
                    tRow("utilidad") = .vAdicUtilidad
                    tRow("v_BonificacionSinIva") = .v_BonificacionSinIva
                    tRow("bonificacion") = .bonificacion
                    tRow("v_BonificacionPorcentaje") = .v_BonificacionPorcentaje
                    tRow("iva") = .vImporteIva
                    tRow("v_SubtotalBruto") = .v_SubtotalBruto
                    tRow("v_Vencimiento") = .v_Vencimiento
                End With
                tRow("factura_linea") = FacturaLinea

            End If
        End If
        Return table
    End Function
    ''' <summary>
    ''' Adds a row for factLin at the grid's current row count. A position past the end of the table
    ''' appends the row, so the new row lands after the rows already in the grid.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, ByVal factLin As factura_linea, Optional ByVal i As Integer = -1) As DataTable
        With factLin
            Dim tRow As DataRow = table.NewRow
            tRow("id") = .id
            tRow("cantidad") = .cantidad
            tRow("cod_bar") = .cod_bar
            tRow("nro_remito") = factLin.nro_remito
            tRow("descripcion") = .descripcion
            tRow("v_PrecioSinIva") = .v_PrecioSinIva
            tRow("precio") = .precio
            tRow("utilidad") = .vAdicUtilidad
            tRow("v_BonificacionSinIva") = .v_BonificacionSinIva
            tRow("bonificacion") = .bonificacion
            tRow("v_BonificacionPorcentaje") = .v_BonificacionPorcentaje
            tRow("iva") = .vImporteIva
            tRow("v_SubtotalBruto") = .v_SubtotalBruto
            tRow("v_Vencimiento") = .v_Vencimiento
            tRow("factura_linea") = factLin
            table.Rows.InsertAt(tRow, grilla.RowCount)
        End With
        Return table
    End Function


    ''' <summary>
    ''' NC layout of FacturaLineasSource. It uses the same cache and the same current table, and
    ''' columns are added only to an empty table, so a given grid name must be used with just one of
    ''' the two layouts. This layout keeps neither the id nor the line object.
    ''' </summary>
    Public Function FacturaLineasSourceNC(ByVal grilla As DataGridView) As DataTable
        table = listaTablas.Find(Function(x) x.TableName = grilla.Name)
        If table Is Nothing Then
            table = New DataTable
            table.TableName = grilla.Name
            listaTablas.Add(table)
        End If
        If table.Columns.Count = 0 Then
            CrearColumnasFijasNC()
        End If
        table.Rows.Clear()
        With Factura
            For Each linea As factura_linea In .lst_FacturaLinea
                Dim tRow As DataRow = table.NewRow
                tRow("cantidad") = linea.cantidad
                tRow("cod_bar") = linea.cod_bar
                tRow("nro_remito") = linea.nro_remito
                tRow("descripcion") = linea.descripcion
                tRow("v_PrecioSinIva") = linea.v_PrecioSinIva
                tRow("precio") = linea.precio
                tRow("bonificacion") = linea.bonificacion
                tRow("iva") = linea.iva
                tRow("v_Subtotal") = linea.v_Subtotal
                table.Rows.Add(tRow)
            Next
        End With
        Return table
    End Function
    Private Sub CrearColumnasFijasNC()
        table.Columns.Add("cantidad", GetType(Int32))
        table.Columns.Add("cod_bar", GetType(String))
        table.Columns.Add("nro_remito", GetType(String))
        table.Columns.Add("descripcion", GetType(String))
        table.Columns.Add("v_PrecioSinIva", GetType(Decimal))
        table.Columns.Add("precio", GetType(Decimal))
        table.Columns.Add("bonificacion", GetType(Decimal))
        table.Columns.Add("iva", GetType(Decimal))
        table.Columns.Add("v_Subtotal", GetType(Decimal))
    End Sub
    ''' <summary>
    ''' Updates the row at position i from FacturaLinea, so i must be a valid index into the current
    ''' table.
    ''' </summary>
    Public Function ActualizarSourceNC(ByRef grilla As DataGridView, ByVal i As Integer) As DataTable
        Dim tRow As DataRow = table.Rows(i)
        If Not tRow Is Nothing Then
            'Seteamos los valores del Grid en base a las propiedades del Objeto
            'principal donde se tomaron valores para poder hacer calculos
            With FacturaLinea
                tRow("cantidad") = .cantidad
                tRow("cod_bar") = .cod_bar
                tRow("nro_remito") = .nro_remito
                tRow("descripcion") = .descripcion
                tRow("v_PrecioSinIva") = .v_PrecioSinIva
                tRow("precio") = .precio
                tRow("bonificacion") = .bonificacion
                tRow("iva") = .iva
                tRow("v_Subtotal") = .v_Subtotal
            End With

        End If

        Return table
    End Function
    ''' <summary>
    ''' Inserts one position earlier than the non-NC overload. For example, with a grid of 5 rows
    ''' the new row goes to index 4.
    ''' </summary>
    Public Function ActualizarSourceNC(ByRef grilla As DataGridView, ByVal factLin As factura_linea, Optional ByVal i As Integer = -1) As DataTable
        With factLin
            Dim tRow As DataRow = table.NewRow
            tRow("cantidad") = .cantidad
            tRow("cod_bar") = .cod_bar
            tRow("nro_remito") = factLin.nro_remito
            tRow("descripcion") = .descripcion
            tRow("v_PrecioSinIva") = .v_PrecioSinIva
            tRow("precio") = .precio
            tRow("bonificacion") = .bonificacion
            tRow("iva") = .iva
            tRow("v_Subtotal") = .v_Subtotal
            table.Rows.InsertAt(tRow, grilla.RowCount - 1)
        End With
        Return table
    End Function


    ''' <summary>
    ''' Returns credit taxes other than the one named exactly "IVA". These comparisons are
    ''' case-sensitive, unlike those in ListaIvaCompra.
    ''' </summary>
    Public Function getImpuestos() As List(Of impuesto)
        Return ClsEnumerados.Instancia.lst_impuesto.Where(Function(imp) imp.tipo = "CREDITO" And imp.nombre <> "IVA").ToList
    End Function

    ''' <summary>
    ''' Annuls without deleting the invoice. After confirmation it logs the action, adds a
    ''' communication line and a new process, posts negated copies of the journal entries, and
    ''' returns stock. It then saves the header and deletes card coupons and cheques tied to its
    ''' payments.
    ''' </summary>
    Public Sub AnularFactura()
    Dim frmResp As DialogResult
        With Factura
            ' Answering No to either prompt leaves before anything is written. The default button
            ' is No.
            If .lst_Pago.Exists(Function(x) x.Forma_pago.tipo = "TARJETA") Then
                frmResp = MessageBox.Show("La factura contiene pagos con Tarjeta. Estos cupones serán eliminados. ¿Desea anular la factura de todas formas?", "Atención",
                                          MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                If frmResp = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            'Consulta si hay cheques en los pagos que se anulan
            If .lst_Pago.Exists(Function(x) x.Forma_pago.tipo.Contains("CHEQUE")) Then
                frmResp = MessageBox.Show("La factura contiene pagos con Cheques. Estos cheques serán eliminados. ¿Desea anular la factura de todas formas?", "Atención",
                                          MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                If frmResp = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            'agregamos comunicacion automática
            descripcionLog = "ANULACION FACTURA VENTA " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura
            Dim log1 As New log("ANULACION FACTURA VENTA", "factura", .id, descripcionLog)
            log1.Insert(Me.getConn, Me.gettrn)
            Dim cl As New comunicacion_linea
            cl.comunicacion_id = .Comunicacion_linea.comunicacion_id
            cl.entidad_id = .Cliente.id
            cl.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
            ' An unknown motive throws after the log row has already been inserted on the same
            ' transaction.
            Dim motID As Integer = motivo.getMotivoId("ANULACION FACTURA VENTA", 0, "")
            If motID = 0 Then
                Throw New Exception("No se encontró el motivo de comunicación ANULACION FACTURA VENTA")
            End If
            cl.motivo_id = motID
            cl.valoracion = .Comunicacion_linea.valoracion
            cl.observaciones = descripcionLog
            cl.Insert(Me.getConn, Me.gettrn)
            'ahora el proceso
            Dim p As New proceso("ANULACION FACTURA VENTA", .nro_factura, .fecha, "")
            p.observacion = descripcionLog
            .anulado = p.Insert(Me.getConn, Me.gettrn)
            p.lst_libro_diario = libro_diario.FillListByProceso(.proceso_id, Me.getConn)
            ' Each entry of the original process is copied under the new process with debe and
            ' haber negated and id cleared. Example: debe 100, haber 0 becomes debe -100, haber 0,
            ' so the two processes net to zero.
            For Each ld In p.lst_libro_diario
                'solamente revertir valores libro_diario
                ld.haber *= -1
                ld.debe *= -1
                ld.id = 0
                ld.proceso_id = p.id
                ld.Insert(Me.getConn, Me.gettrn)
            Next
            ' Only lines tied to a stock item are handled. Each gets an ANULADO movement and then
            ' an INGRESADO movement in the deposit of that item's last movement, and is marked as
            ' not sold.
            For Each fl As factura_linea In .lst_FacturaLinea
                If fl.producto_stk_id > 0 Then
                    Dim mov As New movimiento
                    mov.fechahora = ClsMain.FechaHora()
                    mov.estado = "ANULADO"
                    mov.movimiento_estado_id = movimiento_estado.getIdEstado("ANULADO", "NEUTRO")
                    mov.producto_stk_id = fl.Producto_stk.id
                    mov.deposito_id = fl.Producto_stk.lst_Movimiento.Last.deposito_id
                    mov.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                    mov.factura_id = Factura.id
                    mov.Insert(Me.getConn, Me.gettrn)
                    mov.estado = "INGRESADO"
                    mov.movimiento_estado_id = movimiento_estado.getIdEstado("INGRESADO", "INGRESO")
                    mov.Insert(Me.getConn, Me.gettrn)
                    mov.IncrementarSegundos(Me.getConn, Me.gettrn)
                    fl.Producto_stk.vendido = False
                    fl.Producto_stk.Update(Me.getConn, Me.gettrn)
                End If
            Next
            'Fin ingreso Stock
            'La anulación de la factura no es destructiva, simplemente se hace estornando movimientos
            .Update(Me.getConn, Me.gettrn)
            'Elimina en caso que tenga cupones o cheques en pagos
            For Each pgx As pago In .lst_Pago
                'Elimina el cupon temporal
                For Each mcmp As movimiento_comprobante In pgx.PagoTarjeta.lst_MovimientoComprobante
                    mcmp.Delete(Me.getConn, Me.gettrn)
                Next
                pgx.PagoTarjeta.Delete(Me.getConn, Me.gettrn)
                For Each cheque In pgx.ChequeMovimiento.Cheque.lstChequeMovimiento
                    cheque.Delete(Me.getConn, Me.gettrn)
                Next
                pgx.ChequeMovimiento.Cheque.Delete(Me.getConn, Me.gettrn)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Deletes the invoice and its dependants in dependency order: journal entries with their
    ''' VAT-book lines and cheque movements, then line links, prices and lines, extras, payment
    ''' details, taxes and intake tracking rows. The header, its communication and the process go
    ''' last. Purchase orders go back to APROBADO.
    ''' </summary>
    Public Sub EliminarFactura()
        With Factura
            descripcionLog = "ELIMINACION FACTURA COMPRA " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura
            Dim log1 As New log("ELIMINACION FACTURA COMPRA", "factura", .id, descripcionLog)
            log1.Insert(Me.getConn, Me.gettrn)
            For Each lAct As libro_diario In .Proceso.lst_libro_diario
                If lAct.Libro_Iva_Linea.libro_diario_id>0 Then
                    lAct.Libro_Iva_Linea.Delete(Me.getConn, Me.gettrn)
                End If
                'Si tiene cheque lo actualiza y elimina el movimiento
                If lAct.ChequeMovimiento.id > 0 Then
                    ' A cheque whose rejection date equals this movement's timestamp was stamped
                    ' by PersistirNotaCredDebCantidad. Its date is reset to 1900-01-01 before the
                    ' movement is removed.
                    If lAct.ChequeMovimiento.Cheque.rechazado = lAct.ChequeMovimiento.fechahora Then
                        lAct.ChequeMovimiento.Cheque.rechazado = CDate("1900-01-01 00:00:00")
                        lAct.ChequeMovimiento.Cheque.Update(Me.getConn, Me.gettrn)
                    End If

                    lAct.ChequeMovimiento.Delete(Me.getConn, Me.gettrn)
                End If

                lAct.Delete(Me.getConn, Me.gettrn)
            Next
            ' This check runs after the journal deletions above. Those deletions are undone only
            ' if the caller rolls back the transaction that gettrn supplies.
            If .lst_OrdenPagoLinea.Count > 0 Or .Proceso.lstPagoProvProceso.Count > 0 Then
                Throw New Exception("No se puede eliminar la factura porque existen órdenes de pago relacionadas.")
            End If
            ' When vRealAdic is set, related invoices block the deletion. Their prefixed numbers
            ' are joined with commas in the message, for example "A-1, A-2".
            If .lst_Factura.Count > 0 Then
                If .vRealAdic Then
                    Dim facturasRelacionadas As String = ""
                    For Each fc In .lst_Factura
                        facturasRelacionadas &= IIf(facturasRelacionadas.Length > 0, ", ", "") & fc.v_PrefijoTipoNro
                    Next
                    Throw New Exception("No se puede eliminar la factura porque existen facturas relacionadas: " & facturasRelacionadas.Trim & ".")
                End If
            End If
            ' When vRealAdic is not set, both sides are unlinked instead, first the related
            ' invoices and then this header's own factura_id.
            If .lst_Factura.Any Then
                If Not .vRealAdic Then
                    For Each fct In .lst_Factura
                        fct.factura_id = 0
                        fct.Update(Me.getConn, Me.gettrn)
                    Next
                    .factura_id = 0
                    .Update(Me.getConn, Me.gettrn)
                End If
            End If
            'Recorremos las lineas y eliminamos remitos, cheques y precios
            For Each lin As factura_linea In .lst_FacturaLinea
                'Eliminamos los lin_ord
                For Each lin_ord As factura_linea_orden In lin.lst_Factura_Linea_Orden
                    lin_ord.Delete(Me.getConn, Me.gettrn)
                Next
                If lin.lst_Remito_Linea.Count > 0 Then
                    For Each rm_Ln In lin.lst_Remito_Linea
                        rm_Ln.factura_linea_id = 0
                        rm_Ln.Update(Me.getConn, Me.gettrn)
                    Next
                    ' The remito lines are released one by one, but only the remito of the first
                    ' remito line gets its delivery stamp reset to the default value for its type.
                    lin.lst_Remito_Linea.First.Remito.entregado = dbCOLUMNS.getDefaultValue(lin.lst_Remito_Linea.First.Remito.entregado.GetType)
                    lin.lst_Remito_Linea.First.Remito.Update(Me.getConn, Me.gettrn)
                End If
                If lin.Cheque_Movimiento.cheque_id > 0 Then
                    'Si tiene cheque lo eliminamos del mov
                    lin.Cheque_Movimiento.Delete(Me.getConn, Me.gettrn)
                    ' This comparison uses the values still held in memory, so it works even
                    ' though the movement row was deleted just before.
                    If lin.Cheque_Movimiento.Cheque.rechazado = lin.Cheque_Movimiento.fechahora Then
                        lin.Cheque_Movimiento.Cheque.rechazado = CDate("1900-01-01 00:00:00")
                        lin.Cheque_Movimiento.Cheque.Update(Me.getConn, Me.gettrn)
                    End If
                End If
                'Eliminamos los precios
                For Each linp As factura_linea_precio In lin.lst_Factura_Linea_Precio
                    linp.Delete(Me.getConn, Me.gettrn)
                Next
                lin.Delete(Me.getConn, Me.gettrn)
            Next
            'Eliminamos las extras
            For Each ext In .lst_FacturaExtra
                ext.Delete(Me.getConn, Me.gettrn)
            Next
            For Each pdt In .lst_PagoDetalle
                pdt.Delete(Me.getConn, Me.gettrn)
            Next
            For Each piv In .lst_FacturaImpuesto
                piv.Delete(Me.getConn, Me.gettrn)
            Next
            For Each mes In .lst_MesaEntradaSeguimiento
                mes.Delete(Me.getConn, Me.gettrn)
            Next
            'Si la factura tenia una OC asociada poner disponible esa orden
            If .OrdenCompra.id > 0 Then
                .OrdenCompra.factura_id = 0
                .OrdenCompra.estado = "APROBADO"
                .OrdenCompra.Update(Me.getConn, Me.gettrn)
            End If
            .Delete(Me.getConn, Me.gettrn)
            .Comunicacion_linea.Delete(Me.getConn, Me.gettrn)
            ' The parent communication is removed only when its in-memory list of lines is empty.
            If .Comunicacion_linea.Comunicacion.lst_ComunicacionLinea.Count = 0 Then
                .Comunicacion_linea.Comunicacion.Delete(Me.getConn, Me.gettrn)
            End If
            .Proceso.Delete(Me.getConn, Me.gettrn)
        End With
    End Sub

    ''' <summary>
    ''' Clears the header id and every line id in memory, so the same objects no longer point at the
    ''' source invoice's rows.
    ''' </summary>
    Public Sub NotaFromFactura()
        Factura.id = 0
        For Each linea As factura_linea In Factura.lst_FacturaLinea
            linea.id = 0
        Next
    End Sub

    ''' <summary>
    ''' Adds one invoice line or tax for each purchase-order line that still has a quantity left to
    ''' invoice. Order lines that carry an impuesto_id become invoice taxes, and all others become
    ''' lines for a product, expense or service.
    ''' </summary>
    Public Sub CargarOrdenEnFactura()
        'Carga los importes de las órdenes
        For Each lin As ordencompra_linea In lstOrdenCompraLinea.FindAll(Function(x) x.v_CantidadPendienteFacturaLinea > 0)
            If lin.impuesto_id <= 0 Then
                ' Assigning Nothing and then reading the property makes the lazy getter create a
                ' fresh line. Each added line is therefore a separate object.
                FacturaLinea = Nothing
                Dim fcLin As factura_linea = FacturaLinea
                With fcLin
                    .EstadoFila = "N"
                    .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Factura
                    .descripcion = lin.descripcion
                    .producto_id = lin.producto_id
                    .gasto_tipo_id = lin.gasto_tipo_id
                    .servicio_id = lin.servicio_id
                    ' For a received order the quantity is what is still pending to receive and
                    ' invoice. Otherwise it is the quantity still pending on the invoice.
                    .cantidad = If(lin.Ordencompra.estado = "RECIBIDO", lin.vCantidadPendienteARecibirFact, lin.v_CantidadPendienteFacturaLinea)
                    .sucursal_id = lin.sucursal_id
                    .vencimiento = lin.vencimiento
                    If lin.producto_id > 0 Then
                        .cod_bar = lin.Producto.cod_bar
                        'iva nosotros lo tomamos de la linea
                        If Factura.tipo = "A" Then
                            .iva = lin.iva
                        End If
                        .precio = lin.importe
                        .Producto.listaPrecioId = cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id
                        .vCostoBrutoSinBonifAct = .vCostoBrutoAct
                        'Asignamos la utilidad del precio de lista
                        Dim pc As producto_calculo = .Producto.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "UTILIDAD" AndAlso x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id AndAlso x.lista_precio_id = fcLin.Producto.listaPrecioId)
                        If Not pc Is Nothing Then
                            .vAdicUtilidad = pc.importe
                        Else
                            .vAdicUtilidad = 0
                        End If
                    ElseIf lin.gasto_tipo_id > 0 Then
                        'iva nosotros lo tomamos de la linea
                        If Factura.tipo = "A" Then
                            .iva = lin.iva
                        End If
                        .precio = lin.importe
                    ElseIf lin.servicio_id > 0 Then
                        'iva nosotros lo tomamos de la linea
                        If Factura.tipo = "A" Then
                            .iva = lin.iva
                        End If
                        .precio = lin.importe
                    End If

                    Factura.lst_FacturaLinea.Add(FacturaLinea)
                End With
            Else
                'lin es un impuesto
                FacturaImpuesto = Nothing
                With FacturaImpuesto
                    .Factura = Factura
                    ' Takes the first tax returned for the id, using the session connection rather
                    ' than getConn.
                    .Impuesto = impuesto.ImpuestoById(lin.impuesto_id, ClsVariablesSesion.Instancia.getConn).First
                    .impuesto_id = .Impuesto.id
                    .importe = lin.importe
                End With
                Factura.lst_FacturaImpuesto.Add(FacturaImpuesto)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Dispatches to the one-line-per-remito build or to the per-product build. Agrupado and conIVA
    ''' matter only for the per-product build.
    ''' </summary>
    Public Sub CargarRemitoEnFactura(Optional ByVal enUnaLinea As Boolean = True, Optional ByVal Agrupado As Boolean = False, Optional ByVal conIVA As Boolean? = False)
        If enUnaLinea Then
            RemitosAFacturaEnUnaSolaLinea()
        Else
            RemitosAFactura(Agrupado, conIVA)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the invoice lines with per-product lines built from lstRemito. Within each remito,
    ''' lines are grouped by product (falling back to the stock item's product) and ordered by
    ''' vAdicOrden. Each group is linked to the remito line that comes first in that order.
    ''' </summary>
    Private Sub RemitosAFactura(Optional ByVal Agrupado As Boolean = False, Optional ByVal conIVA As Boolean? = False)
        'Carga las lineas de factura en base a los remitos tildados
        Factura.lst_FacturaLinea = Nothing
        ' The quantity of a group is the sum of the pending quantities of its lines when they
        ' carry no product of their own, and otherwise the pending quantity of the first line
        ' only.
        For Each r As remito In lstRemito
            'Recorremos las lineas del remito y los cargamos en la fac como producto
            'agrupamos las lineas del remito del mismo producto
            For Each agrupado In (From rl In r.lst_RemitoLinea
                                  Group rl By producto_id = If(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id) Into linea = Group
                                  Select cantidad = linea.Sum(Function(x) x.cantidad),
                                      v_cantReingresar = If(linea.First.producto_id <= 0, linea.Sum(Function(x) x.v_CantPendienteIngr(False)), linea.First.v_CantPendienteIngr(False)),
                                      linea.First.descripcion,
                                      linea.First.Producto, linea.First.Producto_Stk, linea.First.producto_stk_id, linea.First.id,
                                      rl = linea.OrderBy(Function(x) x.vAdicOrden).First, producto_id, tlinea = linea.ToList
                                  Order By rl.vAdicOrden).ToList()
                Dim fl As New factura_linea
                With fl
                    .EstadoFila = "N"
                    .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                    ' Each line gets its own clone of the header rather than Factura itself.
                    .Factura = Factura.Clone
                    .descripcion = agrupado.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = agrupado.v_cantReingresar
                    Dim p As producto = agrupado.Producto
                    If p.id = 0 Then
                        p = agrupado.Producto_Stk.Producto
                    End If
                    ' Cost, VAT and sale price are read from the default price list, which is why
                    ' the list id is set on the product first.
                    p.listaPrecioId = cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id
                    'Tomamos el precio de la ultima lista del producto 
                    Dim vcibruto = p.vCostoBruto
                    Dim vpiva = p.vIva
                    If Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then
                        .iva = p.vIva
                    End If
                    ' The price is gross cost plus the product VAT. Example: cost 100 and VAT 21
                    ' gives 121. This holds even when .iva was not set because the entity is not a
                    ' registered taxpayer.
                    .precio = vcibruto + (vcibruto * vpiva / 100)
                    ' With conIVA Nothing the gross cost is left untouched. True removes the line
                    ' VAT from the cost, for example 100 at 21% gives 82.64, or 100 when .iva is
                    ' 0. False keeps the cost as is.
                    If conIVA.HasValue Then
                        If conIVA Then
                            .vCostoBrutoAct = (vcibruto * 100) / (100 + .iva)
                        Else
                            .vCostoBrutoAct = vcibruto
                        End If
                    End If
                    If Not p.v_EsPrecioCalculado Then
                        .vPrecioVtaAct = p.vPrecioVta
                    End If
                    ' Utility is taken from the product's rows for the session company.
                    .vAdicUtilidad = p.ObtenerUtilidad(p.lstProductoCalculo.FindAll(Function(x) x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id), True, Nothing, 0, 0)
                    .producto_stk_id = agrupado.producto_stk_id
                    .Producto_stk = agrupado.Producto_Stk
                    .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = p.cod_bar
                    .producto_id = p.id
                    .Producto = p
                    .nro_remito = r.num_remito
                    'Planteamos la relación de linea de remito con linea de factura
                    Dim rlrl As New factura_linea_remito_linea
                    rlrl.Remito_linea = agrupado.rl
                    rlrl.remito_linea_id = agrupado.rl.id
                    rlrl.EstadoFila = "N"
                    .lst_factura_Linea_Remito_Linea.Add(rlrl)

                End With
                ' Groups with nothing left to reingress are dropped.
                If fl.cantidad > 0 Then
                    Factura.lst_FacturaLinea.Add(fl)
                End If
            Next

        Next
        'Ajustamos las cantidades x proveedor para setear el costo brutox comp en cada fclinea
        For Each rm As remito In lstRemito
            'Recorremos las lineas del remito
            'agrupamos las lineas del remito del mismo producto
            For Each rmg As remito_linea In (From rl In rm.lst_RemitoLinea
                             Group rl By producto_id = If(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id) Into linea = Group
                             Select linea.First()).ToList()
                Dim fl As New factura_linea
                With fl
                    .EstadoFila = "N"
                    .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Factura.Clone
                    .descripcion = rmg.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = rmg.v_CantidadPendienteFacturaLinea
                    Dim p As producto = rmg.Producto
                    If p.id = 0 Then
                        p = rmg.Producto_Stk.Producto
                    End If
                    .precio = p.ObtenerCostoBruto(p.lstProductoCalculo, False, 0, Nothing, 0, 0)
                    If Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then
                        .iva = p.ObtenerIVA(p.lstProductoCalculo, True, 0, Nothing, 0, 0)
                    End If
                    .producto_stk_id = rmg.producto_stk_id
                    .Producto_stk = rmg.Producto_Stk
                    .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = p.cod_bar
                    .producto_id = p.id
                    .Producto = p
                    .nro_remito = rm.num_remito
                    'Planteamos la relación de linea de remito con linea de factura
                    Dim rlrl As New factura_linea_remito_linea
                    rlrl.Remito_linea = rmg
                    rlrl.remito_linea_id = rmg.id
                    rlrl.EstadoFila = "N"
                    .lst_factura_Linea_Remito_Linea.Add(rlrl)
                End With
                If Not Factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = fl.producto_id) Then
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Appends one line per remito that has lines, as quantity 1 of the "COMPRA DE MERCADERIA"
    ''' service priced at the remito's total cost. Existing invoice lines are kept.
    ''' </summary>
    Private Sub RemitosAFacturaEnUnaSolaLinea()

        For Each r As remito In lstRemito
            'Recorremos los remitos y cargamos cada uno en una sola linea de la factura
            If r.lst_RemitoLinea.Count > 0 Then
                FacturaLinea = Nothing
                Dim fl As factura_linea = FacturaLinea
                With fl
                    .EstadoFila = "N"
                    .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Factura
                    .descripcion = "Compra de Mercaderías en Remito Nro.: " & r.num_remito
                    ' The service is looked up by description in upper case, so that service must
                    ' exist in the catalog.
                    .servicio_id = ClsEnumerados.Instancia.lstServicio.Find(Function(x) x.descripcion.ToUpper = "COMPRA DE MERCADERIA").id
                    .cantidad = 1
                    ' Type "A" invoices get a fixed 21% VAT here.
                    If Factura.tipo = "A" Then
                        .iva = 21
                    End If
                    .precio = r.v_SumaCostos
                End With
                Factura.lst_FacturaLinea.Add(FacturaLinea)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Searches with descCod as the only text filter and passes the exact-code flag through. Rubro
    ''' is not used.
    ''' </summary>
    Public Sub FindProductosFiltros(ByVal descCod As String, ByVal CodigoExacto As Boolean)
        Dim RubroId As Integer = 0


        lstProducto = producto.FillListByFilter(Me.getConn, descCod, "", "", RubroId, "", Nothing, "", 0, 0, False, 0, CodigoExacto, False, Nothing, Nothing, False, Nothing, Nothing, "", 0, "", False, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' Puts the same text into all three text filters, adds the rubro when given, and always asks
    ''' for an exact code.
    ''' </summary>
    Public Sub FindProductosFiltros(Optional ByVal descCod As String = "", Optional ByVal Rubro As rubro = Nothing)
        'Incorpora el filtro por proveedor del producto
        Dim RubroId As Integer = 0
        If Not Rubro Is Nothing Then
            RubroId = Rubro.id
        End If
        'Sólo se bucará por código y no por descripción si la CBProveedor tiene
        'habilitado un filtro de codigos adicionales; de lo contrario se hará
        Dim esPorCodigoProveedor As Boolean = ClsEnumerados.Instancia.lstTipoProductoCalculo.Exists(Function(x) x.tipo.ToUpper = "CODIGO")
        Dim idProvFiltro As Integer = 0
        If esPorCodigoProveedor Then
            idProvFiltro = Proveedor.id
        End If
        'Agregamos un codigo exacto
        lstProducto = producto.FillListByFilter(Me.getConn, descCod, descCod, descCod, RubroId, "", Nothing, "", 0, 0, False, idProvFiltro, True, False, Nothing, Nothing, False, Nothing, Nothing, "", 0, "", False, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' Passes the three texts in separate filters with the exact-code flag off, with no rubro and
    ''' no provider.
    ''' </summary>
    Public Sub FindProductos(Optional ByVal desc As String = "", Optional ByVal cod As String = "", Optional ByVal CodProv As String = "")
        'Si completan los tres campos es AND , si complatan uno o dos es un OR
        lstProducto = producto.FillListByFilter(Me.getConn, desc, cod, CodProv, 0, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Nothing, False, Nothing, Nothing, "", 0, "", False, Nothing, Nothing, 0)
    End Sub
    ''' <summary>
    ''' Searches by the Mark text and the rubro id only.
    ''' </summary>
    Public Sub FindProductos(ByVal RubroId As Integer, ByVal Mark As String)
        'Funcion para buscar productos en transferencia de mercaderia
        lstProducto = Nothing
        lstProducto = producto.FillListByFilter(Me.getConn, Mark, "", "", RubroId, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Nothing, False, Nothing, Nothing, "", 0, "", False, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' Creates one line of quantity 1 per cheque, priced at the cheque amount, with a description
    ''' built from the debit/credit type, the cheque number and the bank.
    ''' </summary>
    Public Sub AgregarLineas(ByVal lstCheque As List(Of cheque))
        'Agrega las lineas de cheques para el pago
        'En lstCheque vienen todos los cheques que no se estaban en poder de la empresa ya pgos
        'Solo tiene que generar lineas de facturas en base a eso
        For Each c As cheque In lstCheque
            FacturaLinea = Nothing
            With FacturaLinea
                .EstadoFila = "N"
                .Factura = Factura
                .descripcion = CredDebTipo.descripcion & " Nro " & c.nro_cheque & " " & c.v_Banco
                .cod_bar = c.nro_cheque
                .cantidad = 1
                .moneda_id = ClsEnumerados.Instancia.lst_Moneda.First.id
                ' The movement starts in the in-portfolio rejected state.
                ' PersistirNotaCredDebCantidad inserts it later with the at-provider state once
                ' Cheque.id is above 0.
                .Cheque_Movimiento.Cheque = c
                .Cheque_Movimiento.cheque_id = c.id
                .Cheque_Movimiento.movimiento_estado_id = movimiento_estado.getIdEstado("EN CARTERA - RECHAZADO", "INGRESO")
                .precio = c.importe
            End With

            Factura.lst_FacturaLinea.Add(FacturaLinea)
        Next
    End Sub
    ''' <summary>
    ''' Appends one line for a selected product and quantity, using the provider's barcode as the
    ''' line code.
    ''' </summary>
    Public Sub AgregarLineas(ByVal ProdCant As producto_cantidad)
        FacturaLinea = Nothing
        With FacturaLinea
            .EstadoFila = "N"
            .Factura = Factura
            .descripcion = ProdCant.Producto.descripcion
            .cod_bar = ProdCant.Producto.cod_bar_proveedor

            ' For type "A" invoices the line takes the product's VAT when it is above 0, and 21%
            ' otherwise. Other types keep the line's default.
            If Factura.tipo = "A" Then
                If ProdCant.Producto.ObtenerIVA(ProdCant.Producto.lstProductoCalculo, False, 0, Nothing, 0, 0) >0 then
                    .iva = ProdCant.Producto.ObtenerIVA(ProdCant.Producto.lstProductoCalculo, False, 0, Nothing, 0, 0)
                Else
                    .iva = 21
                End If
            End If
            .cantidad = ProdCant.v_CantidadSeleccionada
        End With
        Factura.lst_FacturaLinea.Add(FacturaLinea)
    End Sub

End Class
