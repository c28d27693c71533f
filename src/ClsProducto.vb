' Backs a product price-maintenance screen. It searches products and loads their price components
' (producto_calculo), promotion lines, properties and group lines in batches by product id. It
' builds one DataTable per grid and writes edited components, promotions and stock prices back,
' either at once or as scheduled rows. A search fills lstProducto and caches the components of
' every list in the price-list chain, so AsignarComponentesDeLista can switch lists in memory and
' ProductoCalculosSource can show the price as read next to the edited price. Writes go through
' ActualizarProductosCalculos, which reads the stored rows and sets _componentesLeidos,
' _listasLeidas and _tiposTodasLasListas before ActualizarProductoCalculo uses them to choose
' update, delete or insert.
Imports System.Drawing
Imports System.Windows.Forms
Imports modEntities
Imports modFunciones
Imports modTesoreria
Imports modStock
Imports modComunicacion

Public Class ClsProducto
	Inherits ClsMain

	Private WithEvents _Producto As producto
	''' <summary>
	''' Created on first read, so callers never get Nothing. PersistirPreciosActualizados and
	''' FijarPrecioVenta assign the product of each row they process, so after those runs it holds
	''' the last product handled.
	''' </summary>
	Public Property Producto() As producto
		Get
			If _Producto Is Nothing Then
				_Producto = New producto
			End If
			Return _Producto
		End Get
		Set(ByVal value As producto)
			_Producto = value
		End Set
	End Property
	''' <summary>
	''' _Proveedor and _ProveedorBuscar follow the same create-on-first-read pattern as _Producto.
	''' </summary>
	Private WithEvents _Proveedor As proveedor
	Public Property Proveedor() As proveedor
		Get
			If _Proveedor Is Nothing Then
				_Proveedor = New proveedor
			End If
			Return _Proveedor
		End Get
		Set(ByVal value As proveedor)
			_Proveedor = value
		End Set
	End Property
	Private WithEvents _ProveedorBuscar As Global.modEntities.proveedor
	Public Property ProveedorBuscar() As Global.modEntities.proveedor
		Get
			If _ProveedorBuscar Is Nothing Then
				_ProveedorBuscar = New Global.modEntities.proveedor
			End If
			Return _ProveedorBuscar
		End Get
		Set(ByVal value As Global.modEntities.proveedor)
			_ProveedorBuscar = value
		End Set
	End Property
	Private _lstProducto As List(Of producto)
	''' <summary>
	''' The current search or import result. The grid and persistence methods look rows up here by
	''' the grid's producto_id cell. Setting it to Nothing makes the next read return a new empty
	''' list.
	''' </summary>
	Public Property lstProducto() As List(Of producto)
		Get
			If _lstProducto Is Nothing Then
				_lstProducto = New List(Of producto)
			End If
			Return _lstProducto
		End Get
		Set(ByVal value As List(Of producto))
			_lstProducto = value
		End Set
	End Property
	Private _lstRubro As List(Of modEntities.rubro)
	''' <summary>
	''' Reads come from the shared rubro list in ClsEnumerados.Instancia.
	''' </summary>
	Public Property lstRubro() As List(Of modEntities.rubro)
		Get
			Return modEntities.ClsEnumerados.Instancia.lst_Rubro
		End Get
		Set(ByVal value As List(Of modEntities.rubro))
			_lstRubro = value
		End Set
	End Property
	Private _lstRubroProducto As List(Of modEntities.rubro)
	Private _lstMarcaProducto As List(Of modEntities.marca)
	''' <summary>
	''' Almacena los productos que tienen los costos modificados y NO tienen los costos calculados
	''' </summary>
	Private _lstProdDelGrupoDifCostos As List(Of producto)
	Public Property lstProdDelGrupoDifCostos() As List(Of producto)
		Get
			If _lstProdDelGrupoDifCostos Is Nothing Then
				_lstProdDelGrupoDifCostos = New List(Of producto)
			End If
			Return _lstProdDelGrupoDifCostos
		End Get
		Set(ByVal value As List(Of producto))
			_lstProdDelGrupoDifCostos = value
		End Set
	End Property
	''' <summary>
	''' Almacena los grupos que tiene un producto cuyos costos modificados son diferentes
	''' </summary>
	Private _npLstGrupoProdConDifCostos As List(Of producto_grupo_linea)
	Public Property npLstGrupoProdConDifCostos() As List(Of producto_grupo_linea)
		Get
			If _npLstGrupoProdConDifCostos Is Nothing Then
				_npLstGrupoProdConDifCostos = New List(Of producto_grupo_linea)
			End If
			Return _npLstGrupoProdConDifCostos
		End Get
		Set(ByVal value As List(Of producto_grupo_linea))
			_npLstGrupoProdConDifCostos = value
		End Set
	End Property
	Private _lstProductoCalculoProgramacion As List(Of producto_calculo_programacion)
	''' <summary>
	''' ActualizarProductoCalculoProgramacion, ModificarProductoCalculoProgramacion and
	''' EliminarProductoCalculoProgramacion find rows here by id. Any id passed to them that is not
	''' in this list is skipped.
	''' </summary>
	Public Property lstProductoCalculoProgramacion() As List(Of producto_calculo_programacion)
		Get
			If _lstProductoCalculoProgramacion Is Nothing Then
				_lstProductoCalculoProgramacion = New List(Of producto_calculo_programacion)
			End If
			Return _lstProductoCalculoProgramacion
		End Get
		Set(ByVal value As List(Of producto_calculo_programacion))
			_lstProductoCalculoProgramacion = value
		End Set
	End Property


	''' <summary>
	''' buscar productos con el criterio especificado. y el nombre de rubro o proveedor asociado a la fila seleccionada
	''' </summary>
	''' <param name="Mark"></param>
	''' <remarks></remarks>
	Public Sub FindProductos(ByVal RubroId As Integer, ByVal Mark As String)
		' Clearing first means that if the query below throws, the next read of lstProducto gives
		' an empty list instead of the previous results. Mark goes in as the description filter,
		' with empty product and provider codes.
		lstProducto = Nothing
		lstProducto = producto.FillListByFilter(getConn, Mark, "", "", RubroId)
	End Sub


	''' <summary>
	''' buscar productos con el criterio especificado. y el nombre de rubro o proveedor asociado a la fila seleccionada
	''' </summary>
	''' <param name="desc">descripcion producto</param>
	''' <param name="cod">codigo producto</param>
	''' <param name="Rubro">Especificar el rubro del producto</param>
	''' <param name="CodProv">Codigo del producto del proveedor </param>
	''' <remarks></remarks>
	Public Sub FindProductos(ByVal desc As String, ByVal cod As String, ByVal CodProv As String, ByVal Rubro As modEntities.rubro, ByVal lstProdNotIn As List(Of modEntities.producto))

		' Builds the comma-separated ids of products to exclude. For example, products 5, 9 and 12
		' give "5,9,12", with the trailing comma removed. A Nothing or empty list leaves "".
		Dim strLstIds As String = ""
		If lstProdNotIn IsNot Nothing AndAlso lstProdNotIn.Count > 0 Then
			Dim p As modEntities.producto
			For Each p In lstProdNotIn
				strLstIds &= p.id & ","
			Next
			If strLstIds <> "" Then
				strLstIds = strLstIds.Remove(strLstIds.Length - 1, 1)
			End If
		End If

		'Si el rubro no tiene padre, no hay jerarquias, filtrar normal
		If Rubro.rubro_padre_id = 0 Then
			lstProducto = producto.FillListByFilter(getConn, desc, cod, CodProv, 0, strLstIds, Nothing, Rubro.v_lstIdRubroHijos)
		Else
			lstProducto = producto.FillListByFilter(getConn, desc, cod, CodProv, Rubro.id, strLstIds)
		End If

	End Sub

	''' <summary>
	''' Resolves the rubro filter, then either queries by filter or reloads the given updated
	''' products by id. It can optionally keep only products with stock. It then hangs components,
	''' promotion lines, group lines and properties on each product from grouped batch reads, and
	''' finally rebuilds the component cache used for list switching and price snapshots.
	''' </summary>
	Public Sub FindProductos(Optional ByVal descCodMarcaProp As String = "", Optional ByVal cod As String = "", Optional ByVal CodProv As String = "", Optional ByVal Rubro As modEntities.rubro = Nothing, Optional ByVal IncluirRubrosHijos As Boolean = True, Optional ByVal MarcaId As Integer = 0, Optional ByVal idListaPrecio As Integer = 0, Optional ByVal lstProductosActualizados As List(Of producto) = Nothing, Optional ByVal idProveedor As Integer = 0, Optional fechaActualizacion As Date? = Nothing, Optional Anterior As Boolean = False, Optional ByVal buscarProdEnStock As Boolean = False, Optional sucursalIdStock As Integer = 0)

		Dim RubId As Integer = 0
		Dim RubHijos As String = ""

		' The rubro counts only when its cuenta_id is above 0. A rubro with cuenta_id 0 leaves
		' RubId 0 and RubHijos "", so no rubro filter is sent.
		If Rubro IsNot Nothing Then
			If Rubro.cuenta_id > 0 Then
				RubId = Rubro.id
				If IncluirRubrosHijos Then
					RubHijos = Rubro.v_lstIdRubroHijos
				End If
			End If
		End If

		If lstProductosActualizados Is Nothing Then

			' With children included, the rubro travels only through RubHijos and the single-rubro
			' argument is 0; otherwise RubId alone is sent. fechaActualizacion goes to one of two
			' date arguments depending on Anterior, and the other receives Nothing.
			lstProducto = producto.FillListByFilter(getConn, descCodMarcaProp, cod, CodProv, IIf(IncluirRubrosHijos, 0, RubId), , , RubHijos, , MarcaId, , , , , , IIf(Anterior, fechaActualizacion, Nothing), , , IIf(Anterior = False, fechaActualizacion, Nothing), , idProveedor)

			If buscarProdEnStock Then
				Dim lstHashSetProducto As HashSet(Of Integer)
				' Only sale-type deposits of the session company are counted. sucursalIdStock 0
				' means every branch; any other value restricts to that branch.
				Dim lstDeposito As List(Of Integer) = (From d In modEntities.ClsEnumerados.Instancia.lst_Deposito Where d.vSectorTipo = "VENTA" AndAlso d.Sector.Sucursal.empresa_id = ClsVariablesSesion.Instancia.Empresa.id AndAlso (sucursalIdStock = 0 OrElse d.Sector.Sucursal.id = sucursalIdStock) Order By d.Sector.Sucursal.nro, d.nro_deposito, d.id Select d.id).ToList()

				Dim lstprod111 As New List(Of Global.modEntities.producto)
				Dim lstProductoExistencia As New List(Of Global.modEntities.npProductoExistencia)

				' Products flagged es_producto_stk read inventory from producto_stk. The block
				' below reads producto_cantidad only for the unflagged ones, so no product is
				' counted from both sources.
				If modStock.ClsProducto.UsaProductoStock Then
					Dim lstprodId = (From x In lstProducto Where x.es_producto_stk Select x.id).ToList()
					If lstprodId.Any() Then
						Dim lstProdStk = producto_stk.FillListInventario(ClsVariablesSesion.Instancia.getConn, lstprodId, lstDeposito)
						For Each prodS In lstProdStk
							lstProductoExistencia.Add(New Global.modEntities.npProductoExistencia(prodS, prodS.cantidad))
						Next
					End If
				End If

				If (modEntities.cfg_Configuracion.Param_USA_PRODUCTO_CANTIDAD = "1") Then
					Dim lstprodId = (From x In lstProducto Where x.es_producto_stk = False Select x.id).ToList()
					If lstprodId.Any() Then
						Dim lstProdCantStk = producto_cantidad.FillListByProductoDepositoSucursalIds(lstprodId, lstDeposito, New List(Of Integer), ClsVariablesSesion.Instancia.getConn)
						For Each prodC In lstProdCantStk
							lstProductoExistencia.Add(New Global.modEntities.npProductoExistencia(prodC))
						Next
					End If
				End If

				' Sums existences per product and keeps those above zero. For example, a product
				' with rows +3 and -3 sums to 0 and is dropped, and a product with no rows is
				' dropped too. If neither source is enabled, the set is empty and the search
				' returns no products.
				lstHashSetProducto = (From x In lstProductoExistencia Group By x.producto_id Into g = Group Where g.Sum(Function(y) y.cantidad) > 0 Select producto_id).ToHashSet()
				lstProducto = lstProducto.FindAll(Function(x) lstHashSetProducto.Contains(x.id))
			End If

		Else
			' In this branch only the ids of lstProductosActualizados are used. The other filters
			' and the stock filter are not applied.
			lstProducto = producto.FillListByIds((From x In lstProductosActualizados Select x.id).ToList(), getConn)
		End If

		'A cada producto de la lista creada tengo que meterle sus componentes de calculo, y rellenar sus proveedores
		If lstProducto IsNot Nothing AndAlso lstProducto.Any() Then
			' Lista con los ids de los productos y sus calculos en las listas que se buscan
			Dim lstProdId As List(Of Integer) = (From p In lstProducto Select p.id).Distinct().ToList()
			Dim lstProdCalculo As New List(Of producto_calculo)

			' LeerComponentes reads the components of every list in the chain, not only
			' idListaPrecio. This lets GuardarCacheDeComponentes keep them for later list switches
			' without another query.
			lstProdCalculo = LeerComponentes(lstProdId, idListaPrecio)

			'Promociones

			Dim lstPromoLinea As New List(Of promocion_linea)
			lstPromoLinea = promocion_linea.FillListByProductoIds(lstProdId, ClsVariablesSesion.Instancia.getConn)

			' Propiedades de los Productos IDs 
			Dim lstPropProd As New List(Of propiedad_producto)
			If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
				lstPropProd = propiedad_producto.FillListByProductoIds(lstProdId, ClsVariablesSesion.Instancia.getConn)

				' La busqueda de la prop. valor la tengo que hacer fuera del for, ya que al devolver una lista me devuelve siempre un nuevo objeto, y la igualacion no funciona correctamente.
				Dim lstPropValor As New List(Of propiedad_valor)
				lstPropValor = propiedad_valor.FillListByPropiedadIds((From p In lstPropProd Select p.propiedad_id).Distinct().ToList(), ClsVariablesSesion.Instancia.getConn)
				For Each lpp In lstPropProd
					lpp.Propiedad_valor = lstPropValor.Find(Function(x) x.id = lpp.propiedad_valor_id)
				Next
			End If

			' Grupos Linea Producto
			Dim lstGrupoLinea As New List(Of producto_grupo_linea)
			lstGrupoLinea = producto_grupo_linea.FillListByParameters(ClsVariablesSesion.Instancia.getConn, Nothing, lstProdId, , False)

			' Each related list is grouped once by producto_id, so the loop below does a
			' dictionary lookup per product instead of scanning every list for each product.
			Dim prodcalcDic As Dictionary(Of Integer, List(Of producto_calculo)) = AgruparPorProducto(Of producto_calculo)(lstProdCalculo, Function(x) x.producto_id)
			Dim promoDic As Dictionary(Of Integer, List(Of promocion_linea)) = AgruparPorProducto(Of promocion_linea)(lstPromoLinea, Function(x) x.producto_id)
			Dim propProdDic As Dictionary(Of Integer, List(Of propiedad_producto)) = AgruparPorProducto(Of propiedad_producto)(lstPropProd, Function(x) x.producto_id)
			Dim grupLinDic As Dictionary(Of Integer, List(Of producto_grupo_linea)) = AgruparPorProducto(Of producto_grupo_linea)(lstGrupoLinea, Function(x) x.producto_id)

			For Each Prod In lstProducto
				' Each product gets its own list, holding only the components of idListaPrecio
				' plus the provider-code ones. The cache built below keeps the full set, sharing
				' the same component objects.
				Prod.lstProductoCalculo = FiltrarComponentesDeLista(ComponentesDelProducto(prodcalcDic, Prod.id), idListaPrecio)
				Prod.lst_Promocion_linea = ComponentesDelProducto(promoDic, Prod.id)
				Prod.lstGrupoActivo = ComponentesDelProducto(grupLinDic, Prod.id)
				If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
					Prod.lst_PropiedadProducto = ComponentesDelProducto(propProdDic, Prod.id)
				End If
			Next

			' Must run after the loop. TomarFotoPrecioVenta, reached from here, walks lstProducto
			' and reads the cache.
			GuardarCacheDeComponentes(lstProdCalculo, idListaPrecio)
			' The product lists hold the same component objects as lstProdCalculo, so providers
			' set here also appear on each product's components.
			HidratarProveedoresDeComponentes(lstProdCalculo)

		Else
			' With no products, the cache is emptied so AsignarComponentesDeLista returns False
			' until the next search.
			LimpiarCacheDeComponentes()
		End If

	End Sub

	''' <summary>
	''' Components of list 0 and of every list in the chain read by the last search.
	''' </summary>
	Private _lstProductoCalculoTodasLasListas As List(Of producto_calculo)
	''' <summary>
	''' The same components grouped by producto_id; AsignarComponentesDeLista, TomarFotoPrecioVenta
	''' and ColumnasCalculos read from it.
	''' </summary>
	Private _dicProductoCalculoPorProducto As Dictionary(Of Integer, List(Of producto_calculo))
	''' <summary>
	''' Sale price per product and list computed from the components as read, keyed by
	''' ClavePrecioEnBase; it feeds the vPrecioActual column.
	''' </summary>
	Private _dicPrecioVtaEnBase As Dictionary(Of String, Decimal)
	''' <summary>
	''' _lstListasConFoto holds the lists whose snapshot was already taken. _lstListasEnCache holds
	''' the lists the cache can serve.
	''' </summary>
	Private _lstListasConFoto As List(Of Integer)
	Private _lstListasEnCache As List(Of Integer)

	''' <summary>
	''' True only when at least one component was cached, so a search whose products have no
	''' components counts as having no cache.
	''' </summary>
	Public ReadOnly Property HayCacheDeComponentes() As Boolean
		Get
			Return _lstProductoCalculoTodasLasListas IsNot Nothing AndAlso _lstProductoCalculoTodasLasListas.Any()
		End Get
	End Property

	Public Sub LimpiarCacheDeComponentes()
		_lstProductoCalculoTodasLasListas = Nothing
		_dicProductoCalculoPorProducto = Nothing
		_dicPrecioVtaEnBase = Nothing
		_lstListasConFoto = Nothing
		_lstListasEnCache = Nothing
	End Sub

	''' <summary>
	''' Rebuilds the whole cache for a new search. It also resets the snapshot state, so prices from
	''' an earlier search are not reused.
	''' </summary>
	Private Sub GuardarCacheDeComponentes(ByVal lstComponentes As List(Of producto_calculo), ByVal idListaPrecioBuscada As Integer)

		_lstListasEnCache = ListasDePrecioALeer(idListaPrecioBuscada)

		' Keeps components with list 0 and those of lists in the chain.
		_lstProductoCalculoTodasLasListas = lstComponentes.FindAll(Function(x) x.lista_precio_id = 0 OrElse _lstListasEnCache.Contains(x.lista_precio_id))
		_dicProductoCalculoPorProducto = AgruparPorProducto(Of producto_calculo)(_lstProductoCalculoTodasLasListas, Function(x) x.producto_id)

		' Fresh snapshot containers, then the snapshot for the list the search was made with.
		_dicPrecioVtaEnBase = New Dictionary(Of String, Decimal)
		_lstListasConFoto = New List(Of Integer)
		TomarFotoPrecioVenta(idListaPrecioBuscada)

	End Sub

	''' <summary>
	''' Lee los componentes precargados, dejando solo los de la lista que se le indica y actualiza los calculos de los productos del filtro vigente.
	''' </summary>
	''' <returns>Retorna True si la asignación se ha podido realizar correctamente. 
	''' Retorna False si no hay productos precargados, cálculos cacheados o si la lista seleccionada no requiere cambio de lista.</returns>
	Public Function AsignarComponentesDeLista(ByVal idListaPrecio As Integer) As Boolean

		If Not HayCacheDeComponentes Then
			Return False
		End If
		If lstProducto Is Nothing OrElse Not lstProducto.Any() Then
			Return False
		End If
		If _lstListasEnCache Is Nothing OrElse Not _lstListasEnCache.Contains(idListaPrecio) Then
			Return False
		End If

		' Each product's component list is rebuilt from the cached full set, so edits that removed
		' or added list entries are dropped. Component objects are shared with the cache.
		For Each Prod In lstProducto
			Prod.lstProductoCalculo = FiltrarComponentesDeLista(ComponentesDelProducto(Of producto_calculo)(_dicProductoCalculoPorProducto, Prod.id), idListaPrecio)
		Next

		' Takes the price snapshot of the newly shown list, only the first time that list is
		' shown.
		TomarFotoPrecioVenta(idListaPrecio)

		Return True

	End Function

	''' <summary>
	''' Keeps provider-code components whatever their list, plus those of the given list. For
	''' example, components on lists 1 and 2 and a provider code on list 0, filtered for 2, keep the
	''' list-2 ones and the provider code. The input list is left as is.
	''' </summary>
	Private Function FiltrarComponentesDeLista(ByVal lstComponentes As List(Of producto_calculo), ByVal idListaPrecio As Integer) As List(Of producto_calculo)

		Return lstComponentes.FindAll(Function(x) x.Tipo_producto_calculo.vIdentificador = "CODIGO PROV" OrElse x.lista_precio_id = idListaPrecio)

	End Function

	''' <summary>
	''' Records, once per list, the sale price each product gets from its cached components. It runs
	''' right after a search or list switch. Product lists share component objects with the cache,
	''' so a price computed after an edit would include the edit.
	''' </summary>
	Private Sub TomarFotoPrecioVenta(ByVal idListaPrecio As Integer)

		If _dicPrecioVtaEnBase Is Nothing Then
			_dicPrecioVtaEnBase = New Dictionary(Of String, Decimal)
		End If
		If _lstListasConFoto Is Nothing Then
			_lstListasConFoto = New List(Of Integer)
		End If

		' List 0 is never snapshotted; PrecioVtaEnBase then falls back to ObtenerPrecioActual. A
		' list is marked before its loop, so a second call for it does nothing.
		If HayCacheDeComponentes AndAlso idListaPrecio <> 0 AndAlso lstProducto IsNot Nothing AndAlso lstProducto.Any() AndAlso Not _lstListasConFoto.Contains(idListaPrecio) Then
			_lstListasConFoto.Add(idListaPrecio)
			For Each Prod In lstProducto

				Dim lstComponentes As List(Of producto_calculo) = Nothing
				If _dicProductoCalculoPorProducto.TryGetValue(Prod.id, lstComponentes) Then
					' The product's cached components of every list are passed together with the
					' list id. Products with no cached components get no entry.
					_dicPrecioVtaEnBase(ClavePrecioEnBase(Prod.id, idListaPrecio)) = Prod.ObtenerPrecioVta(lstComponentes, False, 0, idListaPrecio)
				End If
			Next
		End If

	End Sub

	''' <summary>
	''' For example, product 42 on list 3 gives "42|3".
	''' </summary>
	Private Function ClavePrecioEnBase(ByVal productoId As Integer, ByVal idListaPrecio As Integer) As String
		Return productoId & "|" & idListaPrecio
	End Function

	''' <summary>
	''' Uses the snapshot when one exists for this product and list; otherwise it asks the product
	''' for its current price.
	''' </summary>
	Private Function PrecioVtaEnBase(ByVal Prod As producto, ByVal idListaPrecio As Integer) As Decimal

		Dim precioCache As Decimal
		If _dicPrecioVtaEnBase IsNot Nothing AndAlso _dicPrecioVtaEnBase.TryGetValue(ClavePrecioEnBase(Prod.id, idListaPrecio), precioCache) Then
			Return precioCache
		End If

		Return Prod.ObtenerPrecioActual(Prod, idListaPrecio)

	End Function

	''' <summary>
	''' Runs only when the provider catalogue parameter is on. It loads the distinct providers of
	''' components with a provider id in one read. Components whose provider is not returned keep
	''' their current Proveedor.
	''' </summary>
	Private Sub HidratarProveedoresDeComponentes(ByVal lstComponentes As List(Of modEntities.producto_calculo))

		If cfg_Configuracion.Param_USA_CATALAGO_PROVEEDOR Then

			Dim lstPcal = lstComponentes.FindAll(Function(x) x.proveedor_id > 0)
			If lstPcal.Any() Then
				Dim lstProveeds = proveedor.FillListByIDS((From pcal In lstPcal Select pcal.proveedor_id).Distinct().ToList(), ClsVariablesSesion.Instancia.getConn)
				For Each pcal In lstPcal
					Dim p = lstProveeds.Find(Function(x) x.id = pcal.proveedor_id)
					If p IsNot Nothing Then
						pcal.Proveedor = p
					End If
				Next
			End If

		End If

	End Sub


	' Hace que la actualizacion de precios a nivel productos para carga masiva sea mas rapida como conjunto de productos
	' LOS LEE TODOS UNA VEZ y luego los hidrata a cada producto

	Private Function ListasDePrecioALeer(ByVal idListaPrecio As Integer) As List(Of Integer)

		' Starts from every non-deleted list, then adds the lists they depend on, repeating until
		' a pass adds nothing. For example, active lists 1 and 2, with 2 depending on deleted list
		' 4 and 4 depending on 6, give 1, 2, 4, 6 after three passes. The loop ends because ids
		' are only ever added once.
		Dim listasId As List(Of Integer) = (From l In modEntities.ClsEnumerados.Instancia.lstListaPrecio Where l.vBaja = False Select l.id).ToList()
		Dim sinNuevas As Boolean = False
		While sinNuevas = False
			sinNuevas = True
			Dim l2 As List(Of Integer) = (From l In modEntities.ClsEnumerados.Instancia.lstListaPrecio Where listasId.Contains(l.id) AndAlso l.lista_precio_depende_id > 0 Select l.lista_precio_depende_id Distinct).ToList()
			For Each l1 As Integer In l2
				If Not listasId.Contains(l1) Then
					listasId.Add(l1)
					sinNuevas = False
				End If
			Next
		End While
		' A requested list that the chain does not reach, such as a deleted one, is still read.
		If idListaPrecio > 0 Then
			If Not listasId.Contains(idListaPrecio) Then
				listasId.Add(idListaPrecio)
			End If
		End If


		Return listasId
	End Function

	' Tipos de producto calculo que poseen componentes los cuales consideraremos que forman parte de todas las listas
	' solamente contiene el codigo de proveedor
	Private Function TiposDeTodasLasListas() As List(Of Integer)
		' Type ids whose identifier is "CODIGO PROV". LeerComponentes and
		' BuscarComponenteExistente treat them as belonging to every list.
		Dim tiposTodasLasListas As List(Of Integer) = (From t In modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo Where t.vIdentificador = "CODIGO PROV" Select t.id).ToList()

		Return tiposTodasLasListas
	End Function

	''' <summary>
	''' Reads, for the session company, the components of the given products on every list of the
	''' chain, plus those of the all-lists types. Both the chain and the types are recomputed on
	''' each call.
	''' </summary>
	Private Function LeerComponentes(ByVal lstProductoIds As List(Of Integer), ByVal idListaPrecio As Integer) As List(Of producto_calculo)

		' Lista con los ids de los productos y sus calculos en las listas que se buscan
		Return producto_calculo.FillListByProductoIdsYListas(lstProductoIds, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.Empresa.id, ListasDePrecioALeer(idListaPrecio), TiposDeTodasLasListas())

	End Function

	''' <summary>
	''' Groups items by product id, keeping input order within each group. For example, items for
	''' products 3, 5, 3 give {3: [first, third], 5: [second]}. A Nothing list gives an empty
	''' dictionary.
	''' </summary>
	Private Function AgruparPorProducto(Of T)(ByVal lista As List(Of T), getProductoId As Func(Of T, Integer)) As Dictionary(Of Integer, List(Of T))

		Dim dic As New Dictionary(Of Integer, List(Of T))

		If lista Is Nothing Then
			Return dic
		End If

		For Each l In lista
			Dim lstPP As List(Of T) = Nothing
			If Not dic.TryGetValue(getProductoId(l), lstPP) Then
				lstPP = New List(Of T)
				dic.Add(getProductoId(l), lstPP)
			End If
			lstPP.Add(l)
		Next

		Return dic

	End Function

	''' <summary>
	''' Returns a new list, so callers adding or removing entries leave the dictionary's list
	''' intact. The items themselves are shared. A product with no entry, or a Nothing dictionary,
	''' gives an empty list rather than Nothing.
	''' </summary>
	Private Function ComponentesDelProducto(Of T)(ByVal dic As Dictionary(Of Integer, List(Of T)), ByVal productoId As Integer) As List(Of T)

		Dim lstComponentesBase As List(Of T) = Nothing
		If dic IsNot Nothing AndAlso dic.TryGetValue(productoId, lstComponentesBase) Then
			Return New List(Of T)(lstComponentesBase)
		End If

		Return New List(Of T)

	End Function

	Public Function CargarListaPromocionCategoria() As List(Of promocion)
		' Queried on every call; NuevoComponentePrecio calls it for each imported Precio Mayorista
		' cell.
		Return promocion.FillListAplicableCliente_categoria(getConn)
	End Function

	''' <summary>
	''' Builds the confirmation text. It counts the selected rows and lists up to 20 product
	''' descriptions. For example, 25 selected rows show 20 names followed by "y 5 mas...".
	''' </summary>
	Public Function ArmarMensajeActualizacion(ByVal filas As DataGridViewRowCollection, ByVal tipo As String, ByVal tipocalculo As String, Optional ByVal ProgramarAct As Boolean = False) As String

		Dim strProds As String = ""
		Dim ItemCont As Integer = 0
		Dim SelCont As Integer = (From r As DataGridViewRow In filas Where r.Selected).Count()

		For Each row As DataGridViewRow In filas
			If row.Selected Then
				ItemCont += 1
				Dim strDesc As String = ""
				' Every selected row's producto_id must be in lstProducto; First throws otherwise.
				strDesc = (From pr In lstProducto Where pr.id = row.Cells("producto_id").Value).First.DescMarc
				strProds &= strDesc & vbCrLf

				If ItemCont = 20 Then
					strProds &= "y " & (SelCont - 20) & " mas... "
					Exit For
				End If
			End If
		Next
		Dim strmsg As String = ""
		' The scheduling wording ignores tipo and tipocalculo.
		If ProgramarAct Then
			strmsg = "¿Está seguro que desea Programar la Actualización de Precios de los siguientes " & SelCont & " productos seleccionados?" & vbCrLf & strProds
		Else
			strmsg = "¿Está seguro que desea " & tipo & " el " & tipocalculo & " de los siguientes " & SelCont & " productos seleccionados?" & vbCrLf & strProds
		End If

		Return strmsg

	End Function

	''' <summary>
	''' Persiste los precios calculados en los productos actualizados
	''' </summary>
	''' <param name="filas">Fila actual de la grilla</param>
	''' <param name="idListaPrecio">id lista precio que se va actualizar segun el filtro de la grilla</param>
	''' <remarks></remarks>
	Public Sub PersistirPreciosActualizados(ByVal filas As DataGridViewRowCollection, ByVal idListaPrecio As Integer, Optional ByVal programarAct As Boolean = False, Optional ByVal fechaProgramada As Date = Nothing)

		' FuncUtiles.FormularioProgreso builds the progress form around PBar and lblProcess; they
		' are updated below as rows are processed.
		Dim FormMsg As New System.Windows.Forms.Form
		Dim PBar As New ProgressBar
		Dim lblProcess As New Label
		FormMsg = FuncUtiles.FormularioProgreso(PBar, lblProcess)
		PBar.Maximum = filas.Count
		FormMsg.Show()

		' Products already written in this run, including group members pulled in by earlier rows,
		' so they are not written twice.
		Dim lstProductos As New List(Of producto)
		' A selected product keeps the values of its own row: the group of another selected product does not reload it.
		Dim lstSeleccionados = (From row As DataGridViewRow In filas Where row.Selected From pr In lstProducto Where pr.id = row.Cells("producto_id").Value Select pr).ToList
		For Each row As DataGridViewRow In filas 'tiene que recorrer las filas de la grilla actual y no la lista de productos. 
			'Se parece a FijarPrecioVenta
			If row.Selected Then
				' Same precondition as ArmarMensajeActualizacion: the row's producto_id must be in
				' lstProducto.
				Producto = (From pr In lstProducto Where pr.id = row.Cells("producto_id").Value).First
				Dim lstProductosActMasGrup As New List(Of producto)
				If Not lstProductos.Exists(Function(x) x.id = Producto.id) Then 'si la lista actualizada no lo tiene ya incorporado, ya que un producto pueden estar repetido dentro de una linea
					lstProductosActMasGrup.Add(Producto)
					lstProductos.Add(Producto)

					If Producto.vGrupoComponenteCosto.id > 0 Then 'si es un producto del grupo
						Dim lstProdGrup As New List(Of modEntities.producto)
						' Group members go into lstProductos too, so later rows from the same
						' group are skipped; the selected ones are left to their own rows.
						lstProdGrup = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Producto, lstProductos.Union(lstSeleccionados).ToList, False)
						If lstProdGrup.Any() Then
							lstProductosActMasGrup.AddRange(lstProdGrup)
							lstProductos.AddRange(lstProdGrup)
						End If
					End If
					' Fabricated-product costs are recomputed for the product and its group before
					' their components are persisted.
					If cfg_Configuracion.Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS Then
						Call New modStock.ClsProducto().actualizarCostosProductosFabricados(lstProductosActMasGrup)
					End If

					' One timestamp per selected row, shared by the product and every group member
					' written with it.
					Dim fechaHora As Date = ClsMain.FechaHora
					For Each prod In lstProductosActMasGrup
						' With forzarAct False, a product whose components match the stored ones
						' is not rewritten. Promotions and stock are still checked. Stock runs
						' last and prices from the product's in-memory components.
						ActualizarProductosCalculos(prod, fechaHora, idListaPrecio, False, programarAct, fechaProgramada)
						ActualizarProductosPromociones(prod, fechaHora)
						ActualizarProductosStock(prod, fechaHora)
					Next
				End If

				PBar.Value += 1
				lblProcess.Text = "Cargando Productos: " & PBar.Value & " de " & PBar.Maximum
				' Lets the progress form repaint while the loop runs on the UI thread.
				Application.DoEvents()
			End If
		Next

		FormMsg.Close()

	End Sub

	''' <summary>
	''' Persiste el calculo del producto seleccionado a partir del historico
	''' </summary>
	''' <param name="Prod">Producto</param>
	''' <param name="lstPCH">Lista de Producto Calculo Historico</param>
	''' <remarks></remarks>
	Public Sub PersistirPreciosProductoFromHistorico(ByVal Prod As producto, ByVal lstPCH As List(Of producto_calculo_historico), ByVal ListaPrecioId As Integer)

		' Each history row is stamped with the session user and converted into a component
		' carrying one shared timestamp. An empty history list writes nothing.
		Dim lstProductoCalculo As New List(Of producto_calculo)
		Dim lstProductos As New List(Of producto)
		Dim fechaHora As Date = ClsMain.FechaHora

		For Each pch In lstPCH
			pch.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
			Dim pcal As producto_calculo = producto_calculo.FromProductoCalculoHistorico(pch)
			pcal.fechahora = fechaHora
			lstProductoCalculo.Add(pcal)
		Next

		' The product's components are replaced wholesale by the converted history rows before the
		' group and persistence steps.
		If lstProductoCalculo.Any Then
			Prod.lstProductoCalculo = lstProductoCalculo
			lstProductos.Add(Prod)
			'si no esta en la lista lo agrego, porque cuando la linea tiene productos repetidos una vez agregado es necesario no estar mas en la lista de Actualizar
			If Prod.vGrupoComponenteCosto.id > 0 Then 'si es un producto del grupo
				Dim lstProdGrup As New List(Of modEntities.producto)
				Dim lstPr As New List(Of modEntities.producto)
				lstPr.Add(Prod)
				' Only the product itself is passed as already handled, so group members other
				' than it can be returned.
				lstProdGrup = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Prod, lstPr, False)
				If lstProdGrup.Any() Then
					lstProductos.AddRange(lstProdGrup)
				End If
			End If
			If cfg_Configuracion.Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS Then
				Call New modStock.ClsProducto().actualizarCostosProductosFabricados(lstProductos)
			End If
			For Each p In lstProductos
				' Uses the default forzarAct False, so a product whose history matches the stored
				' values is not rewritten.
				ActualizarProductosCalculos(p, fechaHora, ListaPrecioId)
				ActualizarProductosPromociones(p, fechaHora)
				ActualizarProductosStock(p, fechaHora)
			Next
		End If

	End Sub

	''' <summary>
	''' Persiste los calculos modificados y redondeados en los productos 
	''' </summary>
	''' <remarks></remarks>
	Public Function ActualizarProductosCalculos(ByVal Prod As producto, ByVal fechaHora As Date, ByVal idListaPrecio As Integer, Optional ByVal forzarAct As Boolean = False, Optional ByVal programarAct As Boolean = False, Optional ByVal fechaProgramada As Date = Nothing, Optional ByVal empresa_id As Integer = 0, Optional ByVal agregarEnTodasLasListas As Boolean = True) As Boolean

		' Compares the product's in-memory components with the stored ones for the list. If they
		' differ or forzarAct is set, it saves history and then writes each component for every
		' chosen company. It returns True when it wrote and False when it skipped.
		Dim lstProd As New List(Of producto)
		Dim lstProdCalculo As New List(Of producto_calculo)
		Dim lstProdCalculoProgr As New List(Of producto_calculo_programacion)
		Dim lstEmpresa As New List(Of empresa)

		' With the parameter set, every company is written. Otherwise a given empresa_id that
		' exists is used, else the session company. For example, empresa_id 3 not in Empresas
		' falls back to the session company.
		If parametro.GetValor("MANEJA MISMO PRECIO TODAS EMPRESAS", "0", "Si el cliente a la hora de actualizar el precio actualiza para todas la empresas") Then
			lstEmpresa = modEntities.ClsEnumerados.Instancia.Empresas
		ElseIf empresa_id <> 0 AndAlso modEntities.ClsEnumerados.Instancia.Empresas.Exists(Function(x) x.id = empresa_id) Then
			lstEmpresa.Add(modEntities.ClsEnumerados.Instancia.Empresas.Find(Function(x) x.id = empresa_id))
		Else
			lstEmpresa.Add(ClsVariablesSesion.Instancia.Empresa)
		End If

		Dim lstPCCActAll As New List(Of producto_calculo)
		' Reads the stored components of this product across the whole list chain. The full set
		' later serves BuscarComponenteExistente.
		lstPCCActAll = LeerComponentes(New List(Of Integer) From {Prod.id}, idListaPrecio)

		' The stored counterpart of the product's shown components: this list plus provider codes,
		' as FiltrarComponentesDeLista keeps.
		lstProdCalculo = lstPCCActAll.Where(Function(pc) _
										 pc.producto_id = Prod.id AndAlso
										 (pc.Tipo_producto_calculo.vIdentificador = "CODIGO PROV" OrElse
										 pc.lista_precio_id = idListaPrecio)).ToList

		' Sets the state BuscarComponenteExistente reads. It has to be in place before any
		' ActualizarProductoCalculo call below, and it stays set after this method returns.
		_componentesLeidos = lstPCCActAll
		_listasLeidas = ListasDePrecioALeer(idListaPrecio)
		_tiposTodasLasListas = TiposDeTodasLasListas()

		' TieneCambiosEnComponentes looks only at importe, IVA type, currency and text. Callers
		' that change only define_precio pass forzarAct to get the write.
		If TieneCambiosEnComponentes(Prod.lstProductoCalculo, lstProdCalculo) OrElse forzarAct Then

			' The stored values read above go to history before being overwritten. This is skipped
			' when scheduling, where ActualizarProductoCalculo writes only schedule rows and
			' leaves stored components untouched.
			If programarAct = False Then
				Dim fechaHoraActual = ClsVariablesSesion.Instancia.FechaHora
				For Each pcal As producto_calculo In lstProdCalculo
					pcal.GuardarHistorial(fechaHoraActual, lstEmpresa)
				Next
			End If

			For Each productoCalculo As producto_calculo In Prod.lstProductoCalculo

				'en el caso de que no utilice las listas de precios 
				For Each Empresa As empresa In lstEmpresa
					' COSTO BRUTO, IVA and FLETE components are written to every active root list
					' (lista_precio_depende_id = 0), or to list 0 when no list is active. Every
					' other type stays on its own list. The same component object is written once
					' per company and list, and ActualizarProductoCalculo overwrites its empresa,
					' list and id each time, so after the loop it holds the last pair written.
					' Without agregarEnTodasLasListas the other root lists only get their existing rows updated.
					If productoCalculo.Tipo_producto_calculo.tipo = "COSTO BRUTO" Or productoCalculo.Tipo_producto_calculo.tipo = "IVA" Or productoCalculo.Tipo_producto_calculo.tipo = "FLETE" Then
						If modEntities.ClsEnumerados.Instancia.lstListaPrecioActivas.Count <> 0 Then
							For Each l As lista_precio In modEntities.ClsEnumerados.Instancia.lstListaPrecioActivas.FindAll(Function(x) x.lista_precio_depende_id = 0)
								' The requested list always allows an insert. Other root lists
								' allow one only when agregarEnTodasLasListas is set.
								ActualizarProductoCalculo(productoCalculo, Empresa, l.id, programarAct, fechaProgramada, fechaHora, agregarEnTodasLasListas OrElse l.id = idListaPrecio)
							Next
						Else
							' No active lists: the component is written on list 0.
							ActualizarProductoCalculo(productoCalculo, Empresa, 0, programarAct, fechaProgramada, fechaHora)
						End If
					Else
						' Every other type keeps its own list, so a component read for list 2 is
						' written only on list 2.
						ActualizarProductoCalculo(productoCalculo, Empresa, productoCalculo.lista_precio_id, programarAct, fechaProgramada, fechaHora)
					End If
				Next

			Next

			' True means at least the write loop ran. Whether each row was inserted, updated or
			' deleted depends on ActualizarProductoCalculo.
			Return True
		End If

		Return False

	End Function

	''' <summary>
	''' Guarda o actualiza (segun sea necesario) un registro especifico (ProductoCalculo) en el producto
	''' </summary>
	''' <param name="ProductoCalculo">ProductoCalculo</param>
	''' <remarks></remarks>
	Private Sub ActualizarProductoCalculo(ByVal ProductoCalculo As producto_calculo, ByVal Empresa As empresa, Optional ByVal listaPrecioId As Integer = 0, Optional ByVal programarAct As Boolean = False, Optional ByVal fechaProgramada As Date = Nothing, Optional ByVal fechaHoraActual As Date = Nothing, Optional ByVal agregar As Boolean = True)

		' Immediate path: the component itself is rewritten with the company, timestamp and list,
		' then matched against a stored row. Scheduling path: a separate schedule row is built and
		' the component is not modified.
		With ProductoCalculo
			If programarAct = False Then
				' A company with id 0 keeps the component's own empresa_id.
				.empresa_id = If(Empresa.id <> 0, Empresa.id, .empresa_id)
				' A Date left at its default compares equal to Nothing, so callers that pass no
				' time get ClsMain.FechaHora.
				.fechahora = If(fechaHoraActual <> Nothing, fechaHoraActual, ClsMain.FechaHora)
				.lista_precio_id = listaPrecioId

				Dim pclExistente As New producto_calculo

				' Matching happens after the company and list were set above, so the lookup is for
				' this exact company and list.
				pclExistente = BuscarComponenteExistente(ProductoCalculo)

				' Si el producto calculo existe, actualizar, si no insertar.
				If pclExistente IsNot Nothing AndAlso pclExistente.id > 0 Then
					.id = pclExistente.id
					If ProductoCalculo.EstadoFila = "D" Then
						.Delete(getConn, gettrn)
					Else
						.Update(getConn, gettrn)
					End If
				Else
					' A component marked "D" with no stored row writes nothing. So does one whose
					' agregar is False, which ActualizarProductosCalculos passes for non-requested
					' root lists.
					If ProductoCalculo.EstadoFila <> "D" AndAlso agregar Then
						' No stored row for this list and company: a new row, not the id of the last one written.
						.id = 0
						.Insert(getConn, gettrn)
						' cambiado hace que la actualizacion sea mas rapida pero deja desactualizada la _componentesLeidos
						' si hubiera que actualizar de nuevo el mismo producto.
						If _componentesLeidos IsNot Nothing Then
							' Recording the inserted row lets a later write of the same product,
							' company, type and list in this run find it in memory instead of
							' inserting again.
							_componentesLeidos.Add(ProductoCalculo.Clone())
						End If
					End If
				End If
			Else

				' One schedule row per company and list. It copies the component's values and sets
				' fechahora_actualizar to fechaProgramada;
				' BuscarProductosCalculoProgramacionAActualizar later applies the rows due by
				' today.
				Dim ProdCalcProg As New producto_calculo_programacion
				With ProdCalcProg
					.importe = ProductoCalculo.importe
					.texto = ProductoCalculo.texto
					.fechahora = If(fechaHoraActual <> Nothing, fechaHoraActual, ClsMain.FechaHora)
					.fechahora_actualizar = fechaProgramada
					.define_precio = ProductoCalculo.define_precio
					.tipo_producto_calculo_id = ProductoCalculo.tipo_producto_calculo_id
					.producto_id = ProductoCalculo.producto_id
					.empresa_id = Empresa.id
					.moneda_id = ProductoCalculo.moneda_id
					.proveedor_id = ProductoCalculo.proveedor_id
					.lista_precio_id = listaPrecioId
					.adicionales = ProductoCalculo.adicionales
					.Insert(getConn, gettrn)
				End With

			End If

		End With

	End Sub

	''' <summary>
	''' Set by ActualizarProductosCalculos for the product being written and read by
	''' BuscarComponenteExistente. They keep the last product's data until the next call.
	''' </summary>
	Private _componentesLeidos As List(Of producto_calculo)
	Private _listasLeidas As List(Of Integer)
	Private _tiposTodasLasListas As List(Of Integer)

	Private Function BuscarComponenteExistente(ByVal pc As producto_calculo) As producto_calculo

		' Session-company components with a list above 0, whose product was read, and whose list
		' is in the read chain or whose type belongs to all lists, are matched in memory by
		' product, company, type and list, and by currency unless the component's currency is 0.
		' Everything else is asked of the database through Existe.
		If _componentesLeidos IsNot Nothing AndAlso _listasLeidas IsNot Nothing AndAlso pc.lista_precio_id > 0 AndAlso pc.empresa_id = ClsVariablesSesion.Instancia.Empresa.id AndAlso _componentesLeidos.Exists(Function(x) x.producto_id = pc.producto_id) AndAlso _
			(_listasLeidas.Contains(pc.lista_precio_id) OrElse (_tiposTodasLasListas IsNot Nothing AndAlso _tiposTodasLasListas.Contains(pc.tipo_producto_calculo_id))) Then
			' Returns Nothing when no cached row matches, which ActualizarProductoCalculo treats
			' as an insert.
			Return _componentesLeidos.Find(Function(x) x.producto_id = pc.producto_id AndAlso x.empresa_id = pc.empresa_id AndAlso x.tipo_producto_calculo_id = pc.tipo_producto_calculo_id AndAlso x.lista_precio_id = pc.lista_precio_id AndAlso (pc.moneda_id = 0 OrElse x.moneda_id = pc.moneda_id))
		Else
			Return pc.Existe()
		End If

	End Function

	''' <summary>
	''' Persiste los descuentos modificadas en los productos 
	''' </summary>
	''' <remarks></remarks>
	Private Sub ActualizarProductosPromociones(ByVal Prod As producto, ByVal fechaHora As Date)

		' Stored lines are read for the product in the session company.
		Dim lstPromoBase As New List(Of promocion_linea)

		lstPromoBase = promocion_linea.FillListByProductoEmpresaSesion(Prod.id, getConn)

		' Writes when any line is new or its discount differs from the stored one.
		If Prod.lst_Promocion_linea.Exists(Function(pl) Not lstPromoBase.Exists(Function(b) b.id = pl.id AndAlso b.descuento = pl.descuento)) Then

			For Each pl As promocion_linea In Prod.lst_Promocion_linea
				pl.InsertUpdate(getConn, gettrn)
			Next

		End If

	End Sub

	''' <summary>
	''' Updates price and utility on the product's stock rows, if it has any.
	''' </summary>
	Public Sub ActualizarProductosStock(ByVal Prod As producto, ByVal fechaHora As Date)

		Dim lstProdStk As New List(Of producto_stk)
		lstProdStk = producto_stk.FillListToActualizarPrecio(0, "", getConn, Prod.id)

		If lstProdStk.Count > 0 Then
			' Both values come from the product's in-memory components, called with list 0.
			producto_stk.UpdatePrecioUtilidad(lstProdStk, Prod.ObtenerPrecioVta(Prod.lstProductoCalculo, False, 0, 0), Prod.ObtenerUtilidad(Prod.lstProductoCalculo, True, Nothing, 0, 0), getConn, gettrn)
		End If

	End Sub

	''' <summary>
	''' Si al actualizar el precio, se observa que no hay cambios
	''' significa que no tiene cambios en los componentes del precio
	''' </summary>
	''' <param name="lstProdCalculo"></param>
	''' <param name="lstProdCalculoActual"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function TieneCambiosEnComponentes(ByVal lstProdCalculo As List(Of producto_calculo), ByVal lstProdCalculoActual As List(Of producto_calculo)) As Boolean

		' Se produce cuando solo se modifica la fecha de actualizacion sin modificar el valor

		For Each pcal In lstProdCalculo
			' Pairs in-memory and stored components by id. For example, stored importe 100 and
			' in-memory 100 but currency 2 against 1 gives True.
			Dim pcalActual As producto_calculo = lstProdCalculoActual.Find(Function(x) x.id = pcal.id)
			If pcalActual IsNot Nothing Then
				If pcal.importe <> pcalActual.importe Then
					Return True
				End If
				If pcal.vTipoIvaAdic <> pcalActual.vTipoIvaAdic Then
					Return True
				End If
				If pcal.moneda_id <> pcalActual.moneda_id Then
					Return True
				End If
				If pcal.texto <> pcalActual.texto Then
					Return True
				End If
			Else
				' An in-memory component with no stored row of the same id, such as a new one with
				' id 0, counts as a change.
				Return True
			End If


		Next
		' Stored components absent from memory do not count, and an empty in-memory list gives
		' False.
		Return False
	End Function

	''' <summary>
	''' Applies the chosen scheduled rows now, inside one transaction. Any exception rolls
	''' everything back, shows the message and returns False; otherwise it commits and returns True.
	''' </summary>
	Public Function ActualizarProductoCalculoProgramacion(ByVal lstProdCalculoProg As List(Of producto_calculo_programacion)) As Boolean

		ActualizarProductoCalculoProgramacion = False

		IniciarTrn()

		Try
			For Each prodCalcProg In lstProdCalculoProg

				' The row kept in lstProductoCalculoProgramacion supplies the values; the passed
				' row supplies only its id and list.
				Dim ProdCalcUpd = lstProductoCalculoProgramacion.Find(Function(x) x.id = prodCalcProg.id)

				If ProdCalcUpd IsNot Nothing Then

					Dim Prod As New producto()
					' The product is reloaded, so its components reflect the stored state rather
					' than what a grid shows.
					Prod.FillByproducto(ProdCalcUpd.producto_id, ClsVariablesSesion.Instancia.getConn)

					' Takes the first component of the scheduled type across every list the
					' product loaded. If there is none, a new one is added.
					Dim pc As producto_calculo = Prod.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = ProdCalcUpd.tipo_producto_calculo_id)
					If pc Is Nothing Then
						pc = New modEntities.producto_calculo
						pc.producto_id = Prod.id
						pc.tipo_producto_calculo_id = ProdCalcUpd.tipo_producto_calculo_id
						Prod.lstProductoCalculo.Add(pc)
					End If

					pc.importe = ProdCalcUpd.importe
					pc.texto = ProdCalcUpd.texto
					pc.define_precio = ProdCalcUpd.define_precio
					pc.empresa_id = ProdCalcUpd.empresa_id
					pc.moneda_id = ProdCalcUpd.moneda_id
					pc.proveedor_id = ProdCalcUpd.proveedor_id
					pc.lista_precio_id = prodCalcProg.lista_precio_id
					pc.adicionales = ProdCalcUpd.adicionales
					' Uses the default forzarAct False, so if the scheduled values already match,
					' nothing is written, but the row is still marked done below.
					ActualizarProductosCalculos(Prod, ClsVariablesSesion.Instancia.FechaHora, ProdCalcUpd.lista_precio_id)
					' Marking happens in the same transaction as the price write, so a rollback
					' leaves the row pending.
					ProdCalcUpd.actualizado = True
					ProdCalcUpd.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)

				End If

			Next

			gettrn.Commit()
			Return True

		Catch ex As Exception
			gettrn.Rollback()
			MessageBox.Show("Ha ocurrido un error al intentar actualizar los datos." & vbNewLine & vbNewLine & ex.Message)
		End Try

	End Function


	''' <summary>
	''' Changes type, date and amount of one scheduled row, inside a transaction. A row not in
	''' lstProductoCalculoProgramacion returns False.
	''' </summary>
	Public Function ModificarProductoCalculoProgramacion(ByVal pcpId As Integer, ByVal tipoProdCalculoId As Integer, ByVal fechaProg As Date, ByVal importe As Decimal) As Boolean

		ModificarProductoCalculoProgramacion = False

		IniciarTrn()

		Try

			Dim pcp = lstProductoCalculoProgramacion.Find(Function(x) x.id = pcpId)

			If pcp IsNot Nothing Then
				' A type id missing from lstTipoProductoCalculo makes Find return Nothing; reading
				' .id then throws and the catch rolls back.
				pcp.tipo_producto_calculo_id = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.id = tipoProdCalculoId).id
				pcp.fechahora_actualizar = fechaProg
				pcp.importe = importe

				pcp.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
				gettrn.Commit()

				Return True
			End If

		Catch ex As Exception
			gettrn.Rollback()
			MessageBox.Show("Ha ocurrido un error al intentar actualizar los datos." & vbNewLine & vbNewLine & ex.Message)
		End Try

	End Function

	''' <summary>
	''' Deletes the chosen scheduled rows in one transaction; ids not in
	''' lstProductoCalculoProgramacion are skipped. A failure on any row rolls back every delete and
	''' returns False.
	''' </summary>
	Public Function EliminarProductoCalculoProgramacion(ByVal lstProdCalculoProg As List(Of producto_calculo_programacion)) As Boolean

		EliminarProductoCalculoProgramacion = False

		IniciarTrn()

		Try
			For Each prodCalcProg In lstProdCalculoProg
				Dim pcp = lstProductoCalculoProgramacion.Find(Function(x) x.id = prodCalcProg.id)
				If pcp IsNot Nothing Then
					pcp.Delete(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
				End If
			Next

			gettrn.Commit()
			Return True

		Catch ex As Exception
			gettrn.Rollback()
			MessageBox.Show("Ha ocurrido un error al intentar eliminar los datos." & vbNewLine & vbNewLine & ex.Message)
		End Try

	End Function

	''' <summary>
	''' Persiste los Precios Programados en los productos 
	''' </summary>
	''' <remarks></remarks>
	Public Sub ActualizarProductosCalculoProgramacion(ByRef strErrores As String)

		' Writes the start time to the console, then applies every pending scheduled row due by
		' today.
		Dim fechaHora As Date = ClsVariablesSesion.Instancia.FechaHora

		Console.WriteLine(String.Format("Inicio: {0}", fechaHora))
		Console.WriteLine("")

		BuscarProductosCalculoProgramacionAActualizar()

	End Sub

	Private Sub BuscarProductosCalculoProgramacionAActualizar()
		' Cuando se busquen los precios, se busca el id, la fecha y si no esta actualizado
		Dim EstadoActualizacion As String = "PENDIENTE"
		Dim fechaDeProg As Date     ' la pasamos vacia para traer TODOS los pendientes sin restriccion de fecha
		Dim fechaHasta As Date = ClsVariablesSesion.Instancia.FechaHoy
		' Busco los precios PENDIENTES a ACTUALIZAR hasta la fecha de hoy.
		Dim lstpcp As New List(Of producto_calculo_programacion)
		' Pending rows with a schedule date up to today; the default start date puts no lower
		' bound on them.
		lstpcp = producto_calculo_programacion.FillListByFilter(ClsVariablesSesion.Instancia.getConn, fechaDeProg, fechaHasta, EstadoActualizacion)

		If lstpcp.Any Then
			For Each pcp In lstpcp
				' Each row reloads its product, so rows for the same product are handled one at a
				' time against what is stored.
				Dim Prod As New producto()
				Prod.FillByproducto(pcp.producto_id, ClsVariablesSesion.Instancia.getConn)
				' As after a search, the product holds only the components of the scheduled row's list.
				Prod.lstProductoCalculo = FiltrarComponentesDeLista(Prod.lstProductoCalculo, pcp.lista_precio_id)
				' Same find-or-create step as ActualizarProductoCalculoProgramacion, but only
				' among this list's components and provider codes.
				Dim pc As producto_calculo = Prod.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = pcp.tipo_producto_calculo_id)
				If pc Is Nothing Then
					pc = New modEntities.producto_calculo
					pc.producto_id = Prod.id
					pc.tipo_producto_calculo_id = pcp.tipo_producto_calculo_id
					Prod.lstProductoCalculo.Add(pc)
				End If
				pc.importe = pcp.importe
				pc.texto = pcp.texto
				pc.define_precio = pcp.define_precio
				pc.empresa_id = pcp.empresa_id
				pc.moneda_id = pcp.moneda_id
				pc.proveedor_id = pcp.proveedor_id
				pc.lista_precio_id = pcp.lista_precio_id
				pc.adicionales = pcp.adicionales
				' The row's company is passed, so it is written for that company unless the
				' same-price-for-all-companies parameter widens it.
				ActualizarProductosCalculos(Prod, ClsVariablesSesion.Instancia.FechaHora, pcp.lista_precio_id, , , , pcp.empresa_id)
				' The row is marked as applied even when ActualizarProductosCalculos found nothing
				' to change.
				pcp.actualizado = True
				pcp.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
			Next
		End If

	End Sub

	''' <summary>
	''' table points to the DataTable of the grid last passed to a source method. listaTablas keeps
	''' one table per grid Name, so each grid keeps its own columns. CrearColumnasFijas and
	''' ColumnasCalculos write to table, so they only work after it has been selected.
	''' </summary>
	Private table As New Data.DataTable
	Private listaTablas As New List(Of Data.DataTable)

	''' <summary>
	''' Fills the grid's table with one row per product. listProdAux replaces lstProducto when
	''' given. Each grid name must be used with only one of the two source methods, since their
	''' column sets differ.
	''' </summary>
	Public Function ProductoCalculosSource(ByRef grilla As DataGridView, ByVal fechaActualizacion As Date?, ByVal idListaPrecio As Integer, ByVal Anterior As Boolean, Optional ByVal pendiente As Boolean = False, Optional ByVal listProdAux As List(Of modEntities.producto) = Nothing) As Data.DataTable

		Dim lstP As New List(Of modEntities.producto)
		If listProdAux IsNot Nothing Then
			lstP = listProdAux
		Else
			lstP = lstProducto
		End If

		Dim nombreGrilla As String = grilla.Name
		table = listaTablas.Find(Function(x) x.TableName = nombreGrilla)
		If table Is Nothing Then
			table = New Data.DataTable
			table.TableName = nombreGrilla
			listaTablas.Add(table)
		End If

		' Fixed columns are created once per table. Calculation columns added by ColumnasCalculos
		' stay across later calls.
		If table.Columns.Count = 0 Then
			CrearColumnasFijas()
		End If

		' Rows are cleared but columns kept, so the grid's column layout survives a new search.
		table.Rows.Clear()
		' Promotion columns are hidden before the new rows are built.
		QuitarColumnasPromocion(grilla)

		Dim row As Data.DataRow

		Dim FormMsg As New System.Windows.Forms.Form
		Dim PBar As New ProgressBar
		Dim lblProcess As New Label
		FormMsg = FuncUtiles.FormularioProgreso(PBar, lblProcess)
		PBar.Maximum = lstP.Count
		FormMsg.Show()

		Dim PropiedadesProdUsa As String = cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO

		' Suspends notifications and index upkeep while adding rows. The Finally restores them and
		' closes the progress form even if a product throws.
		table.BeginLoadData()
		Try
			For Each Prod As producto In lstP

				row = table.NewRow

				row("cod_bar") = Prod.cod_bar
				row("cod_bar_proveedor") = Prod.vCodBarProveedores
				row("descripcion") = Prod.descripcion
				row("StringRubro") = Prod.StringRubro
				row("v_Marca") = Prod.v_Marca
				row("vGrupo") = Prod.vLstGrupo
				' Placeholders; ColumnasCalculos overwrites both price columns for every row.
				row("vPrecioActual") = 0
				row("v_FechaUltimaActu") = Prod.v_FechaUltimaActu
				row("vPrecioModificado") = 0
				row("producto_id") = Prod.id
				row("marca_id") = Prod.marca_id
				row("rubro_id") = Prod.rubro_id
				row("grupo_id") = Prod.vGrupoComponenteCosto.id
				row("v_EsPrecioCalculado") = Prod.v_EsPrecioCalculado(idListaPrecio)

				If PropiedadesProdUsa Then
					row("v_Propiedades") = Prod.v_Propiedades
				End If

				' Also adds any missing calculation columns to the table and the grid before the
				' row is added.
				ColumnasCalculos(grilla, row, Prod, idListaPrecio)

				table.Rows.Add(row)
				PBar.Value += 1
				' Repaints every 25 products and at the end. For example, 60 products update the
				' label at 25, 50 and 60.
				If (PBar.Value Mod 25 = 0 OrElse PBar.Value = PBar.Maximum) Then
					lblProcess.Text = "Cargando Productos: " & PBar.Value & " de " & PBar.Maximum
					Application.DoEvents()
				End If

			Next
		Finally
			table.EndLoadData()
			FormMsg.Close()
		End Try

		Return table

	End Function

	''' <summary>
	''' Column names must match the keys the source method writes and the DataPropertyName of the
	''' grid columns.
	''' </summary>
	Private Sub CrearColumnasFijas()

		table.Columns.Add("cod_bar", GetType(String))
		table.Columns.Add("cod_bar_proveedor", GetType(String))

		table.Columns.Add("descripcion", GetType(String))
		table.Columns.Add("StringRubro", GetType(String))
		table.Columns.Add("v_Marca", GetType(String))
		table.Columns.Add("vGrupo", GetType(String))

		table.Columns.Add("vPrecioActual", GetType(Decimal))
		table.Columns.Add("v_FechaUltimaActu", GetType(Date))
		table.Columns.Add("vPrecioModificado", GetType(Decimal))
		table.Columns.Add("v_EsPrecioCalculado", GetType(Boolean))

		' Uses the same parameter as the row write in ProductoCalculosSource, so the column exists
		' exactly when it is filled.
		If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
			table.Columns.Add("v_Propiedades", GetType(String))
		End If

		table.Columns.Add("producto_id", GetType(Integer))
		table.Columns.Add("grupo_id", GetType(Integer))
		table.Columns.Add("marca_id", GetType(String))
		table.Columns.Add("rubro_id", GetType(String))
	End Sub

	''' <summary>
	''' Gives matching columns display positions 0, 1, 2 in this order. A name with no matching
	''' column is skipped without using a position. The remaining columns keep whatever positions
	''' follow.
	''' </summary>
	Public Sub OrdenarColumnas(ByVal grilla As DataGridView)

		Dim i As Integer = 0
		'Desplazo las columanas por orden deseado.

		UbicarSiExiste(grilla, "cod_bar", i)
		UbicarSiExiste(grilla, "cod_bar_proveedor", i)

		UbicarSiExiste(grilla, "descripcion", i)

		UbicarSiExiste(grilla, "v_Marca", i)
		UbicarSiExiste(grilla, "vGrupo", i)

		' Calculation grid columns are named "colCalculo_" plus this name, so UbicarSiExiste finds
		' them by substring.
		For Each tpm In modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.OrderBy(Function(tpc) tpc.orden).ToList
			UbicarSiExiste(grilla, tpm.vDescripcionCompletaColumna, i)
		Next

		UbicarSiExiste(grilla, "vPrecioActual", i)
		UbicarSiExiste(grilla, "vPrecioModificado", i)
		' These prefixes match per-promotion columns by substring; only the one with the highest
		' display position is moved.
		UbicarSiExiste(grilla, "colPromoPA_", i)
		UbicarSiExiste(grilla, "colPromoPM_", i)
		UbicarSiExiste(grilla, "v_FechaUltimaActu", i)

	End Sub

	Private Sub UbicarSiExiste(ByVal grilla As DataGridView, ByVal NombreCol As String, ByRef Orden As Integer)
		' A column with exactly this name is preferred; otherwise names match by substring. Only the
		' matching column with the highest DisplayIndex is moved. Orden advances only when a column
		' was moved.
		Dim col = (From c As DataGridViewColumn In grilla.Columns Where If(grilla.Columns.Contains(NombreCol), c.Name = NombreCol, c.Name.Contains(NombreCol)) Order By c.DisplayIndex Descending)
		If col.Count > 0 Then
			Dim colAux = col.First

			colAux.DisplayIndex = Orden
			Orden += 1
		End If
	End Sub


	''' <summary>
	''' Columns stay in the grid and bound; they are only hidden.
	''' </summary>
	Public Sub QuitarColumnasPromocion(ByRef grilla As DataGridView)
		For Each col As DataGridViewColumn In grilla.Columns
			If col.Name.Contains("colPromoPA_") Then
				col.Visible = False
			End If
			If col.Name.Contains("colPromoPM_") Then
				col.Visible = False
			End If
		Next
	End Sub

	''' <summary>
	''' Crea cabeceras en la grilla de productos para ver los claculos.
	''' </summary>
	''' <param name="grilla"></param>
	''' <remarks></remarks>
	Public Sub ColumnasCalculos(ByRef grilla As DataGridView, ByRef r As Data.DataRow, ByVal Prod As producto, ByVal idListaPrecio As Integer)

		' Price-sale components are excluded; the rest are shown in their type order.
		For Each ProdCal As producto_calculo In Prod.lstProductoCalculo.Where(Function(pcal) pcal.Tipo_producto_calculo.tipo <> "PRECIO VENTA").OrderBy(Function(pcal) pcal.Tipo_producto_calculo.orden).ToList

			Dim colName As String = ProdCal.Tipo_producto_calculo.vDescripcionCompletaColumna

			' A calculation type gets a table column "vCalculo_" plus its name and a grid column
			' "colCalculo_" plus its name, bound by DataPropertyName. Both are created only the
			' first time the type is seen.
			If Not table.Columns.Contains("vCalculo_" & colName) Then

				table.Columns.Add("vCalculo_" & colName, GetType(String))

				Dim newC As New DataGridViewColumn
				newC.DataPropertyName = "vCalculo_" & colName
				newC.Name = "colCalculo_" & colName
				newC.HeaderText = ProdCal.Tipo_producto_calculo.vDescripcionCompleta
				' The grid must already have at least two columns; the second one's cell template
				' is reused.
				newC.CellTemplate = grilla.Columns(1).CellTemplate
				newC.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
				newC.DefaultCellStyle = grilla.DefaultCellStyle.Clone()

				With newC
					.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 11.25, FontStyle.Regular)
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
					.SortMode = DataGridViewColumnSortMode.Automatic

					' Inserted before the last existing column, which therefore stays at the end.
					grilla.Columns.Insert(grilla.Columns.Count - 1, newC)
				End With

			End If

			' Set on every row, so a column hidden earlier shows again once a product has that
			' component.
			grilla.Columns("colCalculo_" & colName).Visible = True

			' Costo bruto and amount-type components show as currency in the current culture. Text
			' components show their text unchanged, since a numeric format has no effect on a
			' string. The rest show vImporte as a number.
			If ProdCal.Tipo_producto_calculo.tipo.ToLower = "costo bruto" Then
				r("vCalculo_" & colName) = String.Format("{0:c}", ProdCal.importe)
			Else
				If ProdCal.Tipo_producto_calculo.formacalculo.ToLower = "importe" Then
					r("vCalculo_" & colName) = String.Format("{0:c}", ProdCal.importe)
				Else
					If ProdCal.Tipo_producto_calculo.formacalculo.ToLower = "Texto".ToLower Then
						r("vCalculo_" & colName) = String.Format("{0:n}", ProdCal.texto)
					Else
						r("vCalculo_" & colName) = String.Format("{0:n}", ProdCal.vImporte)
					End If
				End If
			End If

		Next

		' Any bonus-type component adds a "Costo Neto" column, with the gross cost
		' ObtenerCostoBruto computes from all the product's components.
		If Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.Contains("BONIF")) IsNot Nothing Then

			If Not table.Columns.Contains("vCalculo_costoBrutoBonif") Then

				table.Columns.Add("vCalculo_costoBrutoBonif", GetType(String))

				Dim newC As New DataGridViewColumn
				newC.DataPropertyName = "vCalculo_costoBrutoBonif"
				newC.Name = "vCalculo_costoBrutoBonif"
				newC.HeaderText = "Costo Neto"
				newC.CellTemplate = grilla.Columns(1).CellTemplate
				newC.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
				newC.DefaultCellStyle = grilla.DefaultCellStyle.Clone()

				With newC
					.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 11.25, FontStyle.Regular)
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
					.SortMode = DataGridViewColumnSortMode.Automatic

					grilla.Columns.Insert(grilla.Columns.Count - 1, newC)
				End With
			End If

			grilla.Columns("vCalculo_costoBrutoBonif").Visible = True

			r("vCalculo_costoBrutoBonif") = String.Format("{0:c}", Prod.ObtenerCostoBruto(Prod.lstProductoCalculo, False, 0, Nothing, 0, 0))
		End If
		' The snapshot price as read, or the product's current price when there is none.
		r("vPrecioActual") = PrecioVtaEnBase(Prod, idListaPrecio)
		Dim listap As lista_precio
		listap = modEntities.ClsEnumerados.Instancia.lstListaPrecioActivas.Find(Function(x) x.id = idListaPrecio)
		' For a list that depends on another, the product's components are replaced with a copy of
		' its cached set across every list. This way the price below can use the base list's
		' components. With no cache entry the component list becomes Nothing.
		If listap IsNot Nothing AndAlso listap.lista_precio_depende_id <> 0 Then
			Dim lstComponentesListaBase As List(Of modEntities.producto_calculo) = Nothing
			If _dicProductoCalculoPorProducto IsNot Nothing AndAlso _dicProductoCalculoPorProducto.TryGetValue(Prod.id, lstComponentesListaBase) Then
				Prod.lstProductoCalculo = New List(Of producto_calculo)(lstComponentesListaBase)
			Else
				Prod.lstProductoCalculo = Nothing
			End If
		End If

		' Price from the components as they are now, edits included.
		r("vPrecioModificado") = Prod.ObtenerPrecioVta(Prod.lstProductoCalculo, False, 0, idListaPrecio)

	End Sub

	''' <summary>
	''' Builds an unbound grid describing the import layout: a cod_bar column, one column per
	''' calculation type in type order, then one per customer-category promotion.
	''' </summary>
	Public Function ArmarGrillaFormatos(ByVal celdatemplate As DataGridViewCell) As DataGridView

		Dim g As New DataGridView
		Dim gc As DataGridViewColumn

		gc = New DataGridViewColumn
		gc.DataPropertyName = "cod_bar"
		gc.Name = "cod_bar"
		gc.HeaderText = "cod_bar"
		gc.SortMode = DataGridViewColumnSortMode.Automatic
		gc.CellTemplate = celdatemplate
		Dim ind As Integer = g.Columns.Count
		g.Columns.Insert(ind, gc)

		Dim lstPCal As New List(Of tipo_producto_calculo)
		lstPCal = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo

		For Each pc As tipo_producto_calculo In lstPCal.OrderBy(Function(t) t.orden)
			gc = New DataGridViewColumn
			gc.DataPropertyName = pc.tipo & "-" & pc.formacalculo
			gc.Name = pc.descripcion & "_" & pc.id
			' Spaces become underscores and dots are removed. For the descriptions ImportarExcel
			' looks up this gives exactly the names ControlarColumnas requires: "Costo Br." gives
			' "Costo_Br", "Flete %" gives "Flete_%", and promotion "Precio Mayorista" plus " (%)"
			' gives "Precio_Mayorista_(%)".
			gc.HeaderText = pc.descripcion.Replace(" ", "_").Replace(".", "")
			gc.SortMode = DataGridViewColumnSortMode.Automatic
			gc.CellTemplate = celdatemplate
			ind = g.Columns.Count
			g.Columns.Insert(ind, gc)
		Next
		' First requires at least one calculation type in lstTipoProductoCalculo.
		Dim Nextorden As Integer = (From t As tipo_producto_calculo In lstPCal Order By t.orden Descending Select t).First.orden + 1
		Dim lstPromo As New List(Of promocion)
		lstPromo = CargarListaPromocionCategoria()
		For Each p As promocion In lstPromo
			gc = New DataGridViewColumn
			gc.DataPropertyName = p.descripcion & "-PORCENTAJE"
			gc.Name = "Bonif." & p.descripcion & "_" & p.id
			gc.HeaderText = (p.descripcion & " (%)").Replace(" ", "_").Replace(".", "")
			gc.SortMode = DataGridViewColumnSortMode.Automatic
			gc.CellTemplate = celdatemplate
			ind = g.Columns.Count
			g.Columns.Insert(ind, gc)
			Nextorden += 1
		Next

		Return g

	End Function

	''' <summary>
	''' Carga los precios mediante una planilla de excel que tiene los datos necesarios para crear esta informacion
	''' </summary>
	''' <remarks></remarks>
	Public Sub ImportarExcel(ByVal T As System.Data.DataTable)

		' Validates the sheet's columns, then replaces lstProducto with the products named in it.
		' Each non-empty cell is turned into a component or promotion line on the product; nothing
		' is persisted here.
		Dim strCodBar As String = ""
		Dim Error_ As String = ""

		Error_ = ControlarColumnas(T)
		If Error_.Length = 0 Then

			' Earlier search results are discarded before the first row is read.
			lstProducto.Clear()

			For Each row As Data.DataRow In T.Rows

				strCodBar = row("cod_bar")

				Dim p As New producto
				' The code is looked up with a zero in front; for example, 779123 is searched as
				' 0779123.
				p.FillproductoByCodBar("0" & strCodBar, ClsVariablesSesion.Instancia.getConn)

				' Rows before this one stay in lstProducto when the exception leaves the loop.
				If p.id = 0 Then
					Throw New Exception("No se encontró el producto con el codigo de barra " & strCodBar & ". Por favor corregir para poder procesar.")
				End If

				' An empty cell leaves that component as it is; a filled one is converted to
				' Decimal, so a non-numeric value throws.
				If Not row.IsNull("Costo_Br") Then
					NuevoComponentePrecio(p, "Costo Br.", row("Costo_Br"), True)
				End If
				If Not row.IsNull("Bonif_1") Then
					NuevoComponentePrecio(p, "Bonif. 1", row("Bonif_1"), True)
				End If
				If Not row.IsNull("Bonif_2") Then
					NuevoComponentePrecio(p, "Bonif. 2", row("Bonif_2"), True)
				End If
				If Not row.IsNull("Bonif_3") Then
					NuevoComponentePrecio(p, "Bonif. 3", row("Bonif_3"), True)
				End If
				If Not row.IsNull("Bonif_4") Then
					NuevoComponentePrecio(p, "Bonif. 4", row("Bonif_4"), True)
				End If
				If Not row.IsNull("Iva") Then
					NuevoComponentePrecio(p, "Iva", row("Iva"), True)
				End If
				If Not row.IsNull("Flete_%") Then
					NuevoComponentePrecio(p, "Flete %", row("Flete_%"), True)
				End If
				If Not row.IsNull("Flete_$") Then
					NuevoComponentePrecio(p, "Flete $", row("Flete_$"), True)
				End If
				If Not row.IsNull("Costo_Finan_%") Then
					NuevoComponentePrecio(p, "Costo Finan. %", row("Costo_Finan_%"), True)
				End If
				If Not row.IsNull("Utilidad") Then
					NuevoComponentePrecio(p, "Utilidad", row("Utilidad"), True)
				End If
				' The wholesale price goes in as a percentage promotion line, not a calculation
				' component.
				If Not row.IsNull("Precio_Mayorista_(%)") Then
					NuevoComponentePrecio(p, "Precio Mayorista", row("Precio_Mayorista_(%)"), False)
				End If

				lstProducto.Add(p)

			Next

		Else
			Throw New Exception("Error en el formato Excel. Falta la columna " & Error_ & ". Por favor corregir para poder procesar.")
		End If

	End Sub

	''' <summary>
	''' With fijar, each selected product, with its group, gets a price-sale component holding its
	''' current computed price and marked as the one defining the price. Without fijar, utility
	''' becomes the defining component, recomputed from the current price when that price was fixed.
	''' Both write with forzarAct.
	''' </summary>
	Friend Sub FijarPrecioVenta(ByVal filas As DataGridViewSelectedRowCollection, ByVal idListaPrecio As Integer, ByVal fijar As Boolean, Optional ByVal programarAct As Boolean = False, Optional ByVal fechaProgramada As Date = Nothing)

		Dim FormMsg As New System.Windows.Forms.Form
		Dim PBar As New ProgressBar
		Dim lblProcess As New Label
		FormMsg = FuncUtiles.FormularioProgreso(PBar, lblProcess)
		PBar.Maximum = filas.Count
		FormMsg.Show()

		Dim lstProductos As New List(Of producto)

		If fijar Then

			For Each row As DataGridViewRow In filas
				Dim lstProductosActMasGrup As New List(Of producto)
				' Same precondition: each selected row's producto_id must be in lstProducto.
				Producto = (From pr In lstProducto Where pr.id = row.Cells("producto_id").Value).First

				lstProductosActMasGrup.Add(Producto)
				lstProductos.Add(Producto)

				Dim fechaHora As Date = ClsMain.FechaHora

				Dim lstEmpresa As New List(Of modEntities.empresa)
				If parametro.GetValor("MANEJA MISMO PRECIO TODAS EMPRESAS", "0", "Si el cliente a la hora de actualizar el precio actualiza para todas la empresas") Then
					lstEmpresa = modEntities.ClsEnumerados.Instancia.Empresas
				Else
					lstEmpresa.Add(ClsVariablesSesion.Instancia.Empresa)
				End If

				If Producto.vGrupoComponenteCosto.id > 0 Then 'si es un producto del grupo
					' Only component types the group declares updatable, and that this product
					' has, are passed on to the group update.
					Producto.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar = (From x In Producto.lstProductoCalculo Where Producto.vGrupoComponenteCosto.vlstComponentesGrupoActualizables.Exists(Function(y) y = x.Tipo_producto_calculo.tipo) Select x.Tipo_producto_calculo).ToList()
					Dim lstProdGrup As List(Of modEntities.producto) = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Producto, lstProductos, True)
					If lstProdGrup.Any() Then
						lstProductosActMasGrup.AddRange(lstProdGrup)
						lstProductos.AddRange(lstProdGrup)
					End If
				End If

				For Each p In lstProductosActMasGrup
					p.listaPrecioId = idListaPrecio
					' A product whose price is already fixed on this list, not calculated and with
					' a defining component, is left alone.
					If Not p.v_EsPrecioCalculado(idListaPrecio) AndAlso p.lstProductoCalculo.Exists(Function(x) x.define_precio AndAlso x.lista_precio_id = idListaPrecio) Then
						Continue For
					End If
					' Only a stored price-sale component (id above 0) is reused. Otherwise a new
					' one is added with the session company and the product's current computed
					' price.
					Dim pc As modEntities.producto_calculo = p.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "PRECIO VENTA" AndAlso x.lista_precio_id = idListaPrecio)
					If pc IsNot Nothing AndAlso pc.id > 0 Then
						pc.importe = p.ObtenerPrecioVta(p.lstProductoCalculo, False, 0, idListaPrecio)
					Else
						pc = New modEntities.producto_calculo
						pc.fechahora = fechaHora
						pc.lista_precio_id = idListaPrecio
						pc.producto_id = p.id
						pc.empresa_id = modEntities.ClsVariablesSesion.Instancia.Empresa.id
						pc.tipo_producto_calculo_id = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo = "PRECIO VENTA").id
						' Currency of the product's first component, or 1 when it has none.
						pc.moneda_id = If(p.lstProductoCalculo.Any, p.lstProductoCalculo.First.moneda_id, 1)
						pc.importe = p.ObtenerPrecioVta(p.lstProductoCalculo, False, 0, idListaPrecio)
						p.lstProductoCalculo.Add(pc)
					End If
					' Clears every other defining component of the list before marking the
					' price-sale one, so exactly one defines the price.
					For Each pcal In p.lstProductoCalculo.FindAll(Function(x) x.define_precio AndAlso x.lista_precio_id = idListaPrecio)
						pcal.define_precio = False
					Next
					pc.define_precio = True
					' Forced, because a change in define_precio alone is not detected by
					' TieneCambiosEnComponentes.
					ActualizarProductosCalculos(p, fechaHora, idListaPrecio, True, programarAct, fechaProgramada)
				Next
				PBar.Value += 1
				lblProcess.Text = "Cargando Productos: " & PBar.Value & " de " & PBar.Maximum
				Application.DoEvents()
			Next

		Else

			For Each row As DataGridViewRow In filas
				Dim lstProductosActMasGrup As New List(Of producto)
				Producto = (From pr In lstProducto Where pr.id = row.Cells("producto_id").Value).First
				Dim fechaHora As Date = ClsMain.FechaHora

				lstProductosActMasGrup.Add(Producto)
				lstProductos.Add(Producto)

				If Producto.vGrupoComponenteCosto.id > 0 Then 'si es un producto del grupo
					Producto.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar = (From x In Producto.lstProductoCalculo Where Producto.vGrupoComponenteCosto.vlstComponentesGrupoActualizables.Exists(Function(y) y = x.Tipo_producto_calculo.tipo) Select x.Tipo_producto_calculo).ToList()
					Dim lstProdGrup As List(Of modEntities.producto) = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Producto, lstProductos, True)
					If lstProdGrup.Any() Then
						lstProductosActMasGrup.AddRange(lstProdGrup)
						lstProductos.AddRange(lstProdGrup)
					End If
				End If

				For Each p In lstProductosActMasGrup
					p.listaPrecioId = idListaPrecio
					' The utility percentage is recomputed only when the price had been fixed and
					' is above zero; otherwise the stored utility value is kept.
					If p.lstProductoCalculo.Exists(Function(x) x.Tipo_producto_calculo.tipo = "UTILIDAD" AndAlso x.lista_precio_id = idListaPrecio) Then
						If Not p.v_EsPrecioCalculado(idListaPrecio) AndAlso p.vPrecioVta > 0 Then
							Dim v_PrecioVtaActual As Decimal = p.ObtenerPrecioVta(p.lstProductoCalculo, False, 0, idListaPrecio)
							Dim v_costoBrutoNeto As Decimal = p.ObtenerCostoBruto(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
							Dim v_IVA As Decimal
							Dim v_ImpuestosInternos As Decimal
							' With the parameter at "1", IVA and internal taxes enter the cost;
							' otherwise they stay 0.
							If modEntities.parametro.GetValor("FORMULA PRECIO VENTA CON IMPUESTOS", "1", "1=El sistema TIENE en cuenta los impuestos para calcular el precio de venta de un producto. Precio=(Costo+Iva)*Utilidad. 0=No tiene en cuenta. Precio=Costo*Utilidad.") = "1" Then
								v_IVA = p.ObtenerIVA(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
								v_ImpuestosInternos = p.ObtenerSUNTUARIO(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
							End If
							Dim v_flete As Decimal = p.ObtenerFletePorcentaje(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
							Dim v_fleteImp As Decimal = p.ObtenerFleteImporte(p.lstProductoCalculo, True, 0, Nothing, idListaPrecio, 0)
							' Example: price 150, net cost 100 and IVA 21, with no freight, gives
							' cost 121, profit 29 and utility 29 * 100 / 121, about 23.97. Without
							' taxes the cost is 100 and utility 50.
							Dim v_CostoTotal As Decimal = v_costoBrutoNeto + v_IVA + v_ImpuestosInternos + v_fleteImp + v_flete
							Dim v_GananciaImporte As Decimal = (v_PrecioVtaActual - v_CostoTotal)
							Dim v_Ganancia As Decimal
							' A total cost of 0 leaves utility at 0 instead of dividing by zero.
							If v_CostoTotal <> 0 Then
								v_Ganancia = ((v_GananciaImporte * 100) / v_CostoTotal)
							End If
							p.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "UTILIDAD" AndAlso x.lista_precio_id = idListaPrecio).importe = v_Ganancia
						End If
						' Utility becomes the defining component whether or not its value was
						' recomputed.
						p.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "UTILIDAD" AndAlso x.lista_precio_id = idListaPrecio).define_precio = True
					Else
						' No utility on this list: a new defining one is created. Its amount stays
						' at the default unless the price was fixed.
						Dim pc As New modEntities.producto_calculo
						pc.fechahora = fechaHora
						pc.lista_precio_id = idListaPrecio
						pc.producto_id = p.id
						pc.empresa_id = modEntities.ClsVariablesSesion.Instancia.Empresa.id
						pc.tipo_producto_calculo_id = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo = "UTILIDAD").id
						pc.moneda_id = If(p.lstProductoCalculo.Any, p.lstProductoCalculo.First.moneda_id, 1)
						pc.define_precio = True

						If Not p.v_EsPrecioCalculado(idListaPrecio) AndAlso p.vPrecioVta > 0 Then
							Dim v_PrecioVtaActual As Decimal = p.ObtenerPrecioVta(p.lstProductoCalculo, False, 0, idListaPrecio)
							Dim v_costoBrutoNeto As Decimal = p.ObtenerCostoBruto(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
							Dim v_IVA As Decimal
							Dim v_ImpuestosInternos As Decimal
							If modEntities.parametro.GetValor("FORMULA PRECIO VENTA CON IMPUESTOS", "1", "1=El sistema TIENE en cuenta los impuestos para calcular el precio de venta de un producto. Precio=(Costo+Iva)*Utilidad. 0=No tiene en cuenta. Precio=Costo*Utilidad.") = "1" Then
								v_IVA = p.ObtenerIVA(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
								v_ImpuestosInternos = p.ObtenerSUNTUARIO(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
							End If
							Dim v_flete As Decimal = p.ObtenerFletePorcentaje(p.lstProductoCalculo, False, 0, Nothing, idListaPrecio, 0)
							Dim v_fleteImp As Decimal = p.ObtenerFleteImporte(p.lstProductoCalculo, True, 0, Nothing, idListaPrecio, 0)
							Dim v_CostoTotal As Decimal = v_costoBrutoNeto + v_IVA + v_ImpuestosInternos + v_fleteImp + v_flete
							Dim v_GananciaImporte As Decimal = (v_PrecioVtaActual - v_CostoTotal)
							Dim v_Ganancia As Decimal
							If v_CostoTotal <> 0 Then
								v_Ganancia = ((v_GananciaImporte * 100) / v_CostoTotal)
							End If
							pc.importe = v_Ganancia
						End If
						p.lstProductoCalculo.Add(pc)
					End If
					' Price-sale components of the list stop defining the price, leaving utility
					' in charge.
					For Each pcal In p.lstProductoCalculo.FindAll(Function(x) x.define_precio AndAlso x.Tipo_producto_calculo.tipo = "PRECIO VENTA" AndAlso x.lista_precio_id = idListaPrecio)
						pcal.define_precio = False
					Next
					ActualizarProductosCalculos(p, fechaHora, idListaPrecio, True, programarAct, fechaProgramada)
				Next

				PBar.Value += 1
				lblProcess.Text = "Cargando Productos: " & PBar.Value & " de " & PBar.Maximum
				Application.DoEvents()
			Next

		End If
		FormMsg.Close()

	End Sub

	''' <summary>
	''' Crea un nuevo componente de precio (ProductoCalculo / Promocion_linea)
	''' </summary>
	''' <param name="Prod">producto</param>
	''' <param name="tipo">tipo, identificador del componente</param>
	''' <param name="importe">importre</param>
	''' <param name="esProductoCalculo">true=calculo / false=promocion_linea</param>
	''' <remarks></remarks>
	Private Sub NuevoComponentePrecio(ByVal Prod As producto, ByVal tipo As String, ByVal importe As Decimal, ByVal esProductoCalculo As Boolean)

		' Updates the component or promotion line matching the description, or adds a new one
		' marked "N". Currency is set to 1 in both cases.
		Dim tipoCalc As String = tipo

		If esProductoCalculo Then

			Dim pcal As New producto_calculo

			' An existing component of that description keeps its state and gets the new amount,
			' time and currency.
			If Prod.lstProductoCalculo.Count > 0 Then
				If Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.descripcion = tipoCalc) IsNot Nothing Then
					pcal = Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.descripcion = tipoCalc)
					pcal.fechahora = ClsMain.FechaHora
					pcal.importe = importe
					pcal.moneda_id = 1
					Exit Sub
				End If
			End If

			pcal.producto_id = Prod.id
			' The description must exist in lstTipoProductoCalculo; otherwise Find returns Nothing
			' and reading .id throws.
			pcal.tipo_producto_calculo_id = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.descripcion = tipoCalc).id

			pcal.Tipo_producto_calculo = modEntities.ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.descripcion = tipoCalc)
			pcal.fechahora = ClsMain.FechaHora

			pcal.moneda_id = 1
			pcal.EstadoFila = "N"

			pcal.importe = importe

			Prod.lstProductoCalculo.Add(pcal)

		Else

			Dim promoAux As New promocion
			' A customer-category promotion with this description must exist. With Nothing,
			' reading promoAux.id below throws.
			promoAux = CargarListaPromocionCategoria().Find(Function(x) x.descripcion = tipoCalc)
			Dim pl As New promocion_linea

			If Prod.lst_Promocion_linea.Count > 0 Then
				If Prod.lst_Promocion_linea.Find(Function(x) x.promocion_id = promoAux.id) IsNot Nothing Then
					pl = Prod.lst_Promocion_linea.Find(Function(x) x.promocion_id = promoAux.id)
					pl.descuento = importe
					Exit Sub
				End If
			End If

			' A new line is a percentage discount named after the product and the promotion.
			pl.producto_id = Prod.id
			pl.Producto = Prod
			pl.promocion_id = promoAux.id
			pl.descripcion = Prod.descripcion & " - " & tipoCalc
			pl.tipo = "PORCENTAJE"
			pl.descuento = importe
			pl.EstadoFila = "N"
			Prod.lst_Promocion_linea.Add(pl)

		End If

	End Sub

	Private Function ControlarColumnas(ByVal Ta As Data.DataTable) As String

		With Ta

			' The cod_bar column is required. The first missing column name is
			' returned, and "" means every column is present.
			If Not .Columns.Contains("cod_bar") Then
				Return "cod_bar"
			End If
			If Not .Columns.Contains("Costo_Br") Then
				Return "Costo_Br"
			End If
			If Not .Columns.Contains("Bonif_1") Then
				Return "Bonif_1"
			End If
			If Not .Columns.Contains("Bonif_2") Then
				Return "Bonif_2"
			End If
			If Not .Columns.Contains("Bonif_3") Then
				Return "Bonif_3"
			End If
			If Not .Columns.Contains("Bonif_4") Then
				Return "Bonif_4"
			End If
			If Not .Columns.Contains("Iva") Then
				Return "Iva"
			End If
			If Not .Columns.Contains("Flete_%") Then
				Return "Flete_%"
			End If
			If Not .Columns.Contains("Flete_$") Then
				Return "Flete_$"
			End If
			If Not .Columns.Contains("Costo_Finan_%") Then
				Return "Costo_Finan_%"
			End If
			If Not .Columns.Contains("Utilidad") Then
				Return "Utilidad"
			End If

			If Not .Columns.Contains("Precio_Mayorista_(%)") Then
				Return "Precio_Mayorista_(%)"
			End If

			Return ""

		End With

	End Function

	Public Function ProductoCalculoProgramacionSource(ByRef grilla As DataGridView) As Data.DataTable
		Dim lstP As New List(Of producto)

		' La busqueda debe hacerse por el conjunto de ids porque sino la cantidad de consultas que se realizan 
		' se van haciendo excesivas. Se busca por id para evitar perder el estado de fila si fuera por producto_id
		' y se hubiera consultado anteriormente.
		Dim lstprodId As List(Of Integer) = (From pcp In lstProductoCalculoProgramacion Select pcp.producto_id Distinct).Distinct.ToList

		lstP = producto.FillListByIds(lstprodId, ClsVariablesSesion.Instancia.getConn)

		Dim nombreGrilla As String = grilla.Name
		' Shares table and listaTablas with ProductoCalculosSource, so this grid's name must not
		' also be used there.
		table = listaTablas.Find(Function(x) x.TableName = nombreGrilla)
		If table Is Nothing Then
			table = New Data.DataTable
			table.TableName = nombreGrilla
			listaTablas.Add(table)
		End If

		' As with the product grid, fixed columns are created once per table and rows are rebuilt
		' on each call.
		If table.Columns.Count = 0 Then
			CrearColumnasFijasProductoCalculoProgramacion()
		End If
		table.Rows.Clear()

		Dim row As Data.DataRow

		Dim FormMsg As New System.Windows.Forms.Form
		Dim PBar As New ProgressBar
		Dim lblProcess As New Label
		FormMsg = FuncUtiles.FormularioProgreso(PBar, lblProcess)
		PBar.Maximum = lstProductoCalculoProgramacion.Count
		FormMsg.Show()

		For Each PCP In lstProductoCalculoProgramacion

			row = table.NewRow

			row("Actualizado") = PCP.actualizado
			row("fechahora_actualizar") = PCP.fechahora_actualizar
			row("StrCodBar") = PCP.Producto.cod_bar
			row("StrCodBarProveedor") = PCP.Producto.vCodBarProveedores
			row("StrDescripcionProducto") = PCP.Producto.descripcion
			row("StrRubro") = PCP.Producto.StringRubro
			row("StrMarca") = PCP.Producto.v_Marca
			row("vGrupo") = PCP.Producto.vLstGrupo
			row("StrTipoProductoCalculo") = PCP.Tipo_producto_calculo.descripcion

			' Current value is the product's first component of the scheduled type on any list, or
			' 0 when it has none.
			Dim P = PCP.Producto.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = PCP.tipo_producto_calculo_id)
			Dim vPrecioActual As String = ""
			If P IsNot Nothing Then
				vPrecioActual = P.importe
			Else
				vPrecioActual = 0
			End If

			row("ValorActual") = vPrecioActual
			row("ValorActualizar") = PCP.importe
			row("producto_id") = PCP.producto_id
			row("producto_calculo_programacion_id") = PCP.id
			row("marca_id") = PCP.Producto.marca_id
			row("rubro_id") = PCP.Producto.rubro_id
			row("grupo_id") = PCP.Producto.vGrupoComponenteCosto.id
			' Whether the price is calculated is checked for list 0.
			row("vEsPrecioCalculado") = PCP.Producto.v_EsPrecioCalculado(0)

			If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
				row("vPropiedades") = PCP.Producto.v_Propiedades
			End If

			table.Rows.Add(row)
			PBar.Value += 1
			lblProcess.Text = "Cargando Productos: " & PBar.Value & " de " & PBar.Maximum
			Application.DoEvents()

		Next

		FormMsg.Close()

		Return table

	End Function

	''' <summary>
	''' Crear columnas fijas en la tabla para mostrar productos_calculos_programacion
	''' </summary>
	''' <remarks></remarks>
	Private Sub CrearColumnasFijasProductoCalculoProgramacion()

		table.Columns.Add("Actualizado", GetType(Boolean))
		table.Columns.Add("fechahora_actualizar", GetType(String))

		table.Columns.Add("StrCodBar", GetType(String))
		table.Columns.Add("StrCodBarProveedor", GetType(String))
		table.Columns.Add("StrDescripcionProducto", GetType(String))
		table.Columns.Add("StrRubro", GetType(String))
		table.Columns.Add("StrMarca", GetType(String))
		table.Columns.Add("vGrupo", GetType(String))
		table.Columns.Add("StrTipoProductoCalculo", GetType(String))
		table.Columns.Add("ValorActual", GetType(String))
		table.Columns.Add("ValorActualizar", GetType(String))
		table.Columns.Add("vEsPrecioCalculado", GetType(Boolean))

		If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
			table.Columns.Add("vPropiedades", GetType(String))
		End If

		table.Columns.Add("producto_id", GetType(Integer))
		table.Columns.Add("producto_calculo_programacion_id", GetType(Integer))
		table.Columns.Add("grupo_id", GetType(Integer))
		table.Columns.Add("marca_id", GetType(String))
		table.Columns.Add("rubro_id", GetType(String))

	End Sub

	''' <summary>
	''' Regroups scheduled rows so there is one entry per product and schedule date. Each entry
	''' holds that date's rows in lstProductoCalculoProgramacion. For example, a product with rows
	''' on dates A, A and B gives two entries, of two rows and one row.
	''' </summary>
	Public Function getSourceProductoCalculoProgramacion()
		Dim lstP As New List(Of producto)

		Dim lstprodId As List(Of Integer) = (From pcp In lstProductoCalculoProgramacion Select pcp.producto_id Distinct).Distinct.ToList
		lstP = producto.FillListByIds(lstprodId, ClsVariablesSesion.Instancia.getConn)

		' Particiono la lista de productos y de programaciones por dos agrupamientos,
		' en el primer nivel agrupo por producto, en el segundo agrupo el producto por fecha de programacion
		' y creo el resultado final para enviar a la grilla
		lstP = New List(Of producto)
		' The product object comes from the first scheduled row of each date group.
		For Each pgrp In (From p As producto_calculo_programacion In lstProductoCalculoProgramacion Group By p.producto_id Into pGrupoByProd = Group).ToList
			For Each pgFech In (From p As producto_calculo_programacion In pgrp.pGrupoByProd.ToList Group By p.fechahora_actualizar Into pGrupoByFecha = Group).ToList
				Dim p = pgFech.pGrupoByFecha.First().Producto
				p.lstProductoCalculoProgramacion = pgFech.pGrupoByFecha.ToList 'Agrego la lista de programaciones del grupo de fecha 
				lstP.Add(p)
			Next
		Next

		Return producto.getSourceProductoCalculoProgramacion(lstP)
	End Function


	''' <summary>
	''' Tipos de calculo (tipo_producto_calculo.tipo) cuyo importe en el producto difiere del de algun otro producto de su grupo
	''' de componentes de costo. Se comparan los componentes de la lista de precios indicada (todas si es Nothing); el codigo de
	''' proveedor y el precio de venta no cuentan, ya que son propios de cada producto.
	''' </summary>
	Public Shared Function BuscarDiferenciasEnCostoEnGrupoProd(ByVal producto As producto, ByVal lstProdDelGrupo As List(Of producto), ByVal listaPrecio As lista_precio) As List(Of String)
		' Each difference is listed once by tipo. For example, a product with Bonif. 1 at 10, one
		' group member also at 10 and another without it (counted as 0) reports that tipo.
		Dim lstDiferencias As New List(Of String)
		Dim esComponente = Function(pc As producto_calculo) pc.Tipo_producto_calculo.vIdentificador <> "CODIGO PROV" AndAlso pc.Tipo_producto_calculo.tipo <> "PRECIO VENTA" AndAlso
								(listaPrecio Is Nothing OrElse pc.lista_precio_id = listaPrecio.id)
		' Only this product's components drive the check; a type that only another member has is
		' not reported.
		For Each pc In producto.lstProductoCalculo.FindAll(Function(x) esComponente(x))
			For Each otro In lstProdDelGrupo.FindAll(Function(x) x.id <> producto.id)
				' With listaPrecio Nothing, the first matching component of that type on any list
				' is compared.
				Dim pcOtro = otro.lstProductoCalculo.Find(Function(x) esComponente(x) AndAlso x.tipo_producto_calculo_id = pc.tipo_producto_calculo_id)
				Dim importeOtro As Decimal = If(pcOtro Is Nothing, 0D, pcOtro.importe)
				' Differences are reported by tipo text, so two type ids sharing a tipo give one
				' entry.
				If importeOtro <> pc.importe AndAlso Not lstDiferencias.Contains(pc.Tipo_producto_calculo.tipo) Then
					lstDiferencias.Add(pc.Tipo_producto_calculo.tipo)
				End If
			Next
		Next
		Return lstDiferencias
	End Function

End Class
