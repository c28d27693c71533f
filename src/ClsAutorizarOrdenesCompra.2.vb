''' <summary>
''' Holds the working state of a purchase-order authorisation screen: the current order, order line,
''' expense, expense line and supplier, each created empty on first read, plus the loaded list of
''' orders. CargarOrdenes fills that list for one branch and date range. PersistirOrdenCompra saves,
''' receives or deletes the current order and its lines through the connection and transaction from
''' the base class. The three Podemos checks turn the grid selection into orders through
''' OrdenesCompraSeleccionadas and decide whether an invoice, a tax-free test invoice or a delivery
''' note can be generated from several orders at once.
''' </summary>
Public Class ClsAutorizarOrdenesCompra
    Inherits modEntities.ClsMain
    Private _OrdenCompraLinea As modEntities.ordencompra_linea
    Private _OrdenCompra As modEntities.ordencompra
    Private _Gasto As modEntities.gasto
    Private _GastoLinea As modEntities.gasto_linea
    Private _lst_ordenesCompra As List(Of modEntities.ordencompra)

    Private _lst_OrdenesCompraLinea As List(Of modEntities.ordencompra_linea)
    Private _Proveedor As modEntities.proveedor
    ''' <summary>
    ''' The getter creates an empty order on first read, so callers never see Nothing; assigning
    ''' Nothing just makes the next read create a fresh one.
    ''' </summary>
    Public Property Ordencompra As modEntities.ordencompra
        Get
            If _OrdenCompra Is Nothing Then
                _OrdenCompra = New modEntities.ordencompra
            End If
            Return _OrdenCompra
        End Get
        Set(value As modEntities.ordencompra)
            _OrdenCompra = value
        End Set
    End Property
    Public Property OrdenCompraLinea As modEntities.ordencompra_linea
        Get
            If _OrdenCompraLinea Is Nothing Then
                _OrdenCompraLinea = New modEntities.ordencompra_linea
            End If
            Return _OrdenCompraLinea
        End Get
        Set(value As modEntities.ordencompra_linea)
            _OrdenCompraLinea = value
        End Set
    End Property
    Public Property Gasto As modEntities.gasto
        Get
            If _Gasto Is Nothing Then
                _Gasto = New modEntities.gasto
            End If
            Return _Gasto
        End Get
        Set(value As modEntities.gasto)
            _Gasto = value
        End Set
    End Property
    Public Property GastoLinea As modEntities.gasto_linea
        Get
            If _GastoLinea Is Nothing Then
                _GastoLinea = New modEntities.gasto_linea
            End If
            Return _GastoLinea
        End Get
        Set(value As modEntities.gasto_linea)
            _GastoLinea = value
        End Set
    End Property
    Public Property Proveedor As modEntities.proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New modEntities.proveedor
            End If
            Return _Proveedor
        End Get
        Set(value As modEntities.proveedor)
            _Proveedor = value
        End Set
    End Property
    ''' <summary>
    ''' Sorts the shared branch list by name into a new list, so callers can add or remove items
    ''' without touching the shared list.
    ''' </summary>
    Public Function getListaSucursales() As List(Of modEntities.sucursal)
        Dim lstSucursales As New List(Of modEntities.sucursal)
        Dim lst As IOrderedEnumerable(Of modEntities.sucursal) = modEntities.ClsEnumerados.Instancia.lst_Sucursal.OrderBy(Function(s) s.nombre)
        lstSucursales.AddRange(lst)
        Return lstSucursales
    End Function

    Public Property lst_ordenCompra As List(Of modEntities.ordencompra)
        Get
            If _lst_ordenesCompra Is Nothing Then
                _lst_ordenesCompra = New List(Of modEntities.ordencompra)
            End If
            Return _lst_ordenesCompra
        End Get
        Set(value As List(Of modEntities.ordencompra))
            _lst_ordenesCompra = value
        End Set
    End Property
    Public Property lst_OrdenCompraLinea As List(Of modEntities.ordencompra_linea)
        Get
            If _lst_OrdenesCompraLinea Is Nothing Then
                _lst_OrdenesCompraLinea = New List(Of modEntities.ordencompra_linea)
            End If
            Return _lst_OrdenesCompraLinea
        End Get
        Set(value As List(Of modEntities.ordencompra_linea))
            _lst_OrdenesCompraLinea = value
        End Set
    End Property
    ''' <summary>
    ''' Branch defaults to the session's branch when none is passed; comprobante goes both to the
    ''' query and to the in-memory filter below.
    ''' </summary>
    Public Sub CargarOrdenes(desde As Date, hasta As Date, Optional ByVal Sucursal As modEntities.sucursal = Nothing, Optional ByVal comprobante As String = Nothing)
        Dim sucursal_id As Integer = modEntities.ClsVariablesSesion.Instancia.Sucursal.id
        If Sucursal IsNot Nothing Then sucursal_id = Sucursal.id
        _lst_ordenesCompra = modEntities.ordencompra.FillListOrdenesCompraxSucursal(getConn, sucursal_id, desde, hasta, comprobante)
        ' Keeps only the first order per id, because the query can return the same order more than
        ' once.
        _lst_ordenesCompra = _lst_ordenesCompra.GroupBy(Function(x) x.id).Select(Function(g) g.First).ToList()
        ' "SI" keeps orders that have an invoice, or have a line linked to an invoice line or to a
        ' line of a non-annulled delivery note; "NO" keeps exactly the rest. Any other value,
        ' Nothing included, leaves the list unfiltered.
        If comprobante = "SI" Then
            lst_ordenCompra = lst_ordenCompra.FindAll(Function(oc) oc.factura_id <> 0 OrElse oc.lst_OrdencompraLinea.Exists(Function(ocl) ocl.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id <> 0 OrElse (oclcl.remito_linea_id <> 0 AndAlso oclcl.Remito_linea.Remito.anulado = False))))
        ElseIf comprobante = "NO" Then
            lst_ordenCompra = lst_ordenCompra.FindAll(Function(oc) oc.factura_id = 0 AndAlso Not oc.lst_OrdencompraLinea.Exists(Function(ocl) ocl.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id <> 0 OrElse (oclcl.remito_linea_id <> 0 AndAlso oclcl.Remito_linea.Remito.anulado = False))))
        End If
    End Sub
    Public Sub PersistirOrdenCompra(Optional recibirOrden As Boolean = False)
        ' The audit log is written before the rows are deleted, while the supplier, number and
        ' date can still be read from the order.
        If Ordencompra.EstadoFila = "D" Then
            Dim descripcion As String = "Eliminacion de Orden de Compra: " & Ordencompra.Proveedor.razon_social & " - Nro. " & Ordencompra.vPrefNro & " - Fecha: " & Ordencompra.fecha
            Dim l As New modEntities.log("ELIMINA ORDEN COMPRA", "ordencompra", descripcion)
            l.setAdicional("id", Ordencompra.id)
            l.Insert(getConn, gettrn)
        End If
        With Ordencompra
            If .EstadoFila = "D" Then
                For Each litm As modEntities.ordencompra_linea In Ordencompra.lst_OrdencompraLinea
                    ' A line's receipt links are deleted only when at least one of them points to
                    ' neither a delivery-note line nor an invoice line; in that case every link of
                    ' the line is deleted.
                    If litm.lst_ordencompra_linea_comprobante_linea.FindAll(Function(oclcl) oclcl.remito_linea_id = 0 AndAlso oclcl.factura_linea_id = 0).Any Then
                        For Each oclcl In litm.lst_ordencompra_linea_comprobante_linea
                            oclcl.Delete(getConn, gettrn)
                        Next
                    End If
                    ' Lines are deleted before the header, children first.
                    litm.Delete(getConn, gettrn)
                Next
                .Delete(getConn, gettrn)
            Else
                .InsertUpdate(getConn, gettrn)
                For Each litm As modEntities.ordencompra_linea In Ordencompra.lst_OrdencompraLinea
                    ' Reads the header id after the header has been saved, so lines of a new order
                    ' are stored under it.
                    litm.ordencompra_id = Ordencompra.id
                    litm.InsertUpdate(getConn, gettrn)
                Next
                'grabo detalle de recepciones
                If recibirOrden Then
                    ' Only lines with a product get a receipt record, holding the received
                    ' quantity from vCantRecibida.
                    For Each oc As modEntities.ordencompra_linea In Ordencompra.lst_OrdencompraLinea.FindAll(Function(x) x.producto_id <> 0).ToList

                        Dim nuevaOcComprobante As New modEntities.ordencompra_linea_comprobante_linea
                        With nuevaOcComprobante
                            .ordencompra_linea_id = oc.id
                            .cantidad = oc.vCantRecibida
                            .InsertUpdate(getConn, gettrn)
                        End With
                    Next
                    ' The header is saved a second time so the RECIBIDO state is stored after the
                    ' receipt records.
                    .estado = "RECIBIDO"
                    .InsertUpdate(getConn, gettrn)
                End If
            End If
        End With
    End Sub
    Public Function SeccionRestringida(nombreForm As String, nombreSeccion As String) As Boolean
        Return modEntities.rol_restriccion.SeccionRestringida(nombreForm, nombreSeccion)
    End Function
    ''' <summary>
    ''' Adds each selected row's bound object in selection order, so the grid must be bound to
    ''' ordencompra items.
    ''' </summary>
    Public Function OrdenesCompraSeleccionadas(filasSeleccionadas As DataGridViewSelectedRowCollection) As List(Of modEntities.ordencompra)
        Dim oDatosOrdenesCompra As New List(Of modEntities.ordencompra)
        For Each fila As DataGridViewRow In filasSeleccionadas
            oDatosOrdenesCompra.Add(fila.DataBoundItem)
        Next
        Return oDatosOrdenesCompra
    End Function
    ''' <summary>
    ''' Returns False as soon as any selected order is not APROBADO or already has an invoice.
    ''' Otherwise returns True only if some line still has a quantity pending invoicing. Example:
    ''' two approved, uninvoiced orders, one with nothing pending and one with a line pending 3,
    ''' give True; an empty selection gives False.
    ''' </summary>
    Public Function PodemosGenerarFacturaDeVariasOrdenesCompra(filasSeleccionadas As DataGridViewSelectedRowCollection) As Boolean
        Dim DatosOrdenesCompra = New List(Of modEntities.ordencompra)
        DatosOrdenesCompra = OrdenesCompraSeleccionadas(filasSeleccionadas)
        PodemosGenerarFacturaDeVariasOrdenesCompra = False
        Dim lstOrdenCompraLinea As New List(Of modEntities.ordencompra_linea)
        For Each oc As modEntities.ordencompra In DatosOrdenesCompra
            If oc.estado <> "APROBADO" OrElse oc.factura_id <> 0 Then
                PodemosGenerarFacturaDeVariasOrdenesCompra = False
                Exit Function
            End If
            If oc.estado = "APROBADO" AndAlso oc.factura_id = 0 AndAlso oc.lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0) Then lstOrdenCompraLinea.AddRange(oc.lst_OrdencompraLinea.FindAll(Function(x) x.v_CantidadPendienteFacturaLinea > 0))
        Next
        If lstOrdenCompraLinea.Count > 0 Then
            PodemosGenerarFacturaDeVariasOrdenesCompra = True
        Else
            PodemosGenerarFacturaDeVariasOrdenesCompra = False
        End If
    End Function
    ''' <summary>
    ''' Same rules as the invoice check, but a pending line counts only when its impuesto_id is 0,
    ''' so approved orders whose pending lines all carry a tax give False.
    ''' </summary>
    Public Function PodemosGenerarFacturaPruebaDeVariasOrdenesCompra(filasSeleccionadas As DataGridViewSelectedRowCollection) As Boolean
        Dim DatosOrdenesCompra = New List(Of modEntities.ordencompra)
        DatosOrdenesCompra = OrdenesCompraSeleccionadas(filasSeleccionadas)
        PodemosGenerarFacturaPruebaDeVariasOrdenesCompra = False
        Dim lstOrdenCompraLinea As New List(Of modEntities.ordencompra_linea)
        For Each oc As modEntities.ordencompra In DatosOrdenesCompra
            If oc.estado <> "APROBADO" OrElse oc.factura_id <> 0 Then
                PodemosGenerarFacturaPruebaDeVariasOrdenesCompra = False
                Exit Function
            End If
            If oc.estado = "APROBADO" AndAlso oc.factura_id = 0 AndAlso oc.lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0 AndAlso x.impuesto_id = 0) Then lstOrdenCompraLinea.AddRange(oc.lst_OrdencompraLinea.FindAll(Function(x) x.v_CantidadPendienteFacturaLinea > 0 AndAlso x.impuesto_id = 0))
        Next
        If lstOrdenCompraLinea.Count > 0 Then
            PodemosGenerarFacturaPruebaDeVariasOrdenesCompra = True
        Else
            PodemosGenerarFacturaPruebaDeVariasOrdenesCompra = False
        End If
    End Function
    ''' <summary>
    ''' Does not look at factura_id, so invoiced orders still qualify; it needs every selected order
    ''' APROBADO and at least one line with a product and a quantity pending delivery.
    ''' </summary>
    Public Function PodemosGenerarRemitoDeVariasOrdenesCompra(filasSeleccionadas As DataGridViewSelectedRowCollection) As Boolean
        Dim DatosOrdenesCompra = New List(Of modEntities.ordencompra)
        DatosOrdenesCompra = OrdenesCompraSeleccionadas(filasSeleccionadas)
        PodemosGenerarRemitoDeVariasOrdenesCompra = False
        Dim lstOrdenCompraLinea As New List(Of modEntities.ordencompra_linea)
        For Each oc As modEntities.ordencompra In DatosOrdenesCompra
            If oc.estado <> "APROBADO" Then
                PodemosGenerarRemitoDeVariasOrdenesCompra = False
                Exit Function
            End If
            If oc.estado = "APROBADO" AndAlso oc.lst_OrdencompraLinea.Exists(Function(x) x.producto_id > 0 AndAlso x.v_CantidadPendienteRemitoLinea > 0) Then lstOrdenCompraLinea.AddRange(oc.lst_OrdencompraLinea.FindAll(Function(x) x.producto_id > 0 AndAlso x.v_CantidadPendienteRemitoLinea > 0))
        Next
        If lstOrdenCompraLinea.Count > 0 Then
            PodemosGenerarRemitoDeVariasOrdenesCompra = True
        Else
            PodemosGenerarRemitoDeVariasOrdenesCompra = False
        End If
    End Function
End Class
