''' <summary>
''' A product. Its price is built from its components (producto_calculo) in each price list:
''' gross cost, bonifications, IVA, internal tax (SUNTUARIO), freight, financial cost, utility and
''' a fixed sale price. The Obtener... functions compute each part of that price.
''' </summary>
Public Class producto
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    Public Property cod_bar As String = ""
    Public Property cod_bar_proveedor As String = ""
    Public Property rubro_id As Integer
    Public Property marca_id As Integer
    Public Property padre_producto_id As Integer
    ''' <summary>True when its stock is kept as stock items (producto_stk), not as quantities.</summary>
    Public Property es_producto_stk As Boolean

    ''' <summary>Not stored: the price list that vPrecioVta, vCostoBruto, vIva and v_EsPrecioCalculado() use.</summary>
    <NoColumna> Public Property listaPrecioId As Integer

#Region "Navegacion"

    Private _lstProductoCalculo As List(Of producto_calculo)
    ''' <summary>The price components of the session company (and those of no company).</summary>
    Public Property lstProductoCalculo As List(Of producto_calculo)
        Get
            If _lstProductoCalculo Is Nothing Then
                If id > 0 Then
                    _lstProductoCalculo = Listar(Of producto_calculo)("SELECT * FROM producto_calculo WHERE producto_id = @p AND (empresa_id = @e OR empresa_id = 0) ORDER BY lista_precio_id, tipo_producto_calculo_id, id",
                                                                     Nothing, "@p", id, "@e", ClsVariablesSesion.Instancia.Empresa.id)
                Else
                    _lstProductoCalculo = New List(Of producto_calculo)
                End If
            End If
            Return _lstProductoCalculo
        End Get
        Set(value As List(Of producto_calculo))
            _lstProductoCalculo = value
        End Set
    End Property

    Private _lst_Promocion_linea As List(Of promocion_linea)
    Public Property lst_Promocion_linea As List(Of promocion_linea)
        Get
            If _lst_Promocion_linea Is Nothing Then
                _lst_Promocion_linea = If(id > 0, promocion_linea.FillListByProductoEmpresaSesion(id, Nothing), New List(Of promocion_linea))
            End If
            Return _lst_Promocion_linea
        End Get
        Set(value As List(Of promocion_linea))
            _lst_Promocion_linea = value
        End Set
    End Property

    Private _lstGrupoActivo As List(Of producto_grupo_linea)
    ''' <summary>The product's active group lines.</summary>
    Public Property lstGrupoActivo As List(Of producto_grupo_linea)
        Get
            If _lstGrupoActivo Is Nothing Then
                _lstGrupoActivo = If(id > 0, producto_grupo_linea.FillListByParameters(Nothing, Nothing, New List(Of Integer) From {id}), New List(Of producto_grupo_linea))
            End If
            Return _lstGrupoActivo
        End Get
        Set(value As List(Of producto_grupo_linea))
            _lstGrupoActivo = value
        End Set
    End Property

    Private _lst_PropiedadProducto As List(Of propiedad_producto)
    Public Property lst_PropiedadProducto As List(Of propiedad_producto)
        Get
            If _lst_PropiedadProducto Is Nothing Then
                _lst_PropiedadProducto = If(id > 0, propiedad_producto.FillListByProductoIds(New List(Of Integer) From {id}, Nothing), New List(Of propiedad_producto))
            End If
            Return _lst_PropiedadProducto
        End Get
        Set(value As List(Of propiedad_producto))
            _lst_PropiedadProducto = value
        End Set
    End Property

    ''' <summary>Scheduled component changes handed to the product by the caller (not read here).</summary>
    Public Property lstProductoCalculoProgramacion As List(Of producto_calculo_programacion)

    Private _v_lstModelos As List(Of modelo)
    ''' <summary>The models the product is related to.</summary>
    Public Property v_lstModelos As List(Of modelo)
        Get
            If _v_lstModelos Is Nothing Then
                _v_lstModelos = Listar(Of modelo)("SELECT m.* FROM modelo m JOIN producto_modelo pm ON pm.modelo_id = m.id WHERE pm.producto_id = @id ORDER BY m.nombre", Nothing, "@id", id)
            End If
            Return _v_lstModelos
        End Get
        Set(value As List(Of modelo))
            _v_lstModelos = value
        End Set
    End Property

    Private _lst_Foto As List(Of producto_foto)
    ''' <summary>The product's pictures and files, first added first.</summary>
    Public Property lst_Foto As List(Of producto_foto)
        Get
            If _lst_Foto Is Nothing Then
                _lst_Foto = Listar(Of producto_foto)("SELECT * FROM producto_foto WHERE producto_id = @id ORDER BY id", Nothing, "@id", id)
            End If
            Return _lst_Foto
        End Get
        Set(value As List(Of producto_foto))
            _lst_Foto = value
        End Set
    End Property

    ''' <summary>The same list as lst_Foto.</summary>
    Public ReadOnly Property vLstFotos As List(Of producto_foto)
        Get
            Return lst_Foto
        End Get
    End Property

    Private _PadreProducto As producto
    Public Property PadreProducto As producto
        Get
            If _PadreProducto Is Nothing Then
                _PadreProducto = New producto
                If padre_producto_id > 0 Then _PadreProducto.Cargar(padre_producto_id, Nothing)
            End If
            Return _PadreProducto
        End Get
        Set(value As producto)
            _PadreProducto = value
        End Set
    End Property

    Private _Rubro As rubro
    Private _Marca As marca

    Public Property Rubro As rubro
        Get
            If _Rubro Is Nothing OrElse (_Rubro.id <> rubro_id AndAlso rubro_id > 0) Then
                _Rubro = New rubro
                If rubro_id > 0 Then _Rubro.Cargar(rubro_id, Nothing)
            End If
            Return _Rubro
        End Get
        Set(value As rubro)
            _Rubro = value
        End Set
    End Property

    Public ReadOnly Property StringRubro As String
        Get
            Return Rubro.descripcion
        End Get
    End Property

    Public ReadOnly Property v_Marca As String
        Get
            If _Marca Is Nothing OrElse _Marca.id <> marca_id Then
                _Marca = New marca
                If marca_id > 0 Then _Marca.Cargar(marca_id, Nothing)
            End If
            Return _Marca.descripcion
        End Get
    End Property

    ''' <summary>Description and brand, as lists show a product.</summary>
    Public ReadOnly Property DescMarc As String
        Get
            Dim m = v_Marca
            Return If(m <> "", descripcion & " - " & m, descripcion)
        End Get
    End Property

#End Region

#Region "Grupos, codigos y propiedades"

    ''' <summary>The group that shares cost components with this product; an empty one (id 0) when none.</summary>
    Public ReadOnly Property vGrupoComponenteCosto As producto_grupo
        Get
            Dim l = lstGrupoActivo.Find(Function(x) x.activo AndAlso x.Producto_grupo.vlstComponentesGrupoActualizables.Any)
            If l Is Nothing Then
                If _grupoVacio Is Nothing Then _grupoVacio = New producto_grupo
                Return _grupoVacio
            End If
            Return l.Producto_grupo
        End Get
    End Property
    Private _grupoVacio As producto_grupo

    Public ReadOnly Property vNombreGrupoComponenteCosto As String
        Get
            Return vGrupoComponenteCosto.nombre
        End Get
    End Property

    Public ReadOnly Property vTieneGrupoAsignado As Boolean
        Get
            Return lstGrupoActivo.Any
        End Get
    End Property

    ''' <summary>Names of the product's active groups, joined with " | ".</summary>
    Public ReadOnly Property vLstGrupo As String
        Get
            Return String.Join(" | ", lstGrupoActivo.Select(Function(x) x.Producto_grupo.nombre))
        End Get
    End Property

    ''' <summary>Its supplier code and the CODIGO PROV texts of its components, joined with " / ".</summary>
    Public ReadOnly Property vCodBarProveedores As String
        Get
            Dim l As New List(Of String)
            If (cod_bar_proveedor & "") <> "" Then l.Add(cod_bar_proveedor)
            For Each pc In lstProductoCalculo.Where(Function(x) x.Tipo_producto_calculo.vIdentificador = "CODIGO PROV" AndAlso (x.texto & "") <> "")
                If Not l.Contains(pc.texto) Then l.Add(pc.texto)
            Next
            Return String.Join(" / ", l)
        End Get
    End Property

    ''' <summary>The product's code for the given supplier, or its own supplier code when that supplier has none.</summary>
    Public Function vCodBarProv(prov As proveedor) As String
        Return get_vCodBarProv(prov)
    End Function

    ''' <summary>The code the product is known by: its bar code.</summary>
    Public ReadOnly Property v_CodigoBarra As String
        Get
            Return cod_bar
        End Get
    End Property

    Public Function get_vCodBarProv(prov As proveedor) As String
        Dim pc = lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.vIdentificador = "CODIGO PROV" AndAlso x.proveedor_id = prov.id AndAlso (x.texto & "") <> "")
        Return If(pc IsNot Nothing, pc.texto, cod_bar_proveedor)
    End Function

    ''' <summary>"Property: value" of each of the product's properties, joined with ", ".</summary>
    Public ReadOnly Property v_Propiedades As String
        Get
            Return String.Join(", ", lst_PropiedadProducto.Select(Function(x) x.Propiedad_valor.valor).Where(Function(v) (v & "") <> ""))
        End Get
    End Property

    ''' <summary>When its price components were last changed; Nothing when it has none.</summary>
    Public ReadOnly Property v_FechaUltimaActu As Nullable(Of Date)
        Get
            Dim fechas = lstProductoCalculo.Where(Function(x) x.fechahora <> Date.MinValue).Select(Function(x) x.fechahora).ToList
            If fechas.Count = 0 Then Return Nothing
            Return fechas.Max
        End Get
    End Property

#End Region

#Region "Calculo de precio"

    Private Shared _cadenas As New Dictionary(Of Integer, List(Of Integer))
    Private Shared _cadenasLeidas As Date = Date.MinValue

    ''' <summary>The list and those it depends on; read again after a minute.</summary>
    Private Shared Function Cadena(listaId As Integer) As List(Of Integer)
        SyncLock _cadenas
            If (Date.Now - _cadenasLeidas).TotalSeconds > 60 Then
                _cadenas.Clear()
                _cadenasLeidas = Date.Now
            End If
            If Not _cadenas.ContainsKey(listaId) Then _cadenas(listaId) = lista_precio.CadenaDependencia(listaId, Nothing)
            Return _cadenas(listaId)
        End SyncLock
    End Function

    ''' <summary>
    ''' The components that make the price in a list, one per type: of the list itself, else of
    ''' the nearest list it depends on, else of no list (0). With list 0 (and no listaPrecioId)
    ''' every list counts, the lowest list id first. Only components up to fecha (when given) and
    ''' of empresaId (when above 0) count; those marked "D" do not.
    ''' </summary>
    Private Function Componentes(lst As List(Of producto_calculo), fecha As Date?, listaId As Integer, empresaId As Integer) As List(Of producto_calculo)
        Dim res As New List(Of producto_calculo)
        If lst Is Nothing Then Return res
        Dim validos = lst.Where(Function(x) x IsNot Nothing AndAlso x.EstadoFila <> "D" AndAlso
                                    (empresaId <= 0 OrElse x.empresa_id = empresaId) AndAlso
                                    (Not fecha.HasValue OrElse fecha.Value = Date.MinValue OrElse x.fechahora <= fecha.Value)).ToList
        If listaId = 0 Then listaId = listaPrecioId
        Dim orden As List(Of Integer)
        If listaId > 0 Then
            orden = New List(Of Integer)(Cadena(listaId))
            orden.Add(0)
        Else
            orden = validos.Select(Function(x) x.lista_precio_id).Distinct.OrderBy(Function(x) x).ToList
        End If
        For Each grupo In validos.GroupBy(Function(x) x.tipo_producto_calculo_id)
            For Each l In orden
                Dim pc = grupo.FirstOrDefault(Function(x) x.lista_precio_id = l)
                If pc IsNot Nothing Then
                    res.Add(pc)
                    Exit For
                End If
            Next
        Next
        Return res
    End Function

    Private Shared Function EsTipo(pc As producto_calculo, tipo As String, Optional forma As String = "") As Boolean
        Dim t = pc.Tipo_producto_calculo
        Return (t.tipo & "").ToUpper = tipo AndAlso (forma = "" OrElse (t.formacalculo & "").ToUpper = forma)
    End Function

    ''' <summary>The component's importe in currency monedaId (0: as stored), by the currencies' cotizacion.</summary>
    Private Shared Function Valor(pc As producto_calculo, monedaId As Integer) As Decimal
        If monedaId = 0 OrElse pc.moneda_id = 0 OrElse pc.moneda_id = monedaId Then Return pc.importe
        Dim cOrigen = Escalar("SELECT cotizacion FROM moneda WHERE id = @id", Nothing, Nothing, "@id", pc.moneda_id)
        Dim cDestino = Escalar("SELECT cotizacion FROM moneda WHERE id = @id", Nothing, Nothing, "@id", monedaId)
        If cOrigen Is Nothing OrElse cDestino Is Nothing OrElse CDec(cDestino) = 0 Then Return pc.importe
        Return pc.importe * CDec(cOrigen) / CDec(cDestino)
    End Function

    Private Shared Function Suma(comps As List(Of producto_calculo), tipo As String, forma As String, monedaId As Integer) As Decimal
        Return comps.Where(Function(x) EsTipo(x, tipo, forma)).Sum(Function(x) If(forma = "PORCENTAJE", x.importe, Valor(x, monedaId)))
    End Function

    ''' <summary>Gross cost less the bonifications (percentages one after the other, in type order; amounts subtracted).</summary>
    Private Shared Function CostoNeto(comps As List(Of producto_calculo), monedaId As Integer) As Decimal
        Dim costo = Suma(comps, "COSTO BRUTO", "", monedaId)
        For Each b In comps.Where(Function(x) (x.Tipo_producto_calculo.tipo & "").ToUpper.Contains("BONIF")).OrderBy(Function(x) x.Tipo_producto_calculo.orden)
            If (b.Tipo_producto_calculo.formacalculo & "").ToUpper = "IMPORTE" Then
                costo -= Valor(b, monedaId)
            Else
                costo -= costo * b.importe / 100
            End If
        Next
        Return costo
    End Function

    ''' <summary>A percentage type as stored (soloValor) or as the amount it adds to the net cost.</summary>
    Private Shared Function PorcentajeOImporte(comps As List(Of producto_calculo), tipo As String, soloValor As Boolean, monedaId As Integer) As Decimal
        Dim pct = Suma(comps, tipo, "PORCENTAJE", monedaId)
        Dim imp = Suma(comps, tipo, "IMPORTE", monedaId)
        If soloValor Then Return If(pct <> 0, pct, imp)
        Return CostoNeto(comps, monedaId) * pct / 100 + imp
    End Function

    ''' <summary>
    ''' What the utility is applied on: net cost, freight (amount and percentage), financial cost,
    ''' and, when "FORMULA PRECIO VENTA CON IMPUESTOS" is "1", IVA and internal tax.
    ''' </summary>
    Private Shared Function BaseDePrecio(comps As List(Of producto_calculo), monedaId As Integer) As Decimal
        Dim neto = CostoNeto(comps, monedaId)
        Dim base = neto + Suma(comps, "FLETE", "IMPORTE", monedaId) + neto * Suma(comps, "FLETE", "PORCENTAJE", monedaId) / 100
        For Each f In comps.Where(Function(x) (x.Tipo_producto_calculo.tipo & "").ToUpper.StartsWith("COSTO FINAN"))
            base += If((f.Tipo_producto_calculo.formacalculo & "").ToUpper = "IMPORTE", Valor(f, monedaId), neto * f.importe / 100)
        Next
        If parametro.GetValor("FORMULA PRECIO VENTA CON IMPUESTOS", "1", "1=El sistema TIENE en cuenta los impuestos para calcular el precio de venta de un producto. Precio=(Costo+Iva)*Utilidad. 0=No tiene en cuenta. Precio=Costo*Utilidad.") = "1" Then
            base += PorcentajeOImporte(comps, "IVA", False, monedaId) + PorcentajeOImporte(comps, "SUNTUARIO", False, monedaId)
        End If
        Return base
    End Function

    ''' <summary>True when a fixed sale price sets the price: a PRECIO VENTA that defines it, or one with no utility.</summary>
    Private Shared Function EsPrecioFijo(comps As List(Of producto_calculo)) As Boolean
        If comps.Exists(Function(x) EsTipo(x, "PRECIO VENTA") AndAlso x.define_precio) Then Return True
        Return comps.Exists(Function(x) EsTipo(x, "PRECIO VENTA")) AndAlso Not comps.Exists(Function(x) EsTipo(x, "UTILIDAD"))
    End Function

    ''' <summary>
    ''' The sale price in a list: the fixed PRECIO VENTA when that sets it, else the base
    ''' (BaseDePrecio) plus the utility percentage. soloValor gives the stored PRECIO VENTA when
    ''' there is one. monedaId 0 keeps the amounts as stored.
    ''' </summary>
    Public Function ObtenerPrecioVta(lst As List(Of producto_calculo), Optional soloValor As Boolean = True, Optional monedaId As Integer = 0, Optional listaId As Integer = 0) As Decimal
        Dim comps = Componentes(lst, Nothing, listaId, 0)
        Dim pv = comps.Find(Function(x) EsTipo(x, "PRECIO VENTA"))
        If pv IsNot Nothing AndAlso (soloValor OrElse EsPrecioFijo(comps)) Then Return Valor(pv, monedaId)
        Return PrecioCalculado(comps, monedaId)
    End Function

    Private Shared Function PrecioCalculado(comps As List(Of producto_calculo), monedaId As Integer) As Decimal
        Dim base = BaseDePrecio(comps, monedaId)
        Return base + base * Suma(comps, "UTILIDAD", "PORCENTAJE", monedaId) / 100 + Suma(comps, "UTILIDAD", "IMPORTE", monedaId)
    End Function

    ''' <summary>Gross cost as stored (soloValor) or net of bonifications.</summary>
    Public Function ObtenerCostoBruto(lst As List(Of producto_calculo), Optional soloValor As Boolean = True, Optional monedaId As Integer = 0, Optional fecha As Date? = Nothing, Optional listaId As Integer = 0, Optional empresaId As Integer = 0) As Decimal
        Dim comps = Componentes(lst, fecha, listaId, empresaId)
        Return If(soloValor, Suma(comps, "COSTO BRUTO", "", monedaId), CostoNeto(comps, monedaId))
    End Function

    ''' <summary>IVA: its rate (soloValor) or its amount over the net cost.</summary>
    Public Function ObtenerIVA(lst As List(Of producto_calculo), Optional soloValor As Boolean = True, Optional monedaId As Integer = 0, Optional fecha As Date? = Nothing, Optional listaId As Integer = 0, Optional empresaId As Integer = 0) As Decimal
        Return PorcentajeOImporte(Componentes(lst, fecha, listaId, empresaId), "IVA", soloValor, monedaId)
    End Function

    ''' <summary>Internal tax: its rate (soloValor) or its amount over the net cost.</summary>
    Public Function ObtenerSUNTUARIO(lst As List(Of producto_calculo), Optional soloValor As Boolean = True, Optional monedaId As Integer = 0, Optional fecha As Date? = Nothing, Optional listaId As Integer = 0, Optional empresaId As Integer = 0) As Decimal
        Return PorcentajeOImporte(Componentes(lst, fecha, listaId, empresaId), "SUNTUARIO", soloValor, monedaId)
    End Function

    ''' <summary>Percentage freight: the percentage (soloValor) or its amount over the net cost.</summary>
    Public Function ObtenerFletePorcentaje(lst As List(Of producto_calculo), Optional soloValor As Boolean = True, Optional monedaId As Integer = 0, Optional fecha As Date? = Nothing, Optional listaId As Integer = 0, Optional empresaId As Integer = 0) As Decimal
        Dim comps = Componentes(lst, fecha, listaId, empresaId)
        Dim pct = Suma(comps, "FLETE", "PORCENTAJE", monedaId)
        Return If(soloValor, pct, CostoNeto(comps, monedaId) * pct / 100)
    End Function

    ''' <summary>Freight amount (an amount either way).</summary>
    Public Function ObtenerFleteImporte(lst As List(Of producto_calculo), Optional soloValor As Boolean = True, Optional monedaId As Integer = 0, Optional fecha As Date? = Nothing, Optional listaId As Integer = 0, Optional empresaId As Integer = 0) As Decimal
        Return Suma(Componentes(lst, fecha, listaId, empresaId), "FLETE", "IMPORTE", monedaId)
    End Function

    ''' <summary>Utility: its percentage (soloValor) or the amount it adds to the base.</summary>
    Public Function ObtenerUtilidad(lst As List(Of producto_calculo), Optional soloValor As Boolean = True, Optional fecha As Date? = Nothing, Optional listaId As Integer = 0, Optional empresaId As Integer = 0) As Decimal
        Dim comps = Componentes(lst, fecha, listaId, empresaId)
        Dim pct = Suma(comps, "UTILIDAD", "PORCENTAJE", 0)
        If soloValor Then Return pct
        Return BaseDePrecio(comps, 0) * pct / 100 + Suma(comps, "UTILIDAD", "IMPORTE", 0)
    End Function

    ''' <summary>What the utility is applied on in the list (net cost, freight, financial cost and, by the setting, taxes).</summary>
    Public Function obtenerCostoMasImpuestos(p As producto, listaId As Integer) As Decimal
        Return BaseDePrecio(p.Componentes(p.lstProductoCalculo, Nothing, listaId, 0), 0)
    End Function

    ''' <summary>The sale price in the list from the components stored now (not the ones being edited).</summary>
    Public Function ObtenerPrecioActual(p As producto, listaId As Integer) As Decimal
        Dim guardados = Listar(Of producto_calculo)("SELECT * FROM producto_calculo WHERE producto_id = @p AND (empresa_id = @e OR empresa_id = 0)",
                                                    Nothing, "@p", p.id, "@e", ClsVariablesSesion.Instancia.Empresa.id)
        Return p.ObtenerPrecioVta(guardados, False, 0, listaId)
    End Function

    ''' <summary>True when the price in the list comes from the utility, False when a fixed price sets it.</summary>
    Public Function v_EsPrecioCalculado(Optional listaId As Integer = 0) As Boolean
        Return Not EsPrecioFijo(Componentes(lstProductoCalculo, Nothing, listaId, 0))
    End Function

    ''' <summary>The price the utility gives in the list, whatever sets the price.</summary>
    Public Function vPrecioCalculado(Optional monedaId As Integer = 0, Optional listaId As Integer = 0) As Decimal
        Return PrecioCalculado(Componentes(lstProductoCalculo, Nothing, listaId, 0), monedaId)
    End Function

    ''' <summary>Sale price in listaPrecioId.</summary>
    Public ReadOnly Property vPrecioVta As Decimal
        Get
            Return ObtenerPrecioVta(lstProductoCalculo, False, 0, listaPrecioId)
        End Get
    End Property

    ''' <summary>Gross cost (as stored) in listaPrecioId.</summary>
    Public Function vCostoBruto() As Decimal
        Return get_vCostoBruto(listaPrecioId)
    End Function

    Public Function get_vCostoBruto(listaId As Integer) As Decimal
        Return ObtenerCostoBruto(lstProductoCalculo, True, 0, Nothing, listaId, 0)
    End Function

    ''' <summary>IVA rate in listaPrecioId.</summary>
    Public ReadOnly Property vIva As Decimal
        Get
            Return ObtenerIVA(lstProductoCalculo, True, 0, Nothing, listaPrecioId, 0)
        End Get
    End Property

#End Region

#Region "Consultas"

    Public Function FillByproducto(id As Integer, conn As MySqlConnection) As Boolean
        _lstProductoCalculo = Nothing
        Return Cargar(id, conn)
    End Function

    Public Function FillproductoByCodBar(codBar As String, conn As MySqlConnection) As Boolean
        _lstProductoCalculo = Nothing
        Return CargarDonde("cod_bar = @c", conn, Nothing, "@c", codBar)
    End Function

    ''' <summary>Loads the product with that supplier code, its own or a CODIGO component's text.</summary>
    Public Function FillproductoByCodProveedor(codProv As String, conn As MySqlConnection) As Boolean
        _lstProductoCalculo = Nothing
        Return CargarDonde("cod_bar_proveedor = @c OR id IN (SELECT pc.producto_id FROM producto_calculo pc JOIN tipo_producto_calculo t ON t.id = pc.tipo_producto_calculo_id WHERE t.tipo = 'CODIGO' AND pc.texto = @c)",
                           conn, Nothing, "@c", codProv)
    End Function

    ''' <summary>Products whose supplier code is one of those given.</summary>
    Public Shared Function FillListByLstCodBarProveedor(lstCod As List(Of String), conn As MySqlConnection) As List(Of producto)
        Dim pars As New List(Of Object)
        Dim marcas As New List(Of String)
        For i = 0 To If(lstCod Is Nothing, 0, lstCod.Count) - 1
            marcas.Add("@c" & i) : pars.Add("@c" & i) : pars.Add(lstCod(i))
        Next
        If marcas.Count = 0 Then Return New List(Of producto)
        Return Listar(Of producto)("SELECT * FROM producto WHERE cod_bar_proveedor IN (" & String.Join(",", marcas) & ") ORDER BY id", conn, pars.ToArray)
    End Function

    Public Shared Function FillListByIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of producto)
        Dim pars As New List(Of Object)
        Return Listar(Of producto)("SELECT * FROM producto WHERE id IN (" & ListaIn("@i", ids, pars) & ") ORDER BY descripcion, id", conn, pars.ToArray)
    End Function

    ''' <summary>Every distinct product description, for autocompletion.</summary>
    Public Function getDescripcion() As List(Of String)
        Return Consultar("SELECT DISTINCT descripcion FROM producto WHERE descripcion IS NOT NULL ORDER BY descripcion", Nothing, Nothing).
            Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList
    End Function

    ''' <summary>
    ''' Products by the given filters; empty or 0 values do not filter.
    ''' descripcion (each word in description, brand, code or property value), codigo (code, exact
    ''' with codigoExacto) and codProveedor (supplier code or CODIGO component text) match when any
    ''' of them matches. rubroId / rubrosHijos ("1,2") / lstRubroIds: its rubro. idsExcluidos
    ''' ("4,7") and lstIdsExcluidos leave products out; lstIds keeps only those. marcaId /
    ''' lstMarcaIds / marcaDescripcion: its brand. modeloId: related to that model. soloProductoStk:
    ''' kept as stock items. proveedorCodigoId: has a CODIGO component of that supplier.
    ''' soloConGrupo: in an active group. actualizadoAntesDe / actualizadoDesde: last change of its
    ''' components before / from that date. soloConPromocion: in a promotion. propiedad: has that
    ''' property value. soloConPadre / padreProductoId: its parent product. proveedorId /
    ''' lstProveedorIds: has a component of that supplier.
    ''' </summary>
    Public Shared Function FillListByFilter(conn As MySqlConnection, Optional descripcion As String = "", Optional codigo As String = "", Optional codProveedor As String = "",
                                            Optional rubroId As Integer = 0, Optional idsExcluidos As String = "", Optional lstIds As List(Of Integer) = Nothing,
                                            Optional rubrosHijos As String = "", Optional modeloId As Integer = 0, Optional marcaId As Integer = 0,
                                            Optional soloProductoStk As Boolean = False, Optional proveedorCodigoId As Integer = 0, Optional codigoExacto As Boolean = False,
                                            Optional soloConGrupo As Boolean = False, Optional lstRubroIds As List(Of Integer) = Nothing, Optional actualizadoAntesDe As Date? = Nothing,
                                            Optional soloConPromocion As Boolean = False, Optional lstMarcaIds As List(Of Integer) = Nothing, Optional actualizadoDesde As Date? = Nothing,
                                            Optional propiedad As String = "", Optional proveedorId As Integer = 0, Optional marcaDescripcion As String = "",
                                            Optional soloConPadre As Boolean = False, Optional lstProveedorIds As List(Of Integer) = Nothing, Optional lstIdsExcluidos As List(Of Integer) = Nothing,
                                            Optional padreProductoId As Integer = 0) As List(Of producto)
        Dim sql As New System.Text.StringBuilder("SELECT p.* FROM producto p LEFT JOIN marca m ON m.id = p.marca_id WHERE 1 = 1")
        Dim pars As New List(Of Object)
        Dim n = 0
        Dim P = Function(v As Object) As String
                    n += 1
                    pars.Add("@f" & n) : pars.Add(v)
                    Return "@f" & n
                End Function
        Const codigoTipo = "SELECT pc.producto_id FROM producto_calculo pc JOIN tipo_producto_calculo t ON t.id = pc.tipo_producto_calculo_id WHERE t.tipo = 'CODIGO'"

        Dim textos As New List(Of String)
        If (descripcion & "").Trim <> "" Then
            Dim palabras As New List(Of String)
            For Each w In descripcion.Trim.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim x = P("%" & w & "%")
                palabras.Add("(p.descripcion LIKE " & x & " OR m.descripcion LIKE " & x & " OR p.cod_bar LIKE " & x &
                             " OR p.id IN (SELECT pp.producto_id FROM propiedad_producto pp JOIN propiedad_valor pv ON pv.id = pp.propiedad_valor_id WHERE pv.valor LIKE " & x & "))")
            Next
            textos.Add("(" & String.Join(" AND ", palabras) & ")")
        End If
        If (codigo & "") <> "" Then textos.Add(If(codigoExacto, "p.cod_bar = " & P(codigo), "p.cod_bar LIKE " & P("%" & codigo & "%")))
        If (codProveedor & "") <> "" Then
            Dim x = If(codigoExacto, P(codProveedor), P("%" & codProveedor & "%"))
            Dim op = If(codigoExacto, " = ", " LIKE ")
            textos.Add("(p.cod_bar_proveedor" & op & x & " OR p.id IN (" & codigoTipo & " AND pc.texto" & op & x & "))")
        End If
        If textos.Any Then sql.Append(" AND (" & String.Join(" OR ", textos) & ")")

        If proveedorCodigoId > 0 Then sql.Append(" AND p.id IN (" & codigoTipo & " AND pc.proveedor_id = " & P(proveedorCodigoId) & ")")
        If rubroId > 0 Then sql.Append(" AND p.rubro_id = " & P(rubroId))
        Dim hijos = IdsDeTexto(rubrosHijos)
        If hijos.Any Then sql.Append(" AND p.rubro_id IN (" & ListaIn("@rh", hijos, pars) & ")")
        If lstRubroIds IsNot Nothing AndAlso lstRubroIds.Any Then sql.Append(" AND p.rubro_id IN (" & ListaIn("@rl", lstRubroIds, pars) & ")")
        Dim excl = IdsDeTexto(idsExcluidos)
        If lstIdsExcluidos IsNot Nothing Then excl.AddRange(lstIdsExcluidos)
        If excl.Any Then sql.Append(" AND p.id NOT IN (" & ListaIn("@ex", excl, pars) & ")")
        If lstIds IsNot Nothing Then sql.Append(" AND p.id IN (" & ListaIn("@id", lstIds, pars) & ")")
        If marcaId > 0 Then sql.Append(" AND p.marca_id = " & P(marcaId))
        If lstMarcaIds IsNot Nothing AndAlso lstMarcaIds.Any Then sql.Append(" AND p.marca_id IN (" & ListaIn("@ml", lstMarcaIds, pars) & ")")
        If (marcaDescripcion & "") <> "" Then sql.Append(" AND m.descripcion LIKE " & P("%" & marcaDescripcion & "%"))
        If modeloId > 0 Then sql.Append(" AND p.id IN (SELECT producto_id FROM producto_modelo WHERE modelo_id = " & P(modeloId) & ")")
        If soloProductoStk Then sql.Append(" AND p.es_producto_stk = 1")
        If soloConGrupo Then sql.Append(" AND p.id IN (SELECT producto_id FROM producto_grupo_linea WHERE activo = 1)")
        If soloConPromocion Then sql.Append(" AND p.id IN (SELECT producto_id FROM promocion_linea)")
        If (propiedad & "") <> "" Then sql.Append(" AND p.id IN (SELECT pp.producto_id FROM propiedad_producto pp JOIN propiedad_valor pv ON pv.id = pp.propiedad_valor_id WHERE pv.valor = " & P(propiedad) & ")")
        If soloConPadre Then sql.Append(" AND p.padre_producto_id > 0")
        If padreProductoId > 0 Then sql.Append(" AND p.padre_producto_id = " & P(padreProductoId))
        If actualizadoAntesDe.HasValue AndAlso actualizadoAntesDe.Value <> Date.MinValue Then
            sql.Append(" AND (SELECT MAX(pc.fechahora) FROM producto_calculo pc WHERE pc.producto_id = p.id) < " & P(actualizadoAntesDe.Value.Date))
        End If
        If actualizadoDesde.HasValue AndAlso actualizadoDesde.Value <> Date.MinValue Then
            sql.Append(" AND (SELECT MAX(pc.fechahora) FROM producto_calculo pc WHERE pc.producto_id = p.id) >= " & P(actualizadoDesde.Value.Date))
        End If
        If proveedorId > 0 Then sql.Append(" AND p.id IN (SELECT producto_id FROM producto_calculo WHERE proveedor_id = " & P(proveedorId) & ")")
        If lstProveedorIds IsNot Nothing AndAlso lstProveedorIds.Any Then sql.Append(" AND p.id IN (SELECT producto_id FROM producto_calculo WHERE proveedor_id IN (" & ListaIn("@pl", lstProveedorIds, pars) & "))")
        sql.Append(" ORDER BY p.descripcion, p.id")
        Return Listar(Of producto)(sql.ToString, conn, pars.ToArray)
    End Function

    ''' <summary>
    ''' A table with one row per product of the list and scheduled date (each product carries
    ''' that date's programaciones in lstProductoCalculoProgramacion): the product, the date, and
    ''' each scheduled component as "type: current -> new".
    ''' </summary>
    Public Shared Function getSourceProductoCalculoProgramacion(lstP As List(Of producto)) As DataTable
        Dim t As New DataTable
        t.Columns.Add("producto_id", GetType(Integer))
        t.Columns.Add("cod_bar", GetType(String))
        t.Columns.Add("descripcion", GetType(String))
        t.Columns.Add("fechahora_actualizar", GetType(Date))
        t.Columns.Add("actualizado", GetType(Boolean))
        t.Columns.Add("cambios", GetType(String))
        For Each p In lstP
            Dim progs = If(p.lstProductoCalculoProgramacion, New List(Of producto_calculo_programacion))
            Dim cambios = progs.Select(Function(x)
                                           Dim actual = p.lstProductoCalculo.Find(Function(c) c.tipo_producto_calculo_id = x.tipo_producto_calculo_id AndAlso c.lista_precio_id = x.lista_precio_id)
                                           Return x.Tipo_producto_calculo.descripcion & ": " & If(actual Is Nothing, "-", actual.importe.ToString("n2")) & " -> " & x.importe.ToString("n2")
                                       End Function)
            t.Rows.Add(p.id, p.cod_bar, p.descripcion, If(progs.Any, CObj(progs.First.fechahora_actualizar), DBNull.Value),
                       progs.Any AndAlso progs.All(Function(x) x.actualizado), String.Join(", ", cambios))
        Next
        Return t
    End Function

    ''' <summary>Parameter names "@x0,@x1,..." for the ids, added to pars; "NULL" (matches nothing) when there are none.</summary>
    Friend Shared Function ListaIn(prefijo As String, ids As IEnumerable(Of Integer), pars As List(Of Object)) As String
        If ids Is Nothing OrElse Not ids.Any Then Return "NULL"
        Dim nombres As New List(Of String)
        Dim i = 0
        For Each v In ids.Distinct
            nombres.Add(prefijo & i) : pars.Add(prefijo & i) : pars.Add(v)
            i += 1
        Next
        Return String.Join(",", nombres)
    End Function

    ''' <summary>The ids of a comma separated text ("4,7,9"); what is not a number is skipped.</summary>
    Friend Shared Function IdsDeTexto(texto As String) As List(Of Integer)
        Dim l As New List(Of Integer)
        For Each s In (texto & "").Split(","c)
            Dim v As Integer
            If Integer.TryParse(s.Trim, v) Then l.Add(v)
        Next
        Return l
    End Function

#End Region

End Class
