Imports modEntities
Imports MySql.Data.MySqlClient


''' <summary>
''' Holds the order, line, expense and supplier being edited, and the loaded order and line lists,
''' for the purchase-order authorization screen.
''' </summary>
Public Class ClsAutorizarOrdenesCompra
    Inherits ClsMain

    Private _OrdenCompraLinea As ordencompra_linea
    Private _OrdenCompra As ordencompra

    Private _Gasto As gasto
    Private _GastoLinea As gasto_linea

    Private _lst_ordenesCompra As List(Of ordencompra)

    Private _lst_OrdenesCompraLinea As List(Of ordencompra_linea)


    Private _Proveedor As proveedor


    Public Sub New()

    End Sub

#Region "Propiedades"

    ''' <summary>
    ''' Never returns Nothing: an empty order is created on first read, so callers can always read
    ''' its fields.
    ''' </summary>
    Public Property Ordencompra() As ordencompra
        Get
            If _OrdenCompra Is Nothing Then
                _OrdenCompra = New ordencompra
            End If
            Return _OrdenCompra
        End Get
        Set(ByVal Value As ordencompra)
            _OrdenCompra = Value
        End Set
    End Property

    Public Property OrdenCompraLinea() As ordencompra_linea
        Get
            If _OrdenCompraLinea Is Nothing Then
                _OrdenCompraLinea = New ordencompra_linea
            End If
            Return _OrdenCompraLinea
        End Get
        Set(ByVal Value As ordencompra_linea)
            _OrdenCompraLinea = Value
        End Set
    End Property

    Public Property Gasto() As gasto
        Get
            If _Gasto Is Nothing Then
                _Gasto = New gasto
            End If
            Return _Gasto
        End Get
        Set(ByVal Value As gasto)
            _Gasto = Value
        End Set
    End Property

    Public Property GastoLinea() As gasto_linea
        Get
            If _GastoLinea Is Nothing Then
                _GastoLinea = New gasto_linea
            End If
            Return _GastoLinea
        End Get
        Set(ByVal Value As gasto_linea)
            _GastoLinea = Value
        End Set
    End Property

    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(ByVal Value As proveedor)
            _Proveedor = Value
        End Set
    End Property

#End Region

#Region "Retrievers"

    ''' <summary>
    ''' Retorna lista de sucursales
    ''' </summary>
    Public Function getListaSucursales() As List(Of sucursal)
        Dim lst As New List(Of sucursal)

        ' Branches are returned sorted by name. The result is a new list, so changes to it do not
        ' touch the shared branch list.
        Dim lst_ As IOrderedEnumerable(Of sucursal) = From s In ClsEnumerados.Instancia.lst_Sucursal Order By s.nombre

        lst.AddRange(lst_)

        Return lst

    End Function

    Public Property lst_ordenCompra() As List(Of ordencompra)
        Get
            If _lst_ordenesCompra Is Nothing Then
                _lst_ordenesCompra = New List(Of ordencompra)
            End If
            Return _lst_ordenesCompra
        End Get
        Set(ByVal value As List(Of ordencompra))
            _lst_ordenesCompra = value
        End Set
    End Property

    Public Property lst_OrdenCompraLinea() As List(Of ordencompra_linea)
        Get
            If _lst_OrdenesCompraLinea Is Nothing Then
                _lst_OrdenesCompraLinea = New List(Of ordencompra_linea)
            End If
            Return _lst_OrdenesCompraLinea
        End Get
        Set(ByVal value As List(Of ordencompra_linea))
            _lst_OrdenesCompraLinea = value
        End Set
    End Property

    ''' <summary>
    '''Carga lista de ordenes de compra filtrando por mes
    ''' </summary>
    ''' <param name="comprobante">Indica si se filtran las ordenes con o sin comprobante asociado o todas</param>
    Public Sub CargarOrdenes(desde As Date,
                          hasta As Date,
                          Optional ByVal Sucursal As sucursal = Nothing,
                          Optional ByVal comprobante As String = Nothing)

        ' When no branch is passed, the current session's branch is used.
        Dim sucursalid = ClsVariablesSesion.Instancia.Sucursal.id
        If Not Sucursal Is Nothing Then
            sucursalid = Sucursal.id
        End If
        _lst_ordenesCompra = ordencompra.FillListOrdenesCompraxSucursal(getConn, sucursalid, desde, hasta, comprobante)




        ' Keeps only the first order for each id, so each order appears once even when the fill
        ' returns it more than once.
        _lst_ordenesCompra = _lst_ordenesCompra.GroupBy(Function(x) x.id).Select(Function(g) g.First()).ToList


        'Para evitar errores Precargamos los comprobantes
        ordencompra.PrecargarComprobantes(_lst_ordenesCompra)

        ' "SI" keeps orders that have an invoice on the header. It also keeps orders where some
        ' line is linked to an invoice line or to a line of a non-annulled delivery note. Any
        ' other value, including Nothing, keeps every order.
        If comprobante = "SI" Then
            'Debemos quitar las órdenes que no tienen ningún remito ni factura asociado al menos al detalle
            lst_ordenCompra = lst_ordenCompra.FindAll(Function(oc) oc.factura_id = 0 AndAlso oc.lst_OrdencompraLinea.Exists(Function(ocl) ocl.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id <> 0 OrElse (oclcl.remito_linea_id <> 0 AndAlso oclcl.Remito_linea.Remito.anulado = False))) OrElse oc.factura_id <> 0)

        ElseIf comprobante = "NO" Then
            'Debemos quitar las órdenes que tienen al menos un remito o factura asociado al menos en sus detalles
            lst_ordenCompra = lst_ordenCompra.FindAll(Function(oc) oc.factura_id = 0 AndAlso Not oc.lst_OrdencompraLinea.Exists(Function(ocl) ocl.lst_ordencompra_linea_comprobante_linea.Exists(Function(oclcl) oclcl.factura_linea_id <> 0 OrElse (oclcl.remito_linea_id <> 0 AndAlso oclcl.Remito_linea.Remito.anulado = False))))
        End If

    End Sub

    ''' <summary>
    ''' Persiste la orden de compra
    ''' </summary>
    Public Sub PersistirOrdenCompra(Optional ByVal recibirOrden As Boolean = False)

        Dim ordenEliminada As ordencompra

        ' This is the same object as Ordencompra, not a copy. Changes made through either name
        ' affect both.
        ordenEliminada = Ordencompra

        ' An order whose EstadoFila is "D" is deleted. Any other value is inserted or updated.
        If ordenEliminada.EstadoFila = "D" Then 'PROCESO DE ELIMINACION

            Dim detalle As String = "Eliminacion de Orden de Compra: " & Ordencompra.Proveedor.razon_social & " - Nro. " & Ordencompra.vPrefNro & " - Fecha: " & Ordencompra.fecha
            ' The audit entry is written before anything is deleted, while the supplier, number
            ' and date can still be read. It uses the same connection and gettrn as the deletes.
            Dim log As New modEntities.log("ELIMINA ORDEN COMPRA", "ordencompra", detalle)

            log.setAdicional("id", Ordencompra.id)
            log.Insert(getConn, gettrn)

            'Eliminamos las lineas de la orden
            For Each oclinea As ordencompra_linea In Ordencompra.lst_OrdencompraLinea

                'Eliminamos los comprobantes de linea
                If oclinea.lst_ordencompra_linea_comprobante_linea.FindAll(Function(oclcl) oclcl.remito_linea_id = 0 AndAlso oclcl.factura_linea_id = 0).Any() Then
                    For Each ocl_cl As ordencompra_linea_comprobante_linea In oclinea.lst_ordencompra_linea_comprobante_linea
                        ocl_cl.Delete(getConn, gettrn)
                    Next
                End If

                ' Each line is deleted before its order header, so no line is left pointing to a
                ' removed order.
                oclinea.Delete(getConn, gettrn)

            Next

            ' The header is deleted only after all its lines have been deleted.
            ordenEliminada.Delete(getConn, gettrn)

        Else

            ' The header is saved before its lines, which then take its id as ordencompra_id.
            ordenEliminada.InsertUpdate(getConn, gettrn)

            'Debemos persistir las lineas también.
            For Each oclinea As ordencompra_linea In Ordencompra.lst_OrdencompraLinea
                oclinea.ordencompra_id = Ordencompra.id
                oclinea.InsertUpdate(getConn, gettrn)
            Next

            If recibirOrden Then

                ' Only lines with a product get a receipt record. Each records the line's
                ' vCantRecibida as the quantity.
                For Each item As ordencompra_linea In Ordencompra.lst_OrdencompraLinea.FindAll(Function(x) x.producto_id <> 0).ToList()
                    ' Recibir todo...
                    Dim comp_linea As New ordencompra_linea_comprobante_linea()
                    comp_linea.ordencompra_linea_id = item.id
                    comp_linea.cantidad = item.vCantRecibida
                    comp_linea.InsertUpdate(getConn, gettrn)
                Next

                ' The order is saved a second time so the RECIBIDO state is stored after its
                ' receipt records.
                ordenEliminada.estado = "RECIBIDO"
                ordenEliminada.InsertUpdate(getConn, gettrn)
            End If

        End If

        ' This clears only the local variable. Ordencompra still holds the order.
        ordenEliminada = Nothing

    End Sub
#End Region


    ''' <summary>
    ''' Indica si el usuario actual tiene restricciones para secciones del formulario pasado como parámetro
    ''' </summary>
    Function SeccionRestringida(nombreForm As String, nombreSeccion As String) As Boolean
        Return rol_restriccion.SeccionRestringida(nombreForm, nombreSeccion)
    End Function

    ''' <summary>
    ''' Retorna la lista de ordenes de compra seleccionados
    ''' </summary>
	Public Function OrdenesCompraSeleccionadas(filasSeleccionadas As Windows.Forms.DataGridViewSelectedRowCollection) As List(Of ordencompra)
		Dim listaOrdenCompra As New List(Of ordencompra)

		For Each row As Windows.Forms.DataGridViewRow In filasSeleccionadas
			' Each selected row must be bound to an ordencompra, or DirectCast throws. Selection
			' order is kept.
			listaOrdenCompra.Add(DirectCast(row.DataBoundItem, ordencompra))
		Next

		Return listaOrdenCompra

	End Function

    ''' <summary>
    ''' A partir de un conjunto de órdenes de compras seleccionadas retornamos TRUE en caso de que podamos generar una sola factura
    ''' </summary>
	Public Function PodemosGenerarFacturaDeVariasOrdenesCompra(filasSeleccionadas As Windows.Forms.DataGridViewSelectedRowCollection) As Boolean

        Dim listaOrdenCompra As New List(Of ordencompra)

		listaOrdenCompra = OrdenesCompraSeleccionadas(filasSeleccionadas)

        Dim generarFactura As Boolean = False

        'Debemos verficar al menos que haya OCL pendientes de facturar
        Dim ocl_ As New List(Of ordencompra_linea)

		For Each oc As ordencompra In listaOrdenCompra
            ' One selected order that is not APROBADO, or that already has an invoice, makes the
            ' whole selection invalid.
            If oc.estado <> "APROBADO" OrElse oc.factura_id <> 0 Then
                generarFactura = False
				Return generarFactura
            End If

            If oc.estado = "APROBADO" AndAlso oc.factura_id = 0 AndAlso oc.lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0) Then
                ocl_.AddRange(oc.lst_OrdencompraLinea.FindAll(Function(x) x.v_CantidadPendienteFacturaLinea > 0))
            End If
        Next

        ' True only when at least one line across the selection still has quantity pending to
        ' invoice. An empty selection returns False.
        If ocl_.Count > 0 Then

            generarFactura = True

        Else
            generarFactura = False
        End If

    

		Return generarFactura

	End Function

	''' <summary>
	''' A partir de un conjunto de órdenes de compras seleccionadas retornamos TRUE en caso de que podamos generar una factura de prueba
	''' </summary>
	Public Function PodemosGenerarFacturaPruebaDeVariasOrdenesCompra(filasSeleccionadas As Windows.Forms.DataGridViewSelectedRowCollection) As Boolean

		Dim listaOrdenCompra As New List(Of ordencompra)

		listaOrdenCompra = OrdenesCompraSeleccionadas(filasSeleccionadas)

		Dim generarFactura As Boolean = False

		'Debemos verficar al menos que haya OCL pendientes de facturar
		Dim ocl_ As New List(Of ordencompra_linea)

		For Each oc As ordencompra In listaOrdenCompra
			If oc.estado <> "APROBADO" OrElse oc.factura_id <> 0 Then
				generarFactura = False
				Return generarFactura
			End If

			' Same rules as for a single invoice, but only lines with impuesto_id = 0 count toward
			' the pending lines.
			If oc.estado = "APROBADO" AndAlso oc.factura_id = 0 AndAlso oc.lst_OrdencompraLinea.Exists(Function(x) x.v_CantidadPendienteFacturaLinea > 0 AndAlso x.impuesto_id = 0) Then
				ocl_.AddRange(oc.lst_OrdencompraLinea.FindAll(Function(x) x.v_CantidadPendienteFacturaLinea > 0 AndAlso x.impuesto_id = 0))
			End If
		Next

		If ocl_.Count > 0 Then
			generarFactura = True
		Else
			generarFactura = False
		End If

		Return generarFactura

	End Function

	''' <summary>
	''' A partir de un conjunto de órdenes de compras seleccionadas retornamos TRUE en caso de que podamos generar un solo remito
	''' </summary>
	Public Function PodemosGenerarRemitoDeVariasOrdenesCompra(filasSeleccionadas As Windows.Forms.DataGridViewSelectedRowCollection) As Boolean

		Dim listaOrdenCompra As New List(Of ordencompra)

		listaOrdenCompra = OrdenesCompraSeleccionadas(filasSeleccionadas)

		Dim generarRemito As Boolean = False

		'Debemos verficar al menos que haya OCL pendientes de remitir
		Dim ocl_ As New List(Of ordencompra_linea)

		For Each oc As ordencompra In listaOrdenCompra
			' Unlike the invoice checks, an existing invoice does not block a delivery note. Only
			' the APROBADO state is required.
			If oc.estado <> "APROBADO" Then
				generarRemito = False
				Return generarRemito
			End If

			If oc.estado = "APROBADO" Then
				' Only product lines with quantity still pending delivery count. Lines with
				' producto_id = 0 never make a delivery note possible.
				If oc.lst_OrdencompraLinea.Exists(Function(x) x.producto_id > 0 AndAlso x.v_CantidadPendienteRemitoLinea > 0) Then
					ocl_.AddRange(oc.lst_OrdencompraLinea.FindAll(Function(x) x.producto_id > 0 AndAlso x.v_CantidadPendienteRemitoLinea > 0))
				End If
			End If
		Next

		If ocl_.Count > 0 Then
			generarRemito = True
		Else
			generarRemito = False
		End If

		Return generarRemito

	End Function

End Class
