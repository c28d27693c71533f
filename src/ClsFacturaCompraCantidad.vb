' Holds the working state of a purchase-invoice screen and the operations that fill, display,
' save, void and delete that invoice. Invoice lines come into Factura from purchase-order lines
' (CargarOrdenEnFactura), delivery notes (CargarRemitoEnFactura), an imported JSON document,
' rejected cheques or picked products. The grid helpers copy those lines into DataTables cached
' per grid name. PersistirFacturaCompra and PersistirNotaCredDebCantidad write the invoice, its
' lines, taxes and payments, matching each line's quantity against pending delivery-note and order
' lines held in lstRemitoLinea and lstOrdenCompraLinea, and then post the accounting through
' ClsCompraContable. ActualizarComponentesCosto rewrites a product's cost, VAT, margin, sale price
' and freight components per price list, using values carried on the invoice line. Most entity and
' list properties build an empty instance on first read, so callers reset one by assigning Nothing
' and reading it again.
Imports modEntities
Imports Entities = modEntities
Imports modWebServices
Imports modReportes

''' <summary>
''' Every database call in this class passes getConn and gettrn and nothing here commits or rolls
''' back, so one save, void or delete runs inside whatever transaction the caller opened. The caller
''' must roll back when any step throws part-way.
''' </summary>
Public Class ClsFacturaCompraCantidad
    Inherits ClsMain

    ''' <summary>
    ''' Pair of flags handed out through the default Ficha property; nothing else in this class
    ''' reads them.
    ''' </summary>
    Public Structure Tab
        Public EstadoInicial As Boolean
        Public Visible As Boolean
    End Structure

    Private _Factura As Entities.factura
    Private _FacturaLinea As Entities.factura_linea
    Private _FacturaImpuesto As Entities.factura_impuesto
    Private _Remito As Entities.remito
    Private _Producto As Entities.producto
    Private _Pago As Entities.pago
    Private _Proveedor As Entities.proveedor
    Private _NotaCredDeb As Entities.factura
    Private _NotaCredito As Entities.factura
    Private _NotaDebito As Entities.factura
    Private _ProductoCalculo As Entities.producto_calculo
    Private _descripcionLog As String
    Private _CredDebTipo As Entities.cred_deb_tipo
    Private _OrdenCompra As Entities.ordencompra

    Private _Ficha As New Tab

    Private _lstProducto As List(Of Entities.producto)
    Private _lstDebCred As List(Of Entities.cred_deb_tipo)
    Private _lstRemito As List(Of Entities.remito)
    Private _lstRemitoLinea As List(Of Entities.remito_linea)
    Private _lstOrdenCompraLinea As List(Of Entities.ordencompra_linea)

    ''' <summary>
    ''' The getter overwrites the stored flags with its two arguments before returning, so
    ''' Ficha(True, False) always yields EstadoInicial True and Visible False, whatever was set
    ''' before. Tab is a structure, so the caller gets its own copy. The setter ignores both
    ''' arguments and stores the whole value.
    ''' </summary>
    Default Public Property Ficha(ByVal estadoInicial As Boolean, ByVal visible As Boolean) As Tab
        Get
            _Ficha.EstadoInicial = estadoInicial
            _Ficha.Visible = visible
            Return _Ficha
        End Get
        Set(ByVal value As Tab)
            _Ficha = value
        End Set
    End Property

    ''' <summary>
    ''' Lazy accessor: the first read creates an empty cred_deb_tipo, so the getter never returns
    ''' Nothing. Assigning Nothing makes the next read produce a fresh instance. The entity and list
    ''' properties that follow use the same pattern, and the line builders rely on it when they
    ''' write FacturaLinea = Nothing followed by With FacturaLinea.
    ''' </summary>
    Public Property CredDebTipo() As Entities.cred_deb_tipo
        Get
            If _CredDebTipo Is Nothing Then _CredDebTipo = New Entities.cred_deb_tipo
            Return _CredDebTipo
        End Get
        Set(ByVal value As Entities.cred_deb_tipo)
            _CredDebTipo = value
        End Set
    End Property

    ''' <summary>
    ''' Product chosen on the screen. It is independent of FacturaLinea.Producto, which the cost and
    ''' freight helpers read.
    ''' </summary>
    Public Property Producto() As Entities.producto
        Get
            If _Producto Is Nothing Then _Producto = New Entities.producto
            Return _Producto
        End Get
        Set(ByVal value As Entities.producto)
            _Producto = value
        End Set
    End Property

    Public Property ProductoCalculo() As Entities.producto_calculo
        Get
            If _ProductoCalculo Is Nothing Then _ProductoCalculo = New Entities.producto_calculo
            Return _ProductoCalculo
        End Get
        Set(ByVal value As Entities.producto_calculo)
            _ProductoCalculo = value
        End Set
    End Property

    ''' <summary>
    ''' Working invoice line. CargarOrdenEnFactura, RemitosAFacturaEnUnaSolaLinea and both
    ''' AgregarLineas overloads reset it to get a new line, fill it and append it to Factura.
    ''' ActualizarSource finds the grid row that holds this exact object.
    ''' </summary>
    Public Property FacturaLinea() As Entities.factura_linea
        Get
            If _FacturaLinea Is Nothing Then _FacturaLinea = New Entities.factura_linea
            Return _FacturaLinea
        End Get
        Set(ByVal value As Entities.factura_linea)
            _FacturaLinea = value
        End Set
    End Property

    ''' <summary>
    ''' Working tax row. CargarOrdenEnFactura resets it for each order line that carries a tax and
    ''' appends it to Factura.lst_FacturaImpuesto.
    ''' </summary>
    Public Property FacturaImpuesto() As Entities.factura_impuesto
        Get
            If _FacturaImpuesto Is Nothing Then _FacturaImpuesto = New Entities.factura_impuesto
            Return _FacturaImpuesto
        End Get
        Set(ByVal value As Entities.factura_impuesto)
            _FacturaImpuesto = value
        End Set
    End Property

    ''' <summary>
    ''' Central invoice. Almost every method reads or writes it, and the save methods persist it
    ''' together with its lines, taxes and payment details.
    ''' </summary>
    Public Property Factura() As Entities.factura
        Get
            If _Factura Is Nothing Then _Factura = New Entities.factura
            Return _Factura
        End Get
        Set(ByVal value As Entities.factura)
            _Factura = value
        End Set
    End Property

    Public Property Pago() As Entities.pago
        Get
            If _Pago Is Nothing Then _Pago = New Entities.pago
            Return _Pago
        End Get
        Set(ByVal value As Entities.pago)
            _Pago = value
        End Set
    End Property

    Public Property Proveedor() As Entities.proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New Entities.proveedor
            Return _Proveedor
        End Get
        Set(ByVal value As Entities.proveedor)
            _Proveedor = value
        End Set
    End Property

    ''' <summary>
    ''' Receives the invoice in CrearNotaCredDeb. The persistence code saves from Factura, not from
    ''' this property.
    ''' </summary>
    Public Property NotaCredDeb() As Entities.factura
        Get
            If _NotaCredDeb Is Nothing Then _NotaCredDeb = New Entities.factura
            Return _NotaCredDeb
        End Get
        Set(ByVal value As Entities.factura)
            _NotaCredDeb = value
        End Set
    End Property

    Public Property NotaCredito() As Entities.factura
        Get
            If _NotaCredito Is Nothing Then _NotaCredito = New Entities.factura
            Return _NotaCredito
        End Get
        Set(ByVal value As Entities.factura)
            _NotaCredito = value
        End Set
    End Property

    Public Property NotaDebito() As Entities.factura
        Get
            If _NotaDebito Is Nothing Then _NotaDebito = New Entities.factura
            Return _NotaDebito
        End Get
        Set(ByVal value As Entities.factura)
            _NotaDebito = value
        End Set
    End Property

    Public Property Remito() As Entities.remito
        Get
            If _Remito Is Nothing Then _Remito = New Entities.remito
            Return _Remito
        End Get
        Set(ByVal value As Entities.remito)
            _Remito = value
        End Set
    End Property

    Public Property OrdenCompra() As Entities.ordencompra
        Get
            If _OrdenCompra Is Nothing Then _OrdenCompra = New Entities.ordencompra
            Return _OrdenCompra
        End Get
        Set(ByVal value As Entities.ordencompra)
            _OrdenCompra = value
        End Set
    End Property

    ''' <summary>
    ''' Plain field with no lazy default. It stays Nothing until AnularFactura or EliminarFactura
    ''' composes the log text that both the log row and the communication note reuse.
    ''' </summary>
    Public Property descripcionLog() As String
        Get
            Return _descripcionLog
        End Get
        Set(ByVal value As String)
            _descripcionLog = value
        End Set
    End Property

    ''' <summary>
    ''' Result list that each FindProductos and FindProductosFiltros overload overwrites with a
    ''' fresh query result.
    ''' </summary>
    Public Property lstProducto() As List(Of Entities.producto)
        Get
            If _lstProducto Is Nothing Then _lstProducto = New List(Of Entities.producto)
            Return _lstProducto
        End Get
        Set(value As List(Of Entities.producto))
            _lstProducto = value
        End Set
    End Property

    ''' <summary>
    ''' Lazily created list of credit/debit types for the screen to bind.
    ''' </summary>
    Public Property lstDebCred() As List(Of Entities.cred_deb_tipo)
        Get
            If _lstDebCred Is Nothing Then _lstDebCred = New List(Of Entities.cred_deb_tipo)
            Return _lstDebCred
        End Get
        Set(value As List(Of Entities.cred_deb_tipo))
            _lstDebCred = value
        End Set
    End Property

    ''' <summary>
    ''' Delivery notes being invoiced. The remito-to-invoice builders read their lines, and
    ''' PersistirNotaCredDebCantidad stamps each one as delivered.
    ''' </summary>
    Public Property lstRemito() As List(Of Entities.remito)
        Get
            If _lstRemito Is Nothing Then _lstRemito = New List(Of Entities.remito)
            Return _lstRemito
        End Get
        Set(value As List(Of Entities.remito))
            _lstRemito = value
        End Set
    End Property


    ''' <summary>
    ''' Delivery-note lines whose vCantidadPendienteParcialFL the save methods consume in list
    ''' order. The counters are decremented in memory, so quantity a line has already claimed is not
    ''' offered to a later line in the same save.
    ''' </summary>
    Public Property lstRemitoLinea() As List(Of Entities.remito_linea)
        Get
            If _lstRemitoLinea Is Nothing Then _lstRemitoLinea = New List(Of Entities.remito_linea)
            Return _lstRemitoLinea
        End Get
        Set(value As List(Of Entities.remito_linea))
            _lstRemitoLinea = value
        End Set
    End Property

    ''' <summary>
    ''' Purchase-order lines. CargarOrdenEnFactura turns them into invoice lines.
    ''' PersistirFacturaCompra consumes their vCantidadPendienteParcialFact the same way
    ''' delivery-note quantities are consumed.
    ''' </summary>
    Public Property lstOrdenCompraLinea() As List(Of Entities.ordencompra_linea)
        Get
            If _lstOrdenCompraLinea Is Nothing Then _lstOrdenCompraLinea = New List(Of Entities.ordencompra_linea)
            Return _lstOrdenCompraLinea
        End Get
        Set(value As List(Of Entities.ordencompra_linea))
            _lstOrdenCompraLinea = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the working line's product components whose type name equals "flete" in any letter
    ''' case. Reading FacturaLinea.Producto goes through the lazy FacturaLinea accessor.
    ''' </summary>
    Public Function CargarListaOtrosCalculos() As List(Of Entities.producto_calculo)
        Return FacturaLinea.Producto.lstProductoCalculo.FindAll(Function(x) x.Tipo_producto_calculo.tipo.ToLower = "flete")
    End Function

    ''' <summary>
    ''' Flips the sign of every line price in place. Calling it twice restores the originals: 150
    ''' becomes -150, then 150 again.
    ''' </summary>
    Public Sub ImportesNegativos()
        For Each fl In Factura.lst_FacturaLinea
            fl.precio = fl.precio * -1
        Next
    End Sub


    ''' <summary>
    ''' Merges invoice lines by producto_id, summing their quantities and keeping the Producto of
    ''' the first line in each group. Lines (product 7, qty 2), (product 7, qty 3) and (product 9,
    ''' qty 1) give two entries with selected quantities 5 and 1. An invoice with no lines gives an
    ''' empty list.
    ''' </summary>
    Public Function BlackList() As List(Of Entities.producto_cantidad)
        Dim lstProdCant As New List(Of Entities.producto_cantidad)
        For Each prod_cant_v In Factura.lst_FacturaLinea _
                .GroupBy(Function(fl) fl.producto_id, Function(producto_id, g) New With {.producto_id = producto_id, .Group = g}) _
                .Select(Function(a) New With {.cantidad = a.Group.Sum(Function(x) x.cantidad), .Producto = a.Group.First.Producto})
            Dim Producto_cantidad As New Entities.producto_cantidad
            With Producto_cantidad
                ' producto_id is taken from the grouped Producto object rather than from the
                ' grouping key, so the two agree only when a line's Producto matches its
                ' producto_id.
                .producto_id = prod_cant_v.Producto.id
                .Producto = prod_cant_v.Producto
                .v_CantidadSeleccionada = prod_cant_v.cantidad
            End With
            lstProdCant.Add(Producto_cantidad)
        Next
        Return lstProdCant
    End Function

    ''' <summary>
    ''' Builds the VAT choices for a purchase. It optionally puts first a zero-rate entry that
    ''' exists only in memory (grupo and nombre "IVA", valor 0, no id set here). It then adds every
    ''' catalogue tax whose grupo is "IVA" and whose tipo is "CREDITO", both compared without regard
    ''' to case.
    ''' </summary>
    Public Function ListaIvaCompra(Optional incluirIvaCero As Boolean = True) As List(Of Entities.impuesto)
        Dim lstImpuesto As New List(Of Entities.impuesto)
        If incluirIvaCero Then
            Dim ivaCero As New Entities.impuesto With {.valor = 0, .nombre = "IVA", .grupo = "IVA"}
            lstImpuesto.Add(ivaCero)
        End If

        lstImpuesto.AddRange(Entities.ClsEnumerados.Instancia.lst_impuesto.Where(Function(imp) imp.grupo.ToUpper = "IVA" And imp.tipo.ToUpper = "CREDITO").ToList())

        Return lstImpuesto
    End Function

    ''' <summary>
    ''' Prepares the invoice held in NotaCredDeb as a credit or debit note. Each line gets a
    ''' cred_deb record that points at the original line and carries a clone of it as the new note
    ''' line.
    ''' </summary>
    Public Sub CrearNotaCredDeb()

        NotaCredDeb = Factura
        For Each fl As Entities.factura_linea In NotaCredDeb.lst_FacturaLinea
            ' Every line is forced to the first currency in the catalogue list, whatever it had
            ' before.
            fl.moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
            Dim credDeb As New Entities.cred_deb
            credDeb.Factura_linea = fl
            credDeb.factura_linea_id = fl.id
            ' The cloned line gets id 0 and so does the link to it, so a later insert creates a
            ' new row instead of overwriting the original line.
            credDeb.Cred_Deb_Linea = fl.Clone()
            credDeb.Cred_Deb_Linea.id = 0
            credDeb.cred_deb_linea_id = 0
            ' The reason dialog opens and the cred_deb is attached only for lines that have none
            ' yet, so calling this again neither prompts twice nor adds duplicates. Cancelling the
            ' dialog records an empty observation and still attaches the record.
            If fl.lst_CredDeb.Count = 0 Then
                Dim FrmMotivoNC As New FrmMotivoNC(fl.descripcion)
                If FrmMotivoNC.ShowDialog() = DialogResult.OK Then
                    credDeb.observaciones = CStr(FrmMotivoNC.Tag)
                Else
                    credDeb.observaciones = ""
                End If

                fl.lst_CredDeb.Add(credDeb)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves Factura as a new credit or debit note. The order is: a process row first, so its id
    ''' can be stamped on the note header; then the header; then each line, linked to its original
    ''' line, to pending delivery-note quantities and to any rejected cheque; then taxes and
    ''' delivery-note stamps. Factura finally takes the new ids so that CompraContable_nueva posts
    ''' the entries against the stored note.
    ''' </summary>
    Public Sub PersistirNotaCredDebCantidad()
        Dim oProceso As New Entities.proceso(Factura.tipo_factura, Factura.nro_factura, Factura.fecha, "")
        oProceso.observacion = Factura.observacion
        oProceso.Insert(getConn, gettrn)

        Dim NcDbFactura As New Entities.factura
        ' The header is inserted from a clone of Factura, and its in-memory line list is then
        ' emptied and rebuilt from the lines actually inserted below.
        NcDbFactura = Factura.Clone()
        NcDbFactura.proceso_id = oProceso.id
        NcDbFactura.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
        NcDbFactura.Insert(getConn, gettrn)

        NcDbFactura.lst_FacturaLinea.Clear()

        With Factura

            ' Lines flagged "D" are neither saved nor linked.
            For Each fl In .lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")

                Dim fl_nuevo As New Entities.factura_linea
                ' The line's single CredDeb, normally prepared by CrearNotaCredDeb, links the
                ' original line to the new one.
                Dim ncd As Entities.cred_deb = fl.CredDeb

                fl_nuevo = fl.Clone
                fl_nuevo.factura_id = NcDbFactura.id
                fl_nuevo.moneda_id = fl.moneda_id

                fl_nuevo.Insert(getConn, gettrn)

                ' The link row is inserted only when the original line has a stored id. Lines that
                ' were never saved keep their new note line but get no cred_deb row.
                ncd.factura_linea_id = ncd.Factura_linea.id
                ncd.cred_deb_linea_id = fl_nuevo.id
                If ncd.factura_linea_id > 0 Then
                    ncd.Insert(getConn, gettrn)
                End If

                ' Greedy allocation of this line's quantity across pending delivery-note lines of
                ' the same product, in list order. For quantity 10 against pending 4 then 8: the
                ' first note line is fully used (link 4, remaining 6), the second covers the rest
                ' (link 6, leaving it 2 pending), and the loop exits. Quantity beyond the total
                ' pending is left without a link.
                If lstRemitoLinea.Any Then
                    Dim cantidadNC As Decimal = fl_nuevo.cantidad
                    For Each rl In lstRemitoLinea.FindAll(Function(x) x.vCantidadPendienteParcialFL > 0 AndAlso x.producto_id = fl_nuevo.producto_id)

                        Dim flrl_rl As New Entities.factura_linea_remito_linea

                        If rl.vCantidadPendienteParcialFL >= cantidadNC Then

                            flrl_rl.remito_linea_id = rl.id
                            flrl_rl.factura_linea_id = fl_nuevo.id
                            flrl_rl.cantidad = cantidadNC
                            flrl_rl.Insert(getConn, gettrn)

                            ' Only a blank or "-" remito number is replaced. The first delivery
                            ' note linked therefore names the line, and later links do not change
                            ' it.
                            If fl_nuevo.nro_remito = "-" Or fl_nuevo.nro_remito = "" Then
                                fl_nuevo.nro_remito = flrl_rl.Remito_linea.Remito.num_remito
                                fl_nuevo.Update(getConn, gettrn)
                            End If

                            rl.vCantidadPendienteParcialFL -= cantidadNC
                            cantidadNC = 0
                        Else
                            flrl_rl.remito_linea_id = rl.id
                            flrl_rl.factura_linea_id = fl_nuevo.id
                            flrl_rl.cantidad = rl.vCantidadPendienteParcialFL
                            flrl_rl.Insert(getConn, gettrn)

                            If fl_nuevo.nro_remito = "-" Or fl_nuevo.nro_remito = "" Then
                                fl_nuevo.nro_remito = flrl_rl.Remito_linea.Remito.num_remito
                                fl_nuevo.Update(getConn, gettrn)
                            End If

                            rl.vCantidadPendienteParcialFL -= rl.vCantidadPendienteParcialFL
                            cantidadNC -= flrl_rl.cantidad
                        End If

                        If cantidadNC <= 0 Then
                            Exit For
                        End If

                    Next
                End If

                ' For a cheque line, a neutral "EN PROVEEDOR - RECHAZADO" movement is recorded
                ' against the new note line. The cheque's rechazado date is set to that movement's
                ' exact timestamp, and EliminarFactura later compares the two to decide whether to
                ' undo the rejection.
                If fl.Cheque_Movimiento.Cheque.id > 0 Then
                    Dim chq_mov As Entities.cheque_movimiento = fl.Cheque_Movimiento
                    chq_mov.cheque_id = chq_mov.Cheque.id
                    chq_mov.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    chq_mov.movimiento_estado_id = Entities.movimiento_estado.getIdEstado("EN PROVEEDOR - RECHAZADO", "NEUTRO")
                    chq_mov.fechahora = FechaHora
                    chq_mov.factura_linea_id = fl_nuevo.id
                    chq_mov.Insert(getConn, gettrn)

                    chq_mov.Cheque.rechazado = chq_mov.fechahora
                    chq_mov.Cheque.Update(getConn, gettrn)
                End If

                NcDbFactura.lst_FacturaLinea.Add(fl_nuevo)
            Next

            ' Non-deleted tax rows are moved onto the new note by overwriting factura_id and
            ' inserted as new rows.
            For Each fi In .lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
                fi.factura_id = NcDbFactura.id
                fi.Insert(getConn, gettrn)
            Next

            ' Every delivery note on the screen is stamped as delivered with the current time,
            ' even if none of its lines was consumed above.
            If lstRemito.Count > 0 Then
                For Each r As Entities.remito In lstRemito
                    r.entregado = Entities.ClsMain.FechaHora
                    r.Update(getConn, gettrn)
                Next
            End If
            ' Factura keeps its lines but now carries the stored note's id and process, so the
            ' accounting call that follows refers to persisted rows.
            Factura.id = NcDbFactura.id
            Factura.proceso_id = NcDbFactura.proceso_id

            ClsCompraContable.CompraContable_nueva(Factura, Entities.ClsEnumerados.Instancia.lst_Moneda.First, Entities.ClsVariablesSesion.Instancia)

        End With
    End Sub

    ''' <summary>
    ''' Saves a purchase invoice. A header in state "N" is inserted under a new process; a state "U"
    ''' header with an id is updated; any other state saves no header but still saves lines under
    ''' the current id. Lines are then saved and matched to pending delivery-note and order
    ''' quantities, costs optionally updated, taxes and payment details synced, and accounting
    ''' posted unless guardaParcial is True.
    ''' </summary>
    Public Sub PersistirFacturaCompra(Optional actualizarCosto As Boolean = False, Optional idListaPrecio As Integer = 0, Optional lstFlAct As List(Of Entities.factura_linea) = Nothing, Optional guardaParcial As Boolean = False, Optional monedaCargaId As Integer = 1)
        With Factura
            If Factura.EstadoFila = "N" Then
                Dim oProceso As New Entities.proceso("REGISTRO FACTURA COMPRA", "", Date.MinValue, "")

                oProceso.fecha_operacion = Factura.fecha
                ' The value each Insert returns is used as the new row's id, so the process must
                ' be inserted before the header that references it.
                .proceso_id = oProceso.Insert(getConn, gettrn)
                .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                .id = .Insert(getConn, gettrn)

            ElseIf Factura.EstadoFila = "U" And Factura.id > 0 Then
                ' When no line is linked to a delivery-note line, ActualizarFacturaCompra clears
                ' the stored lines and journal entries before updating the header, and the loop
                ' below writes the lines again. When any line already has such links, only the
                ' header is updated, so the existing lines and links stay in place.
                If Not .lst_FacturaLinea.Exists(Function(x) x.lst_factura_Linea_Remito_Linea.Any) Then
                    ActualizarFacturaCompra()
                Else
                    .Update(getConn, gettrn)
                End If
                ' The process timestamp is refreshed on every update, whichever branch ran.
                Factura.Proceso.fechahora = Entities.ClsMain.FechaHora
                Factura.Proceso.Update(getConn, gettrn)
            End If

            ' The ToList snapshot lets the loop work on a fixed set of lines. Each line is
            ' repointed to the header id, forced to the first catalogue currency and inserted or
            ' updated.
            For Each fl In .lst_FacturaLinea.Where(Function(l) l.EstadoFila <> "D").ToList
                fl.factura_id = .id
                fl.moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                fl.InsertUpdate(getConn, gettrn)

                ' Same greedy matching as in the credit-note save. Because pending counts shrink
                ' in memory, two lines of one product share them in order: lines of 3 and 3
                ' against one delivery-note line with 4 pending link 3 and then 1, and the last 2
                ' units stay unlinked.
                If lstRemitoLinea.Any Then
                    Dim cantidadComp As Decimal = fl.cantidad
                    For Each rl In lstRemitoLinea.FindAll(Function(x) x.vCantidadPendienteParcialFL > 0 AndAlso x.producto_id = fl.producto_id)

                        Dim flrl_rl As New Entities.factura_linea_remito_linea

                        If rl.vCantidadPendienteParcialFL >= cantidadComp Then

                            flrl_rl.remito_linea_id = rl.id
                            flrl_rl.factura_linea_id = fl.id
                            flrl_rl.cantidad = cantidadComp
                            flrl_rl.Insert(getConn, gettrn)

                            If fl.nro_remito = "-" Or fl.nro_remito = "" Then
                                fl.nro_remito = flrl_rl.Remito_linea.Remito.num_remito
                                fl.Update(getConn, gettrn)
                            End If

                            rl.vCantidadPendienteParcialFL -= cantidadComp
                            cantidadComp = 0
                        Else
                            flrl_rl.remito_linea_id = rl.id
                            flrl_rl.factura_linea_id = fl.id
                            flrl_rl.cantidad = rl.vCantidadPendienteParcialFL
                            flrl_rl.Insert(getConn, gettrn)

                            If fl.nro_remito = "-" Or fl.nro_remito = "" Then
                                fl.nro_remito = flrl_rl.Remito_linea.Remito.num_remito
                                fl.Update(getConn, gettrn)
                            End If

                            rl.vCantidadPendienteParcialFL -= rl.vCantidadPendienteParcialFL
                            cantidadComp -= flrl_rl.cantidad

                        End If

                        If cantidadComp <= 0 Then
                            Exit For
                        End If
                    Next

                End If

                ' Purchase-order lines are matched the same way, against
                ' vCantidadPendienteParcialFact, but the line's remito number is not touched.
                If lstOrdenCompraLinea.Any Then
                    Dim cantidadComp As Decimal = fl.cantidad
                    For Each ol In lstOrdenCompraLinea.FindAll(Function(x) x.vCantidadPendienteParcialFact > 0 AndAlso x.producto_id = fl.producto_id)

                        Dim fl_ol As New Entities.ordencompra_linea_comprobante_linea

                        If ol.vCantidadPendienteParcialFact >= cantidadComp Then

                            fl_ol.ordencompra_linea_id = ol.id
                            fl_ol.factura_linea_id = fl.id
                            fl_ol.cantidad = cantidadComp
                            fl_ol.Insert(getConn, gettrn)
                            ol.vCantidadPendienteParcialFact -= cantidadComp
                            cantidadComp = 0
                        Else
                            fl_ol.ordencompra_linea_id = ol.id
                            fl_ol.factura_linea_id = fl.id
                            fl_ol.cantidad = ol.vCantidadPendienteParcialFact
                            fl_ol.Insert(getConn, gettrn)

                            ol.vCantidadPendienteParcialFact -= ol.vCantidadPendienteParcialFact
                            cantidadComp -= fl_ol.cantidad

                        End If

                        If cantidadComp <= 0 Then
                            Exit For
                        End If
                    Next

                End If
                ' And binds tighter than AndAlso, so lstFlAct is only searched when the line has a
                ' product and actualizarCosto is True. Callers that pass actualizarCosto True must
                ' therefore also pass lstFlAct, which lists the lines whose products get their
                ' cost components rewritten.
                If fl.producto_id > 0 _
                    And actualizarCosto _
                    AndAlso lstFlAct.Exists(Function(x) x.producto_id = fl.producto_id) Then
                    ActualizarComponentesCosto(fl, monedaCargaId)
                End If
            Next
            ' A tax flagged "D" has factura_id cleared and is deleted. Every other tax is attached
            ' to the header and inserted or updated.
            For Each fi In .lst_FacturaImpuesto
                If fi.EstadoFila = "D" Then
                    fi.factura_id = 0
                    fi.Delete(getConn, gettrn)
                Else
                    fi.factura_id = .id
                    fi.InsertUpdate(getConn, gettrn)
                End If
            Next
            ' factura_id is set before the state check, so deleted payment details also carry the
            ' header id when Delete runs.
            For Each pp In .lst_PagoDetalle
                pp.factura_id = .id
                If pp.EstadoFila = "D" Then
                    pp.Delete(getConn, gettrn)
                Else
                    pp.InsertUpdate(getConn, gettrn)
                End If
            Next
        End With

        ' A partial save stops here with nothing posted to accounting. The posting uses the first
        ' catalogue currency.
        If Not guardaParcial Then
            Dim moneda As New Entities.moneda
            moneda = Entities.ClsEnumerados.Instancia.lst_Moneda.First
            ClsCompraContable.CompraContable_nueva(Factura, moneda, Entities.ClsVariablesSesion.Instancia)
        End If


    End Sub

    ''' <summary>
    ''' Turns an imported purchase document into an unsaved invoice with tipo_factura "COMPRA". It
    ''' copies the header fields and the load currency and rate into the Adic fields, then adds one
    ''' line per imported line. Nothing is persisted here.
    ''' </summary>
    Public Function CargarFacturaFromImportFcCompraJson(fac_json As fc_compra_json) As Entities.factura

        Dim fac As New Entities.factura
        With fac
            .nro_factura = fac_json.nro_factura
            .fecha = fac_json.vFecha
            Dim ldt_venc As Date
            ' The due date is set only when the text parses as a date under the current culture.
            ' Otherwise the invoice keeps its default vencimiento.
            If Not String.IsNullOrWhiteSpace(fac_json.vencimiento) AndAlso Date.TryParse(fac_json.vencimiento, ldt_venc) Then
                .vencimiento = ldt_venc
            End If
            .tipo = fac_json.tipo
            .tipo_factura = "COMPRA"
            .vMonedaCargaIdAdic = fac_json.MonedaCarga.id
            .vCotizacionAdic = fac_json.MonedaCarga.cotizacion

            ' Each imported line carries either a product (producto_id, npProducto) or an expense
            ' type with its own due date and branch. All of these fields are copied as they are,
            ' whichever applies.
            For Each ln_fc_c In fac_json.lineas
                Dim fl As New Entities.factura_linea
                fl.cod_bar = ln_fc_c.codigo
                fl.producto_id = ln_fc_c.producto_id
                fl.Producto = ln_fc_c.npProducto

                fl.gasto_tipo_id = ln_fc_c.gasto_tipo_id
                fl.Gasto_tipo = ln_fc_c.npGastoTipo
                fl.vencimiento = ln_fc_c.npVencimientoGasto
                fl.sucursal_id = ln_fc_c.npSucursalGastoId

                fl.cantidad = ln_fc_c.vCantDecimal
                fl.descripcion = ln_fc_c.descripcion
                Dim ParamCotizacion As Boolean = Entities.cfg_Configuracion.Param_USA_COTIZACION_FACTURA_COMPRA
                ' The line price is the amount before bonification. The bonification and its type
                ' go to separate fields, and the type is upper-cased so later comparisons see one
                ' letter case.
                fl.precio = ln_fc_c.vImporteSinBonificacionDec
                fl.iva = CDec(ln_fc_c.iva)
                fl.bonificacion = ln_fc_c.vBonificacionDec
                fl.vTipoBonif = ln_fc_c.tipo_bonificacion.ToUpper
                fl.vTipoIvaAdic = ln_fc_c.npImpIva.vTipoIvaAdic

                fl.npImpIva = ln_fc_c.npImpIva

                .lst_FacturaLinea.Add(fl)
            Next
        End With
        Return fac
    End Function

    ''' <summary>
    ''' Rewrites a product's cost components from one invoice line, once per target price list. For
    ''' each component type listed in vListaTipoProdCalculoActualizar, the component is found or
    ''' created and then given its new amount. The product's component list is left holding only the
    ''' components to be saved, followed by a recalculation of the product and any group members.
    ''' </summary>
    Public Sub ActualizarComponentesCosto(fl As Entities.factura_linea, monedaCargaId As Integer)
        ' A load currency of 0 falls back to currency id 1.
        If monedaCargaId = 0 Then
            monedaCargaId = 1
        End If
        Dim oProducto As New ClsProducto
        ' The session company's components are kept aside and the product's own list is cleared.
        ' From here on that list gathers only new, changed or "D"-flagged components, and
        ' components of other companies are no longer in it.
        Dim lstProdCalc = fl.Producto.lstProductoCalculo.FindAll(Function(x) x.empresa_id = Entities.ClsVariablesSesion.Instancia.Empresa.id)
        fl.Producto.lstProductoCalculo.Clear()

        Dim pc_Util As Entities.producto_calculo
        Dim pc_PrecioVenta As Entities.producto_calculo

        ' When the line names no price lists, the configured default list is the only target.
        Dim lstListaPrecio As List(Of Entities.lista_precio) = fl.vListaPrecioActualizar
        If lstListaPrecio Is Nothing OrElse lstListaPrecio.Count = 0 Then
            If lstListaPrecio Is Nothing Then lstListaPrecio = New List(Of Entities.lista_precio)
            lstListaPrecio.Add(Entities.cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO)
        End If

        For Each lpActualizar In lstListaPrecio
            ' Reset for each price list so that the define_precio step below never sees a
            ' component from the previous list.
            pc_Util = Nothing
            pc_PrecioVenta = Nothing
            'costo bruto
            If Not fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc)
                                                                 Return tpc.tipo = "COSTO BRUTO" _
                                                                        AndAlso tpc.formacalculo = "Importe"
                                                             End Function) Then

            Else
                Dim tpc = fl.vListaTipoProdCalculoActualizar.First(Function(c)
                                                                       Return c.tipo = "COSTO BRUTO" _
                                                                           AndAlso c.formacalculo = "Importe"
                                                                   End Function)
                Dim tpc_costo As Entities.tipo_producto_calculo = tpc
                Dim prod_calcCosto As New Entities.producto_calculo
                ' When more than one stored cost component exists for this list, all of them are
                ' flagged "D" and queued, and a single new one is created below. Two old rows for
                ' list 3 thus end as two deletions plus one insert.
                If lstProdCalc.FindAll(Function(x) _
                                         x.tipo_producto_calculo_id = tpc_costo.id _
                                         AndAlso x.lista_precio_id = lpActualizar.id).Count > 1 Then
                    prod_calcCosto = Nothing

                    For Each pc In lstProdCalc.FindAll(Function(x) _
                                         x.tipo_producto_calculo_id = tpc_costo.id _
                                         AndAlso x.lista_precio_id = lpActualizar.id).ToList
                        pc.EstadoFila = "D"
                        fl.Producto.lstProductoCalculo.Add(pc)
                    Next

                Else
                    prod_calcCosto = lstProdCalc.Find(Function(x)
                                                          Return x.tipo_producto_calculo_id = tpc_costo.id _
                                                              AndAlso x.lista_precio_id = lpActualizar.id
                                                      End Function)
                End If
                ' crearComponentePC takes the variable ByRef, so after the call the local points
                ' at the newly built component.
                If prod_calcCosto Is Nothing Then
                    crearComponentePC(fl, prod_calcCosto, tpc_costo, monedaCargaId, lpActualizar.id)
                End If

                If prod_calcCosto IsNot Nothing Then
                    ' The cost is stored in the load currency, and its amount is the line's
                    ' vCostoBrutoAct.
                    prod_calcCosto.moneda_id = monedaCargaId
                    prod_calcCosto.importe = fl.vCostoBrutoAct
                    fl.Producto.lstProductoCalculo.Add(prod_calcCosto)
                End If
            End If

            'iva
            If Not fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc)
                                                                 Return tpc.tipo = "IVA" _
                                                                     AndAlso tpc.formacalculo = "Porcentaje"
                                                             End Function) Then

            Else
                Dim tpc = fl.vListaTipoProdCalculoActualizar.First(Function(c)
                                                                       Return c.tipo = "IVA" _
                                                                           AndAlso c.formacalculo = "Porcentaje"
                                                                   End Function)
                Dim tpc_iva As Entities.tipo_producto_calculo = tpc
                Dim prod_calc As Entities.producto_calculo = lstProdCalc.Find(Function(x)
                                                                                  Return x.tipo_producto_calculo_id = tpc_iva.id _
                                                                                      AndAlso x.lista_precio_id = lpActualizar.id
                                                                              End Function)
                ' A missing VAT component is created only when the line's rate is above zero or
                ' its VAT type is not "G". A zero rate of type "G" creates nothing, while an
                ' existing component is still updated, even to 0.
                If prod_calc Is Nothing Then
                    If fl.v_ivaAct > 0 _
                                OrElse fl.vTipoIvaAdic <> "G" Then
                        crearComponentePC(fl, prod_calc, tpc_iva, Entities.ClsEnumerados.Instancia.lst_Moneda.First.id, lpActualizar.id)
                    End If
                End If

                If prod_calc IsNot Nothing Then
                    prod_calc.moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    prod_calc.importe = fl.v_ivaAct
                    ' Type "G" is stored as an empty VAT type and any other type is copied from
                    ' the line.
                    If fl.vTipoIvaAdic <> "G" Then
                        prod_calc.vTipoIvaAdic = fl.vTipoIvaAdic
                    Else
                        prod_calc.vTipoIvaAdic = ""
                    End If

                    fl.Producto.lstProductoCalculo.Add(prod_calc)
                End If
            End If
            ' suntuario
            If Entities.ClsEnumerados.Instancia.lst_impuesto.Exists(Function(x) x.grupo = "SUNTUARIO") Then
                If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc)
                                                                 Return tpc.tipo = "SUNTUARIO" _
                                                                     AndAlso tpc.formacalculo = "Porcentaje"
                                                             End Function) Then


                    Dim tpc = fl.vListaTipoProdCalculoActualizar.First(Function(c)
                                                                           Return c.tipo = "SUNTUARIO" _
                                                                               AndAlso c.formacalculo = "Porcentaje"
                                                                       End Function)
                    Dim tpc_suntuario As Entities.tipo_producto_calculo = tpc
                    Dim pc_suntuario As Entities.producto_calculo = lstProdCalc.Find(Function(x)
                                                                                         Return x.tipo_producto_calculo_id = tpc_suntuario.id _
                                                                                             AndAlso x.lista_precio_id = lpActualizar.id
                                                                                     End Function)
                    If pc_suntuario Is Nothing _
                    AndAlso fl.suntuario > 0 Then
                        crearComponentePC(fl, pc_suntuario, tpc_suntuario, Entities.ClsEnumerados.Instancia.lst_Moneda.First.id, lpActualizar.id)
                    End If

                    If pc_suntuario IsNot Nothing Then
                        pc_suntuario.moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                        pc_suntuario.importe = fl.suntuario
                        fl.Producto.lstProductoCalculo.Add(pc_suntuario)
                    End If
                End If
            End If

            'utilidad
            Dim AplicaUtilidad As Boolean = fl.vAdicPrecioCalculadoNuevo
            ' Margin (UTILIDAD): AplicaUtilidad starts true when the line's price is to be
            ' calculated and becomes true when the line carries a positive margin. A component is
            ' created only when AplicaUtilidad holds. Found or new, it is stored with the line's
            ' margin only if the line's additional-field names match the margin pattern.
            If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc)
                                                             Return tpc.tipo = "UTILIDAD" _
                                                                 AndAlso tpc.formacalculo = "Porcentaje"
                                                         End Function) Then

                Dim tpc = fl.vListaTipoProdCalculoActualizar.First(Function(c)
                                                                       Return c.tipo = "UTILIDAD" _
                                                                           AndAlso c.formacalculo = "Porcentaje"
                                                                   End Function)
                Dim tpc_util As Entities.tipo_producto_calculo = tpc
                If fl.vAdicUtilidad > 0 Then AplicaUtilidad = True

                Dim vNombresAdicionales = fl.vLstNombresAdicionales
                ' Like treats vNombreAdicUtilidad as a pattern, so wildcard characters in it match
                ' several field names.
                Dim ActualizaUtilidad As Boolean = vNombresAdicionales.Exists(Function(x) x Like Entities.factura_linea.vNombreAdicUtilidad)

                pc_Util = lstProdCalc.Find(Function(x)
                                               Return x.tipo_producto_calculo_id = tpc_util.id _
                                                   AndAlso x.lista_precio_id = lpActualizar.id
                                           End Function)
                Dim prod_util_tmp As Decimal = fl.vAdicUtilidad

                If pc_Util Is Nothing Then
                    If AplicaUtilidad Then
                        crearComponentePC(fl, pc_Util, tpc_util, Entities.ClsEnumerados.Instancia.lst_Moneda.First.id, lpActualizar.id)
                    End If
                End If
                If pc_Util IsNot Nothing Then
                    If ActualizaUtilidad Then
                        pc_Util.moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                        pc_Util.importe = prod_util_tmp
                        fl.Producto.lstProductoCalculo.Add(pc_Util)
                    End If
                End If
            Else
                ' When the margin type was not requested, pc_Util is still Nothing from the reset
                ' above. If a margin applies, a new component is cloned from the type of the first
                ' stored UTILIDAD percentage component and queued without an amount. That path
                ' needs such a component to exist, because First throws otherwise.
                If pc_Util Is Nothing Then
                    If AplicaUtilidad Then
                        Dim pc_Util_Init As Entities.producto_calculo = lstProdCalc.First(Function(c)
                                                                                              Return c.Tipo_producto_calculo.tipo = "UTILIDAD" _
                                                                                                  AndAlso c.Tipo_producto_calculo.formacalculo = "Porcentaje"
                                                                                          End Function)
                        crearComponentePC(fl, pc_Util, pc_Util_Init.Tipo_producto_calculo, Entities.ClsEnumerados.Instancia.lst_Moneda.First.id, lpActualizar.id)
                        fl.Producto.lstProductoCalculo.Add(pc_Util)
                    End If
                End If
            End If


            'venta
            Dim NuevoPrecioFijo As Boolean = Not fl.vAdicPrecioCalculadoNuevo
            ' Sale price by amount: this mirrors the margin block. A fixed price is wanted when
            ' the price is not calculated or when the line carries a positive new fixed price, and
            ' the value is saved only when the matching additional field is named. The price uses
            ' the load currency.
            If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc)
                                                             Return tpc.tipo = "PRECIO VENTA" _
                                                                 AndAlso tpc.formacalculo = "Importe"
                                                         End Function) Then
                Dim tpc = fl.vListaTipoProdCalculoActualizar.First(Function(c)
                                                                       Return c.tipo = "PRECIO VENTA" _
                                                                           AndAlso c.formacalculo = "Importe"
                                                                   End Function)
                Dim tpc_pv_imp As Entities.tipo_producto_calculo = tpc
                If fl.vAdicPrecioFijoNuevo > 0 Then
                    NuevoPrecioFijo = True
                End If
                Dim vNombresAdicionales = fl.vLstNombresAdicionales
                Dim ActualizaPvImporte As Boolean = vNombresAdicionales.Exists(Function(x) x Like Entities.factura_linea.vNombreAdicPrecioFijoNuevo)
                pc_PrecioVenta = lstProdCalc.Find(Function(x)
                                                      Return x.tipo_producto_calculo_id = tpc_pv_imp.id _
                                                          AndAlso x.lista_precio_id = lpActualizar.id
                                                  End Function)
                Dim pc_PrecioVenta_tmp = fl.vAdicPrecioFijoNuevo

                If pc_PrecioVenta Is Nothing Then
                    If NuevoPrecioFijo Then
                        crearComponentePC(fl, pc_PrecioVenta, tpc_pv_imp, monedaCargaId, lpActualizar.id)
                    End If
                End If
                If pc_PrecioVenta IsNot Nothing Then
                    If ActualizaPvImporte Then
                        pc_PrecioVenta.moneda_id = monedaCargaId
                        pc_PrecioVenta.importe = pc_PrecioVenta_tmp
                        fl.Producto.lstProductoCalculo.Add(pc_PrecioVenta)
                    End If
                End If
            Else
                ' When the sale-price type was not requested, the new component copies the type of
                ' the first stored PRECIO VENTA amount component. That component must exist for
                ' First to succeed.
                If pc_PrecioVenta Is Nothing Then
                    If NuevoPrecioFijo Then
                        Dim tpcPvActInit As Entities.producto_calculo = lstProdCalc.First(Function(c)
                                                                                              Return c.Tipo_producto_calculo.tipo = "PRECIO VENTA" _
                                                                                                  AndAlso c.Tipo_producto_calculo.formacalculo = "Importe"
                                                                                          End Function)

                        crearComponentePC(fl, pc_PrecioVenta, tpcPvActInit.Tipo_producto_calculo, monedaCargaId, lpActualizar.id)
                        fl.Producto.lstProductoCalculo.Add(pc_PrecioVenta)
                    End If
                End If
            End If

            ' Exactly one of margin or sale price is marked as defining the price. A calculated
            ' price makes AplicaUtilidad true, and a fixed price makes NuevoPrecioFijo true, so
            ' the block above has already found or created the component this branch dereferences.
            If fl.vAdicPrecioCalculadoNuevo Then
                pc_Util.define_precio = True
                If pc_PrecioVenta IsNot Nothing Then
                    pc_PrecioVenta.define_precio = False
                End If
            Else
                pc_PrecioVenta.define_precio = True
                If pc_Util IsNot Nothing Then
                    pc_Util.define_precio = False
                End If
            End If

            ' flete
            If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc)
                                                             Return tpc.tipo = "FLETE" _
                                                                 AndAlso tpc.formacalculo = "Porcentaje"
                                                         End Function) Then

                ' Freight as a percentage is created whenever it is missing and always gets the
                ' line's freight percentage in the first catalogue currency.
                Dim tpc = fl.vListaTipoProdCalculoActualizar.First(Function(c)
                                                                       Return c.tipo = "FLETE" _
                                                                           AndAlso c.formacalculo = "Porcentaje"
                                                                   End Function)
                Dim tpc_flete As Entities.tipo_producto_calculo = tpc
                Dim pc_Flete As Entities.producto_calculo = lstProdCalc.Find(Function(x)
                                                                                 Return x.tipo_producto_calculo_id = tpc_flete.id _
                                                                                     AndAlso x.lista_precio_id = lpActualizar.id
                                                                             End Function)

                If pc_Flete Is Nothing Then
                    crearComponentePC(fl, pc_Flete, tpc_flete, Entities.ClsEnumerados.Instancia.lst_Moneda.First.id, lpActualizar.id)
                End If
                If pc_Flete IsNot Nothing Then
                    pc_Flete.moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    pc_Flete.importe = fl.vFletePorcAct
                    fl.Producto.lstProductoCalculo.Add(pc_Flete)
                End If
            End If

            ' Freight as an amount: duplicates are cleaned up like the cost duplicates. The new or
            ' surviving component takes its currency from vFleteImpMonedaId, replacing the load
            ' currency crearComponentePC assigned.
            If fl.vListaTipoProdCalculoActualizar.Exists(Function(tpc)
                                                             Return tpc.tipo = "FLETE" _
                                                                 AndAlso tpc.formacalculo = "Importe"
                                                         End Function) Then

                Dim tpc = fl.vListaTipoProdCalculoActualizar.First(Function(c)
                                                                       Return c.tipo = "FLETE" _
                                                                           AndAlso c.formacalculo = "Importe"
                                                                   End Function)
                Dim tpc_flete_imp As Entities.tipo_producto_calculo = tpc
                Dim pc_Flete As New Entities.producto_calculo

                If lstProdCalc.FindAll(Function(x) _
                                     x.tipo_producto_calculo_id = tpc_flete_imp.id _
                                     AndAlso x.lista_precio_id = lpActualizar.id).Count > 1 Then

                    pc_Flete = Nothing
                    For Each pc In lstProdCalc.FindAll(Function(x)
                                                           Return x.tipo_producto_calculo_id = tpc_flete_imp.id _
                                                               AndAlso x.lista_precio_id = lpActualizar.id
                                                       End Function).ToList
                        pc.EstadoFila = "D"
                        fl.Producto.lstProductoCalculo.Add(pc)
                    Next
                Else
                    pc_Flete = lstProdCalc.Find(Function(x)
                                                    Return x.tipo_producto_calculo_id = tpc_flete_imp.id _
                                                        AndAlso x.lista_precio_id = lpActualizar.id
                                                End Function)
                End If


                If pc_Flete Is Nothing Then
                    crearComponentePC(fl, pc_Flete, tpc_flete_imp, monedaCargaId, lpActualizar.id)
                End If
                If pc_Flete IsNot Nothing Then
                    pc_Flete.moneda_id = fl.vFleteImpMonedaId
                    pc_Flete.importe = fl.vFleteImpAct
                    fl.Producto.lstProductoCalculo.Add(pc_Flete)
                End If
            End If

            ' The line's product is always recalculated. When the product belongs to a
            ' cost-component group, the other products that ObtenerProdParaActualizar returns are
            ' recalculated too.
            Dim lstProducto_tmp As New List(Of Entities.producto)
            lstProducto_tmp.Add(fl.Producto)

            Dim lstProdAct As New List(Of Entities.producto)
            If fl.Producto.vGrupoComponenteCosto.id > 0 _
                    AndAlso Not lstProdAct.Exists(Function(x) x.id = fl.Producto.id) Then
                lstProdAct.Add(fl.Producto)
                Dim lstProdGrupoActCost As New List(Of Entities.producto)

                ' The group's update list is narrowed to the requested types that the group marks
                ' as updatable.
                fl.Producto.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar =
                    fl.vListaTipoProdCalculoActualizar.Where(Function(x)
                                                                 Return fl.Producto.vGrupoComponenteCosto.vlstComponentesGrupoActualizables.Exists(Function(y) y = x.tipo)
                                                             End Function).ToList

                lstProdGrupoActCost = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(fl.Producto, lstProdAct, False)
                If lstProdGrupoActCost.Any Then
                    lstProducto_tmp.AddRange(lstProdGrupoActCost)
                    lstProdAct.AddRange(lstProdGrupoActCost)
                End If
            End If

            ' Manufactured products built from these products are updated only when the
            ' configuration flag is on.
            If Entities.cfg_Configuracion.Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS Then
                Dim cls As New modStock.ClsProducto
                cls.actualizarCostosProductosFabricados(lstProducto_tmp)
            End If
            ' Each collected product is recalculated for the current price list at the current
            ' time before the loop moves to the next list.
            For Each p In lstProducto_tmp
                oProducto.ActualizarProductosCalculos(p, Entities.ClsMain.FechaHora, lpActualizar.id, True, False, Date.MinValue, 0, False)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Builds a fresh component in state "N" for the line's product, the given price list, type and
    ''' currency, stamped with the current time and user. The ByRef parameter hands the new object
    ''' back to the caller. The amount is left for the caller to set. The VAT type is copied only
    ''' for IVA components whose line type is not "G".
    ''' </summary>
    Private Sub crearComponentePC(fl As Entities.factura_linea, ByRef pc As Entities.producto_calculo, tpc As Entities.tipo_producto_calculo, monedaCargaId As Integer, plid As Integer)
        pc = New Entities.producto_calculo()
        With pc
            .producto_id = fl.producto_id
            .lista_precio_id = plid
            .Tipo_producto_calculo = tpc
            .tipo_producto_calculo_id = .Tipo_producto_calculo.id
            .moneda_id = monedaCargaId
            .fechahora = Entities.ClsMain.FechaHora
            .EstadoFila = "N"
            .usuario_id = Entities.ClsVariablesSesion.Instancia.Usuario.id
            If tpc.tipo = "IVA" AndAlso fl.vTipoIvaAdic <> "G" Then
                .vTipoIvaAdic = fl.vTipoIvaAdic
            End If
        End With

    End Sub

    ''' <summary>
    ''' Deletes the current credit/debit type when it is flagged "D" and otherwise inserts or
    ''' updates it. A failed delete is rethrown with a Spanish message placed before the original
    ''' text. The cached catalogue list is then cleared so that it no longer holds the pre-save
    ''' types.
    ''' </summary>
    Public Sub PersistirCreDeb()
        With CredDebTipo
            If .EstadoFila = "D" Then
                Try
                    .Delete(getConn, gettrn)
                Catch ex As Exception
                    Throw New Exception("La eliminacion no pudo realizarse." & vbCrLf & ex.Message)
                End Try
            Else
                .InsertUpdate(getConn, gettrn)
            End If
        End With
        Entities.ClsEnumerados.Instancia.lst_credDebTipo = Nothing
    End Sub

    ''' <summary>
    ''' Called from PersistirFacturaCompra for a stored invoice whose lines have no delivery-note
    ''' links. It deletes the journal entries of the invoice's process, then the lines, then updates
    ''' the header from a clone of Factura. The caller's line loop writes the lines again
    ''' afterwards.
    ''' </summary>
    Private Sub ActualizarFacturaCompra()

        Dim oFactura As New Entities.factura
        oFactura = Factura.Clone()
        For Each lb In oFactura.Proceso.lst_libro_diario
            lb.Delete(getConn, gettrn)
        Next

        oFactura.lst_FacturaLinea = Nothing
        For Each oFacturaLinea In oFactura.lst_FacturaLinea
            oFacturaLinea.Delete(getConn, gettrn)
        Next

        oFactura.Update(getConn, gettrn)
    End Sub

    ''' <summary>
    ''' For each line, the stock unit is inserted first so that its returned id can be set on the
    ''' line, and then the line itself is inserted. Both calls are plain inserts, so running this
    ''' twice writes new rows again.
    ''' </summary>
    Public Sub IngresoMercaderia()

        For Each fl In Factura.lst_FacturaLinea
            fl.factura_id = Factura.id
            fl.moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
            fl.producto_stk_id = fl.Producto_stk.Insert(getConn, gettrn)
            fl.Insert(getConn, gettrn)
        Next

    End Sub

    ''' <summary>
    ''' Loads the supplier's purchase invoices. An empty filter returns all of them; otherwise only
    ''' those whose number contains the text, compared case-sensitively. "0001" matches
    ''' "0001-00000123".
    ''' </summary>
    Public Function FillByFcCompra(ByVal Comprobante As String) As List(Of Entities.factura)
        If Comprobante.Length = 0 Then
            Return Entities.factura.FillListByTipoEntidad(getConn, Proveedor.entidad_id, "COMPRA", True)
        Else
            Return Entities.factura.FillListByTipoEntidad(getConn, Proveedor.entidad_id, "COMPRA", True).Where(Function(f) f.nro_factura.Contains(Comprobante)).ToList
        End If
    End Function

    ''' <summary>
    ''' Sectors of the branch in the current session.
    ''' </summary>
    Public Function SectoresEnSucursal() As List(Of Entities.sector)
        Return Entities.ClsEnumerados.Instancia.lst_Sector.Where(Function(s) s.sucursal_id = Entities.ClsVariablesSesion.Instancia.Sucursal.id).ToList
    End Function

    ''' <summary>
    ''' Fills the report with the current invoice and shows it in a non-modal viewer window, so the
    ''' call returns at once.
    ''' </summary>
    Public Sub ImprimirFacturaCompra()
        Dim Consulta As New FrmConsultaReports
        Dim Report As New rptFacturaCompra
        Report.CargarDatos(Factura)
        Consulta.ReportViewer1.Report = Report
        Consulta.ReportViewer1.RefreshReport()
        Consulta.Show()
    End Sub

    ''' <summary>
    ''' table is the grid table most recently bound, and the update helpers write to it. listaTablas
    ''' keeps one table per grid name across calls.
    ''' </summary>
    Private table As New DataTable
    Private listaTablas As New List(Of DataTable)

    ''' <summary>
    ''' Picks the cached table named after the grid, creating it and its columns the first time, and
    ''' refills all its rows from the invoice lines. Because table is reassigned here, later
    ''' ActualizarSource calls act on whichever grid was bound last.
    ''' </summary>
    Public Function FacturaLineasSource(ByRef grilla As DataGridView) As DataTable
        Dim nombreGrilla As String = grilla.Name
        table = listaTablas.Find(Function(x) x.TableName = nombreGrilla)
        If table Is Nothing Then
            table = New DataTable
            table.TableName = nombreGrilla
            listaTablas.Add(table)
        End If

        If table.Columns.Count = 0 Then CrearColumnasFijas()

        table.Rows.Clear()
        For Each oFacturaLinea In Factura.lst_FacturaLinea
            Dim oRow As DataRow
            oRow = table.NewRow
            oRow("id") = oFacturaLinea.id
            oRow("cantidad") = oFacturaLinea.cantidad
            oRow("cod_bar") = oFacturaLinea.cod_bar
            oRow("nro_remito") = oFacturaLinea.nro_remito
            oRow("descripcion") = oFacturaLinea.descripcion
            ' A zero price writes 0 to the percentage column without reading
            ' v_BonificacionPorcentaje.
            If oFacturaLinea.precio = 0 Then
                oRow("v_BonificacionPorcentaje") = 0
            Else
                oRow("v_BonificacionPorcentaje") = oFacturaLinea.v_BonificacionPorcentaje
            End If
            oRow("v_PrecioSinIva") = oFacturaLinea.v_PrecioSinIva
            oRow("precio") = oFacturaLinea.precio
            oRow("utilidad") = oFacturaLinea.vAdicUtilidad
            oRow("v_BonificacionSinIva") = oFacturaLinea.v_BonificacionSinIva
            oRow("bonificacion") = oFacturaLinea.bonificacion
            oRow("iva") = oFacturaLinea.iva
            oRow("v_SubtotalBruto") = oFacturaLinea.v_SubtotalBruto
            oRow("vSubtotalAFecha") = oFacturaLinea.vSubtotalAFecha(Date.MinValue)
            oRow("v_Vencimiento") = oFacturaLinea.v_Vencimiento
            ' The line object itself is stored in the row, and ActualizarSource finds the row by
            ' comparing this reference.
            oRow("factura_linea") = oFacturaLinea
            table.Rows.Add(oRow)
        Next
        Return table
    End Function

    Private Sub CrearColumnasFijas()
        table.Columns.Add("id", GetType(Integer))
        ' The system parameter decides whether the quantity column is Integer or Decimal. Any
        ' value other than exactly "NO" gives a Decimal column.
        Dim valor As String = Entities.parametro.GetValor("PRODUCTO CANTIDAD CON DECIMALES", "NO", "SI: si es sistema maneja cantidades de productos con decimales, NO: si solo maneja cantidades entera")
        If valor.Equals("NO") Then
            table.Columns.Add("cantidad", GetType(Integer))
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
        ' String column. A full rebuild writes the line's iva into it, while single-row updates
        ' write vImporteIva.
        table.Columns.Add("iva", GetType(String))
        table.Columns.Add("v_SubtotalBruto", GetType(Decimal))
        table.Columns.Add("vSubtotalAFecha", GetType(Decimal))
        table.Columns.Add("v_Vencimiento", GetType(String))
        table.Columns.Add("factura_linea", GetType(Entities.factura_linea))
    End Sub

    ''' <summary>
    ''' Refreshes the row that holds the current FacturaLinea object, matched by reference. i only
    ''' acts as a switch: any value above -1 triggers the search. When no row holds that object, the
    ''' table is returned unchanged.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, ByVal i As Integer) As DataTable
        Dim oRow As DataRow

        If i > -1 Then
            For Each aux_oRow As DataRow In table.Rows
                If aux_oRow("factura_linea") Is FacturaLinea Then
                    oRow = aux_oRow
                    Exit For
                End If
            Next

            If oRow IsNot Nothing Then
                With FacturaLinea
                    oRow("id") = .id

                    oRow("nro_remito") = .nro_remito
                    oRow("cantidad") = .cantidad
                    oRow("cod_bar") = .cod_bar
                    oRow("descripcion") = .descripcion
                    oRow("v_PrecioSinIva") = .v_PrecioSinIva
                    oRow("precio") = .precio
                    oRow("utilidad") = .vAdicUtilidad
                    oRow("v_BonificacionSinIva") = .v_BonificacionSinIva
                    oRow("bonificacion") = .bonificacion
                    oRow("v_BonificacionPorcentaje") = .v_BonificacionPorcentaje
                    oRow("iva") = .vImporteIva
                    oRow("v_SubtotalBruto") = .v_SubtotalBruto
                    oRow("vSubtotalAFecha") = .vSubtotalAFecha(Date.MinValue)
                    oRow("v_Vencimiento") = .v_Vencimiento
                End With
                oRow("factura_linea") = FacturaLinea
            End If

        End If
        Return table

    End Function

    ''' <summary>
    ''' Builds a row for the given line and inserts it at the grid's RowCount position.
    ''' DataRowCollection.InsertAt appends when that position is past the last row.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, ByVal factLin As Entities.factura_linea, Optional ByVal i As Integer = -1) As DataTable
        Dim oRow As DataRow

        With factLin
            oRow = table.NewRow
            oRow("id") = .id
            oRow("cantidad") = .cantidad
            oRow("cod_bar") = .cod_bar
            oRow("nro_remito") = .nro_remito
            oRow("descripcion") = .descripcion
            oRow("v_PrecioSinIva") = .v_PrecioSinIva
            oRow("precio") = .precio
            oRow("utilidad") = .vAdicUtilidad
            oRow("v_BonificacionSinIva") = .v_BonificacionSinIva
            oRow("bonificacion") = .bonificacion
            oRow("v_BonificacionPorcentaje") = .v_BonificacionPorcentaje
            oRow("iva") = .vImporteIva
            oRow("v_SubtotalBruto") = .v_SubtotalBruto
            oRow("vSubtotalAFecha") = .vSubtotalAFecha(Date.MinValue)
            oRow("v_Vencimiento") = .v_Vencimiento
        End With

        oRow("factura_linea") = factLin
        table.Rows.InsertAt(oRow, grilla.RowCount)

        Return table

    End Function

    Private tableNC As New DataTable
    Private listaTablasNC As New List(Of DataTable)
    ''' <summary>
    ''' Uses the same per-grid cache and the same table field as FacturaLineasSource. A grid name
    ''' therefore keeps the column set of whichever method created its table first. These rows carry
    ''' no factura_linea column, so only the index-based ActualizarSourceNC suits them.
    ''' </summary>
    Public Function FacturaLineasSourceNC(ByRef grilla As DataGridView) As DataTable
        Dim nombreGrilla As String = grilla.Name
        table = listaTablas.Find(Function(x) x.TableName = nombreGrilla)
        If table Is Nothing Then
            table = New DataTable
            table.TableName = nombreGrilla
            listaTablas.Add(table)
        End If

        If table.Columns.Count = 0 Then CrearColumnasFijasNC()
        table.Rows.Clear()
        For Each oFacturaLinea In Factura.lst_FacturaLinea
            Dim oRow As DataRow
            oRow = table.NewRow
            oRow("cantidad") = oFacturaLinea.cantidad
            oRow("cod_bar") = oFacturaLinea.cod_bar
            oRow("nro_remito") = oFacturaLinea.nro_remito
            oRow("descripcion") = oFacturaLinea.descripcion
            oRow("v_PrecioSinIva") = oFacturaLinea.v_PrecioSinIva
            oRow("precio") = oFacturaLinea.precio
            oRow("bonificacion") = oFacturaLinea.bonificacion
            oRow("iva") = oFacturaLinea.iva
            oRow("v_Subtotal") = oFacturaLinea.v_Subtotal
            table.Rows.Add(oRow)

        Next
        Return table
    End Function

    Private Sub CrearColumnasFijasNC()
        ' Quantity is always an Integer column here, regardless of the decimals parameter.
        table.Columns.Add("cantidad", GetType(Integer))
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
    ''' Overwrites row i with the current FacturaLinea. The index must exist in the table, because
    ''' Rows(i) throws for an out-of-range index before the Nothing check is reached.
    ''' </summary>
    Public Function ActualizarSourceNC(ByRef grilla As DataGridView, ByVal i As Integer) As DataTable
        Dim oRow As DataRow
        oRow = table.Rows(i)
        If oRow IsNot Nothing Then
            With FacturaLinea
                oRow("cantidad") = .cantidad
                oRow("cod_bar") = .cod_bar
                oRow("nro_remito") = .nro_remito
                oRow("descripcion") = .descripcion
                oRow("v_PrecioSinIva") = .v_PrecioSinIva
                oRow("precio") = .precio
                oRow("bonificacion") = .bonificacion
                oRow("iva") = .iva
                oRow("v_Subtotal") = .v_Subtotal
            End With
        End If
        Return table
    End Function
    ''' <summary>
    ''' Inserts the new row at RowCount - 1: with five grid rows it goes to index 4, one place
    ''' earlier than ActualizarSource would put it.
    ''' </summary>
    Public Function ActualizarSourceNC(ByRef grilla As DataGridView, ByVal factLin As Entities.factura_linea, Optional ByVal i As Integer = -1) As DataTable
        Dim oRow As DataRow

        With factLin
            oRow = table.NewRow
            oRow("cantidad") = .cantidad
            oRow("cod_bar") = .cod_bar
            oRow("nro_remito") = .nro_remito
            oRow("descripcion") = .descripcion
            oRow("v_PrecioSinIva") = .v_PrecioSinIva
            oRow("precio") = .precio
            oRow("bonificacion") = .bonificacion
            oRow("iva") = .iva
            oRow("v_Subtotal") = .v_Subtotal
        End With

        table.Rows.InsertAt(oRow, grilla.RowCount - 1)

        Return table
    End Function

    ''' <summary>
    ''' Credit taxes outside the IVA group. Here both values are compared with exact case, unlike in
    ''' ListaIvaCompra.
    ''' </summary>
    Public Function getImpuestos() As List(Of Entities.impuesto)
        Return Entities.ClsEnumerados.Instancia.lst_impuesto.Where(Function(imp) imp.tipo = "CREDITO" And imp.grupo <> "IVA").ToList
    End Function

    ''' <summary>
    ''' Voids the invoice. Card and cheque payments each ask for confirmation first, with No as the
    ''' default button, and answering No returns before anything is written. The method then logs
    ''' the void, records a communication note, creates a reversal process whose id goes into
    ''' anulado, mirrors the journal, puts stocked items back in stock, saves the header, and
    ''' deletes the card coupons and cheques of every payment.
    ''' </summary>
    Public Sub AnularFactura()
        With Factura
            If .lst_Pago.Exists(Function(x)
                                    Return x.Forma_pago.tipo = "TARJETA"
                                End Function) Then
                If MessageBox.Show("La factura contiene pagos con Tarjeta. Estos cupones serán eliminados. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = DialogResult.No Then Return
            End If
            If .lst_Pago.Exists(Function(x) x.Forma_pago.tipo.Contains("CHEQUE")) Then
                If MessageBox.Show("La factura contiene pagos con Cheques. Estos cheques serán eliminados. ¿Desea anular la factura de todas formas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = DialogResult.No Then Return
            End If

            descripcionLog = "ANULACION FACTURA VENTA " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura
            Dim oLog As New Entities.log("ANULACION FACTURA VENTA", "factura", .id, descripcionLog)
            oLog.Insert(getConn, gettrn)

            Dim oComunicacionLinea As New Entities.comunicacion_linea
            With oComunicacionLinea
                .comunicacion_id = Factura.Comunicacion_linea.comunicacion_id
                .entidad_id = Factura.Cliente.id
                .usuario_id = Entities.ClsVariablesSesion.Instancia.Usuario.id
                Dim motivoId As Integer = Entities.motivo.getMotivoId("ANULACION FACTURA VENTA", 0, "")
                ' A missing communication reason throws after the log row has been inserted, so
                ' the caller's transaction decides whether that row stays.
                If motivoId = 0 Then Throw New Exception("No se encontró el motivo de comunicación ANULACION FACTURA VENTA")
                .motivo_id = motivoId
                .valoracion = Factura.Comunicacion_linea.valoracion
                .observaciones = descripcionLog
                .Insert(getConn, gettrn)
            End With

            Dim oProceso As New Entities.proceso("ANULACION FACTURA VENTA", .nro_factura, .fecha, "")
            oProceso.observacion = descripcionLog
            ' The id returned for the reversal process is stored in anulado, which marks the
            ' invoice as voided.
            .anulado = oProceso.Insert(getConn, gettrn)
            oProceso.lst_libro_diario = Entities.libro_diario.FillListByProceso(.proceso_id, getConn)

            ' Each original journal row is copied under the reversal process with its amounts
            ' negated and id 0, so it is inserted as a new row. Debe 100 and haber 0 becomes debe
            ' -100 and haber 0.
            For Each ld In oProceso.lst_libro_diario
                With ld
                    .haber *= -1
                    .debe *= -1
                    .id = 0
                    .proceso_id = oProceso.id
                    .Insert(getConn, gettrn)
                End With
            Next

            For Each fl In .lst_FacturaLinea
                If fl.producto_stk_id > 0 Then
                    ' The void movement reuses the deposit of the stock unit's last movement, so
                    ' each stocked line needs at least one prior movement for Last to succeed.
                    Dim oMovimiento As New Entities.movimiento With {
                            .fechahora = FechaHora, _
                            .estado = "ANULADO", _
                            .movimiento_estado_id = Entities.movimiento_estado.getIdEstado("ANULADO", "NEUTRO"), _
                            .producto_stk_id = fl.Producto_stk.id, _
                            .deposito_id = fl.Producto_stk.lst_Movimiento.Last.deposito_id, _
                            .usuario_id = Entities.ClsVariablesSesion.Instancia.Usuario.id, _
                            .factura_id = Factura.id
                    }
                    oMovimiento.Insert(getConn, gettrn)
                    oMovimiento.estado = "INGRESADO"
                    oMovimiento.movimiento_estado_id = Entities.movimiento_estado.getIdEstado("INGRESADO", "INGRESO")
                    oMovimiento.Insert(getConn, gettrn)
                    oMovimiento.IncrementarSegundos(getConn, gettrn)

                    ' After an ANULADO movement and an INGRESADO movement are written for the
                    ' unit, it is marked as not sold.
                    fl.Producto_stk.vendido = False
                    fl.Producto_stk.Update(getConn, gettrn)
                End If
            Next

            .Update(getConn, gettrn)

            ' The deletions run for every payment, not only card or cheque ones, and work through
            ' whatever PagoTarjeta and cheque objects each payment exposes.
            For Each oPago In .lst_Pago
                For Each tjComp In oPago.PagoTarjeta.lst_MovimientoComprobante
                    tjComp.Delete(getConn, gettrn)
                Next

                oPago.PagoTarjeta.Delete(getConn, gettrn)

                For Each ch_mov In oPago.ChequeMovimiento.Cheque.lstChequeMovimiento
                    ch_mov.Delete(getConn, gettrn)
                Next
                oPago.ChequeMovimiento.Cheque.Delete(getConn, gettrn)
            Next
        End With


    End Sub

    ''' <summary>
    ''' Deletes a stored purchase invoice and what hangs off it. The order is: log; journal rows
    ''' with their VAT-book rows and cheque movements; checks for payment orders and related
    ''' invoices; lines with their order, delivery-note, cheque and price links; extras, payment
    ''' details, taxes and tracking; the purchase-order link; the header; and finally its
    ''' communication and process.
    ''' </summary>
    Public Sub EliminarFactura()

        With Factura
            descripcionLog = "ELIMINACION FACTURA COMPRA " & .nro_factura & ". Fecha: " & .fecha & ". Entidad: " & .AyNentidad & ". Importe: $" & .v_TotalFactura

            Dim oLog As New Entities.log("ELIMINACION FACTURA COMPRA", "factura", .id, descripcionLog)
            oLog.Insert(getConn, gettrn)

            For Each lb In .Proceso.lst_libro_diario
                With lb
                    If .Libro_Iva_Linea.libro_diario_id > 0 Then .Libro_Iva_Linea.Delete(getConn, gettrn)
                    If .ChequeMovimiento.id > 0 Then
                        ' A cheque's rejection date is reset to 1900-01-01 only when it equals
                        ' this movement's timestamp, meaning this invoice's movement set it.
                        If .ChequeMovimiento.Cheque.rechazado = .ChequeMovimiento.fechahora Then
                            .ChequeMovimiento.Cheque.rechazado = CDate("1900-01-01 00:00:00")
                            .ChequeMovimiento.Cheque.Update(getConn, gettrn)
                        End If
                        .ChequeMovimiento.Delete(getConn, gettrn)
                    End If
                    .Delete(getConn, gettrn)
                End With
            Next

            ' This guard runs after the journal rows are already deleted, so throwing here relies
            ' on the caller rolling back the shared transaction.
            If .lst_OrdenPagoLinea.Count > 0 Or .Proceso.lstPagoProvProceso.Count > 0 Then
                Throw New Exception("No se puede eliminar la factura porque existen órdenes de pago relacionadas.")
            End If

            ' A "real" invoice with related invoices cannot be deleted, and the message lists
            ' their numbers. Otherwise the related invoices are detached and the header clears its
            ' own factura_id.
            If .lst_Factura.Count > 0 AndAlso .vRealAdic Then
                Dim strComprobantes As String = ""
                For Each facHija In .lst_Factura
                    ' IIf puts a comma before every number except the first, giving "A-0001,
                    ' A-0002".
                    strComprobantes &= IIf(strComprobantes.Length > 0, ", ", "") & facHija.v_PrefijoTipoNro
                Next
                Throw New Exception("No se puede eliminar la factura porque existen facturas relacionadas: " & strComprobantes.Trim & ".")

            ElseIf .lst_Factura.Any AndAlso Not .vRealAdic Then
                For Each facHija In .lst_Factura
                    facHija.factura_id = 0
                    facHija.Update(getConn, gettrn)
                Next
                .factura_id = 0
                .Update(getConn, gettrn)
            End If

            For Each fl In .lst_FacturaLinea

                ' Eliminar relación de ordenes con líneas de la factura
                For Each flo In fl.lst_Factura_Linea_Orden
                    flo.Delete(getConn, gettrn)
                Next

                ' Pongo la fecha de entrega en NULL en caso de productos que hayan sido ingresados
                ' Elimino la relación de la línea de remito con la línea de factura
                If fl.lst_Remito_Linea.Count > 0 Then
                    For Each rl In fl.lst_Remito_Linea
                        rl.factura_linea_id = 0
                        rl.Update(getConn, gettrn)
                    Next
                    ' Only the first linked delivery note has its delivered date reset to the
                    ' column type's default value, after every linked delivery-note line is
                    ' detached.
                    fl.lst_Remito_Linea.First.Remito.entregado = CDate(dbCOLUMNS.getDefaultValue(fl.lst_Remito_Linea.First.Remito.entregado.GetType))
                    fl.lst_Remito_Linea.First.Remito.Update(getConn, gettrn)
                End If

                ' The rejection movement written by PersistirNotaCredDebCantidad is removed, and
                ' the cheque's rejection date is reset when it matches that movement.
                If fl.Cheque_Movimiento.cheque_id > 0 Then
                    fl.Cheque_Movimiento.Delete(getConn, gettrn)
                    If fl.Cheque_Movimiento.Cheque.rechazado = fl.Cheque_Movimiento.fechahora Then
                        fl.Cheque_Movimiento.Cheque.rechazado = CDate("1900-01-01 00:00:00")
                        fl.Cheque_Movimiento.Cheque.Update(getConn, gettrn)
                    End If
                End If

                For Each flp In fl.lst_Factura_Linea_Precio
                    flp.Delete(getConn, gettrn)
                Next

                fl.Delete(getConn, gettrn)
            Next
            For Each ln In .lst_FacturaExtra
                ln.Delete(getConn, gettrn)
            Next
            For Each oPagoDetalle In .lst_PagoDetalle
                oPagoDetalle.Delete(getConn, gettrn)
            Next
            For Each imp In .lst_FacturaImpuesto
                imp.Delete(getConn, gettrn)
            Next

            For Each msEntrSeguimiento In .lst_MesaEntradaSeguimiento
                msEntrSeguimiento.Delete(getConn, gettrn)
            Next

            ' A linked purchase order is detached and set back to APROBADO so that it can be
            ' invoiced again.
            If .OrdenCompra.id > 0 Then
                .OrdenCompra.factura_id = 0
                .OrdenCompra.estado = "APROBADO"
                .OrdenCompra.Update(getConn, gettrn)
            End If

            ' Children are removed before the header, and the header before its communication line
            ' and process.
            .Delete(getConn, gettrn)

            .Comunicacion_linea.Delete(getConn, gettrn)
            ' The parent communication is deleted once its line list reports no remaining lines.
            If .Comunicacion_linea.Comunicacion.lst_ComunicacionLinea.Count = 0 Then
                .Comunicacion_linea.Comunicacion.Delete(getConn, gettrn)
            End If

            .Proceso.Delete(getConn, gettrn)

        End With

    End Sub

    ''' <summary>
    ''' Zeroes the header and line ids so that the next save inserts copies instead of updating the
    ''' originals. All other fields and links on the lines are kept.
    ''' </summary>
    Public Sub NotaFromFactura()
        Factura.id = 0
        For Each fl In Factura.lst_FacturaLinea
            fl.id = 0
        Next


    End Sub

    ''' <summary>
    ''' For a RECIBIDO order line with a product, the quantity to invoice is what is pending against
    ''' received goods. Every other line uses the quantity pending against invoice lines.
    ''' </summary>
    Public Shared Function CantidadPendienteFacturar(ol As Entities.ordencompra_linea) As Decimal
        If ol.Ordencompra.estado = "RECIBIDO" AndAlso ol.producto_id > 0 Then
            Return ol.vCantidadPendienteARecibirFact
        Else
            Return ol.v_CantidadPendienteFacturaLinea
        End If
    End Function
    ''' <summary>
    ''' Adds one invoice line for each order line with a quantity still to invoice. Order lines that
    ''' carry a tax id become tax rows instead. Because FacturaLinea is reset and then read once by
    ''' With, every assignment in the block goes to the same fresh line.
    ''' </summary>
    Public Sub CargarOrdenEnFactura()
        For Each ol In lstOrdenCompraLinea.FindAll(Function(x)
                                                       Return CantidadPendienteFacturar(x) > 0
                                                   End Function)

            If ol.impuesto_id <= 0 Then
                FacturaLinea = Nothing
                With FacturaLinea
                    .EstadoFila = "N"
                    .moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Factura
                    .descripcion = ol.descripcion
                    .producto_id = ol.producto_id
                    .gasto_tipo_id = ol.gasto_tipo_id
                    .servicio_id = ol.servicio_id
                    .cantidad = CantidadPendienteFacturar(ol)
                    .sucursal_id = ol.sucursal_id
                    .vencimiento = ol.vencimiento
                    ' Product lines also get the barcode, the default price list, the current cost
                    ' and the stored margin. The VAT rate is stored only on type "A" invoices, but
                    ' the price includes VAT on every type.
                    If ol.producto_id > 0 Then
                        .cod_bar = ol.Producto.cod_bar
                        If Factura.tipo = "A" Then
                            .iva = ol.iva
                        End If
                        ' Net order price plus VAT: importe 100 at 21% gives a price of 121.
                        .precio = ol.importe * (1 + ol.iva / 100)
                        .Producto.listaPrecioId = Entities.cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id
                        .vCostoBrutoSinBonifAct = .vCostoBrutoAct
                        ' The margin comes from the product's UTILIDAD component for the session
                        ' company on the default list, or 0 when there is none.
                        Dim Pc_Utilidad = .Producto.lstProductoCalculo.Find(Function(x)
                                                                                Return x.Tipo_producto_calculo.tipo = "UTILIDAD" _
                                                                                    AndAlso x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id _
                                                                                    AndAlso x.lista_precio_id = .Producto.listaPrecioId
                                                                            End Function)
                        If Pc_Utilidad IsNot Nothing Then
                            .vAdicUtilidad = Pc_Utilidad.importe
                        Else
                            .vAdicUtilidad = 0
                        End If

                    ElseIf ol.gasto_tipo_id > 0 Then
                        If Factura.tipo = "A" Then
                            .iva = ol.iva
                        End If
                        .precio = ol.importe * (1 + ol.iva / 100)

                    ElseIf ol.servicio_id > 0 Then
                        If Factura.tipo = "A" Then
                            .iva = ol.iva
                        End If
                        .precio = ol.importe * (1 + ol.iva / 100)
                    End If
                    ' The order's price is net and before its bonuses; the invoice's is VAT-inclusive,
                    ' with the bonuses as the line's bonificacion.
                    .bonificacion = (.precio - ol.v_PrecioFinal) * .cantidad
                    Factura.lst_FacturaLinea.Add(FacturaLinea)
                End With
            Else
                FacturaImpuesto = Nothing
                With FacturaImpuesto
                    .Factura = Factura
                    ' The tax must resolve by id, because First throws on an empty result. The
                    ' order line's importe becomes the tax amount.
                    .Impuesto = Entities.impuesto.ImpuestoById(ol.impuesto_id, Entities.ClsVariablesSesion.Instancia.getConn).First
                    .impuesto_id = .Impuesto.id
                    .importe = ol.importe
                    Factura.lst_FacturaImpuesto.Add(FacturaImpuesto)
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' With the default arguments, each delivery note becomes one summary line. Otherwise lines are
    ''' built per product, and conIVA controls how the cost is stored.
    ''' </summary>
    Public Sub CargarRemitoEnFactura(Optional enUnaLinea As Boolean = True, Optional Agrupado As Boolean = False, Optional conIVA As Boolean? = False)
        If enUnaLinea Then
            RemitosAFacturaEnUnaSolaLinea()
        Else
            RemitosAFactura(Agrupado, conIVA)
        End If


    End Sub

    ''' <summary>
    ''' Starts by assigning Nothing to the invoice's line list. It then builds one line per product
    ''' within each delivery note, linked to that note's earliest line by vAdicOrden, with groups
    ''' taken in that order.
    ''' </summary>
    Private Sub RemitosAFactura(Optional Agrupado As Boolean = False, Optional conIVA As Boolean? = False)
        Factura.lst_FacturaLinea = Nothing

        For Each oRemito In lstRemito
            ' Lines with no direct product are grouped by their stock unit's product. The quantity
            ' is the pending-to-enter sum over the group when the first line has no product, and
            ' only the first line's pending amount otherwise.
            For Each gp In oRemito.lst_RemitoLinea _
                .GroupBy(Function(rl) If(rl.producto_id > 0, rl.producto_id, rl.Producto_Stk.producto_id),
                         Function(producto_id, linea) _
                            New With {.producto_id = producto_id, .linea = linea}) _
                            .Select(Function(a) _
                                        New With {.cantidad = a.linea.Sum(Function(x) x.cantidad),
                                                 .v_cantReingresar = If(a.linea.First.producto_id <= 0,
                                                                 a.linea.Sum(Function(x) x.v_CantPendienteIngr(False)), a.linea.First.v_CantPendienteIngr(False)),
                                                 .descripcion = a.linea.First.descripcion,
                                                 .Producto = a.linea.First.Producto,
                                                 .Producto_Stk = a.linea.First.Producto_Stk,
                                                 .producto_stk_id = a.linea.First.producto_stk_id,
                                                 .id = a.linea.First.id,
                                                 .rl = (a.linea.OrderBy(Function(x) x.vAdicOrden)).First,
                                                 .producto_id = a.producto_id,
                                                 .lstRemitoLinea = a.linea.ToList}) _
                            .OrderBy(Function(a) a.rl.vAdicOrden).ToList

                Dim FacturaLinea_nuevo As New Entities.factura_linea

                With FacturaLinea_nuevo
                    .EstadoFila = "N"
                    .moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Factura.Clone
                    .descripcion = gp.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = gp.v_cantReingresar

                    Dim prod As Entities.producto = gp.Producto
                    ' A group without a direct product takes the product from its stock unit.
                    If prod.id = 0 Then
                        prod = gp.Producto_Stk.Producto
                    End If
                    prod.listaPrecioId = Entities.cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO.id
                    Dim costoBruto As Decimal = prod.vCostoBruto
                    Dim iva As Decimal = prod.vIva
                    ' The VAT rate is stored on the line only for a registered-taxpayer entity,
                    ' but the price always adds the product's VAT: cost 100 at 21% gives 121.
                    If Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then
                        .iva = prod.vIva
                    End If
                    .precio = (costoBruto) + ((costoBruto * iva) / 100)
                    ' With conIVA True the cost is treated as VAT-inclusive and divided back out:
                    ' 121 at 21% gives 100. A line without a stored rate keeps the full cost. With
                    ' False the cost is copied as it is, and with Nothing the field is left unset.
                    If conIVA.HasValue Then
                        If conIVA.Value Then
                            .vCostoBrutoAct = costoBruto * 100 / (100 + .iva)
                        Else
                            .vCostoBrutoAct = costoBruto
                        End If
                    End If
                    ' The sale price is carried over only for products whose price is fixed rather
                    ' than calculated.
                    If Not prod.v_EsPrecioCalculado Then
                        .vPrecioVtaAct = prod.vPrecioVta
                    End If
                    .vAdicUtilidad = prod.ObtenerUtilidad(prod.lstProductoCalculo.FindAll(Function(x) _
                                                         x.empresa_id = ClsVariablesSesion.Instancia.Empresa.id), True, Date.MinValue, 0, 0)
                    .producto_stk_id = gp.producto_stk_id
                    .Producto_stk = gp.Producto_Stk
                    .sucursal_id = Entities.ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = prod.cod_bar
                    .producto_id = prod.id
                    .Producto = prod

                    .nro_remito = oRemito.num_remito
                    Dim factLinea_remitoLinea As New Entities.factura_linea_remito_linea
                    factLinea_remitoLinea.Remito_linea = gp.rl
                    factLinea_remitoLinea.remito_linea_id = gp.rl.id
                    factLinea_remitoLinea.EstadoFila = "N"
                    .lst_factura_Linea_Remito_Linea.Add(factLinea_remitoLinea)
                End With

                ' Groups with nothing pending to enter are dropped.
                If FacturaLinea_nuevo.cantidad > 0 Then
                    Factura.lst_FacturaLinea.Add(FacturaLinea_nuevo)
                End If

            Next
        Next

        For Each oRemito In lstRemito
            For Each LineaTemp In oRemito.lst_RemitoLinea _
                .GroupBy(Function(l) If(l.producto_id > 0, l.producto_id, l.Producto_Stk.producto_id),
                         Function(producto_id, a) New With {.producto_id = producto_id, .Group = a}) _
                .Select(Function(a) a.Group.First).ToList

                Dim FacturaLinea_tmp As New Entities.factura_linea
                With FacturaLinea_tmp
                    .EstadoFila = "N"
                    .moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Factura.Clone
                    .descripcion = LineaTemp.descripcion
                    .servicio_id = 0
                    .Servicio = Nothing
                    .cantidad = LineaTemp.v_CantidadPendienteFacturaLinea

                    Dim prod As Entities.producto = LineaTemp.Producto
                    If prod.id = 0 Then
                        prod = LineaTemp.Producto_Stk.Producto
                    End If
                    .precio = prod.ObtenerCostoBruto(prod.lstProductoCalculo, False, 0, Date.MinValue, 0, 0)
                    If Factura.Entidad.iva = "RESPONSABLE INSCRIPTO" Then
                        .iva = prod.ObtenerIVA(prod.lstProductoCalculo, True, 0, Date.MinValue, 0, 0)
                    End If
                    .producto_stk_id = LineaTemp.producto_stk_id
                    .Producto_stk = LineaTemp.Producto_Stk
                    .sucursal_id = Entities.ClsVariablesSesion.Instancia.Sucursal.id
                    .cod_bar = prod.cod_bar
                    .producto_id = prod.id
                    .Producto = prod
                    .nro_remito = oRemito.num_remito

                    Dim factLinea_remitoLinea As New Entities.factura_linea_remito_linea
                    factLinea_remitoLinea.Remito_linea = LineaTemp
                    factLinea_remitoLinea.remito_linea_id = LineaTemp.id
                    factLinea_remitoLinea.EstadoFila = "N"
                    .lst_factura_Linea_Remito_Linea.Add(factLinea_remitoLinea)
                End With

                Dim existeProd As Boolean = Factura.lst_FacturaLinea.Exists(Function(x) x.producto_id = FacturaLinea_tmp.producto_id)

            Next
        Next

    End Sub

    ''' <summary>
    ''' Adds, without clearing existing lines, one line per non-empty delivery note: quantity 1,
    ''' price equal to the note's total cost, service "COMPRA DE MERCADERIA" (any letter case) and
    ''' 21% VAT on type "A" invoices. That service must exist, because Find returns Nothing
    ''' otherwise and reading its id throws.
    ''' </summary>
    Private Sub RemitosAFacturaEnUnaSolaLinea()
        For Each oRemito In lstRemito
            If oRemito.lst_RemitoLinea.Count > 0 Then
                FacturaLinea = Nothing
                With FacturaLinea
                    .EstadoFila = "N"
                    .moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                    .Factura = Factura
                    .descripcion = "Compra de Mercaderías en Remito Nro.: " & oRemito.num_remito
                    .servicio_id = Entities.ClsEnumerados.Instancia.lstServicio.Find(Function(x) x.descripcion.ToUpper = "COMPRA DE MERCADERIA").id
                    .cantidad = 1
                    If Factura.tipo = "A" Then
                        .iva = 21
                    End If
                    .precio = oRemito.v_SumaCostos
                End With
                Factura.lst_FacturaLinea.Add(FacturaLinea)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Product search with the text in the first text filter only and no category. CodigoExacto
    ''' switches exact code matching.
    ''' </summary>
    Public Sub FindProductosFiltros(descCod As String, CodigoExacto As Boolean)

        Dim idRubro As Integer = 0

        lstProducto = Entities.producto.FillListByFilter(getConn, descCod, "", "", idRubro, "", Nothing, "", 0, 0, False, 0, CodigoExacto, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)

    End Sub

    ''' <summary>
    ''' Passes the same text to all three text filters with exact matching on. The search is limited
    ''' to the current supplier only when some calculation type is named CODIGO.
    ''' </summary>
    Public Sub FindProductosFiltros(Optional descCod As String = "", Optional Rubro As Entities.rubro = Nothing)
        Dim idRubro = 0
        If Rubro IsNot Nothing Then
            idRubro = Rubro.id
        End If
        Dim VerProveedor As Boolean = Entities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Exists(Function(x) x.tipo.ToUpper = "CODIGO")
        Dim ProvId As Integer = 0
        If VerProveedor Then
            ProvId = Proveedor.id
        End If
        lstProducto = Entities.producto.FillListByFilter(getConn, descCod, descCod, descCod, idRubro, "", Nothing, "", 0, 0, False, ProvId, True, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)

    End Sub

    ''' <summary>
    ''' Three separate text filters, no category, no supplier and no exact matching.
    ''' </summary>
    Public Sub FindProductos(Optional desc As String = "", Optional cod As String = "", Optional CodProv As String = "")
        lstProducto = Entities.producto.FillListByFilter(getConn, desc, cod, CodProv, 0, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' Searches by category id, with Mark in the first text filter.
    ''' </summary>
    Public Sub FindProductos(ByVal RubroId As Integer, ByVal Mark As String)
        lstProducto = Nothing
        lstProducto = Entities.producto.FillListByFilter(getConn, Mark, "", "", RubroId, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
    End Sub

    ''' <summary>
    ''' Adds one line per rejected cheque: quantity 1, price equal to the cheque amount, and a
    ''' cheque movement in state "EN CARTERA - RECHAZADO". The description starts with CredDebTipo's
    ''' description, which is empty when no type was chosen.
    ''' </summary>
    Public Sub AgregarLineas(ByVal lstCheque As List(Of Entities.cheque))
        For Each ch As Entities.cheque In lstCheque
            FacturaLinea = Nothing
            With FacturaLinea
                .EstadoFila = "N"
                .Factura = Factura
                .descripcion = CredDebTipo.descripcion & " Nro " & ch.nro_cheque & " " & ch.v_Banco
                .cod_bar = ch.nro_cheque
                .cantidad = 1
                .moneda_id = Entities.ClsEnumerados.Instancia.lst_Moneda.First.id
                .Cheque_Movimiento.Cheque = ch
                .Cheque_Movimiento.cheque_id = ch.id
                .Cheque_Movimiento.movimiento_estado_id = Entities.movimiento_estado.getIdEstado("EN CARTERA - RECHAZADO", "INGRESO")
                .precio = ch.importe
                Factura.lst_FacturaLinea.Add(FacturaLinea)
            End With
        Next
    End Sub

    ''' <summary>
    ''' Adds a line for a picked product with its selected quantity and the supplier's barcode, and
    ''' leaves the price unset. On type "A" invoices the product's VAT is used when positive and 21
    ''' otherwise: 10.5 stays 10.5, while 0 becomes 21.
    ''' </summary>
    Public Sub AgregarLineas(ProdCant As Entities.producto_cantidad)
        FacturaLinea = Nothing
        With FacturaLinea
            .EstadoFila = "N"
            .Factura = Factura
            .descripcion = ProdCant.Producto.descripcion
            .cod_bar = ProdCant.Producto.cod_bar_proveedor
            If Factura.tipo = "A" Then
                If ProdCant.Producto.ObtenerIVA(ProdCant.Producto.lstProductoCalculo, False, 0, Date.MinValue, 0, 0) > 0 Then
                    .iva = ProdCant.Producto.ObtenerIVA(ProdCant.Producto.lstProductoCalculo, False, 0, Date.MinValue, 0, 0)
                Else
                    .iva = 21
                End If
            End If
            .cantidad = ProdCant.v_CantidadSeleccionada
        End With
        Factura.lst_FacturaLinea.Add(FacturaLinea)

    End Sub

End Class
