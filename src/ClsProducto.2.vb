' Searches products with their price components, promotion lines and properties, shows them in
' grids, and writes price changes either at once or as scheduled changes to apply later. A search
' fills lstProducto, and the grid builders and update methods later find products there by the
' producto_id cell of each grid row, so a search or import must come first. Every write goes
' through ActualizarProductosCalculos, which compares in-memory components with stored ones, saves
' history, and writes per company and price list; promotion and stock updates follow it.
' DataTables are cached per grid name, and the shared table field points at the one the column
' helpers extend.
Imports System.Windows.Forms
Imports modEntities
Imports modFunciones.FuncUtiles

Public Class ClsProducto
    Inherits ClsMain

#Region "Primitivas"


    ''' <summary>
    ''' Holds the product being processed. PersistirPreciosActualizados and FijarPrecioVenta set it
    ''' to each selected row's product before gathering that product's group members.
    ''' </summary>
    Private WithEvents _Producto As producto
    ''' <summary>
    ''' Never returns Nothing: a blank product is created on the first read when none has been set.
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

    Private WithEvents _Proveedor As proveedor
    ''' <summary>
    ''' Creates a blank supplier on the first read, so callers can set its fields without checking
    ''' for Nothing.
    ''' </summary>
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

    Private WithEvents _ProveedorBuscar As proveedor
    ''' <summary>
    ''' A second supplier instance, separate from Proveedor, also created blank on the first read.
    ''' </summary>
    Public Property ProveedorBuscar() As proveedor
        Get
            If _ProveedorBuscar Is Nothing Then
                _ProveedorBuscar = New proveedor
            End If
            Return _ProveedorBuscar
        End Get
        Set(ByVal value As proveedor)
            _ProveedorBuscar = value
        End Set
    End Property


#End Region

#Region "Colecciones"

    Private _lstProducto As List(Of producto)
    ''' <summary>
    ''' Holds the result of the last search or Excel import. Grid and update methods look products
    ''' up here by id, and their First calls throw when a row's product is missing. The list is
    ''' created empty on the first read.
    ''' </summary>
    Public Property lstProducto As List(Of producto)
        Get
            If (_lstProducto Is Nothing) Then
                _lstProducto = New List(Of producto)
            End If
            Return _lstProducto
        End Get
        Set(ByVal value As List(Of producto))
            _lstProducto = value
        End Set
    End Property


    Private _lstRubro As List(Of rubro)
    ''' <summary>
    ''' The getter returns the shared rubro list held by ClsEnumerados rather than the field.
    ''' </summary>
    Public Property lstRubro As List(Of rubro)
        Get
            Return ClsEnumerados.Instancia.lst_Rubro
        End Get
        Set(ByVal value As List(Of rubro))
            _lstRubro = value
        End Set
    End Property

    Private _lstRubroProducto As List(Of rubro)

    Private _lstMarcaProducto As List(Of marca)

    Private _lstProdDelGrupoDifCostos As List(Of producto)
    ''' <summary>
    ''' Created empty on the first read, so callers can add to it without checking for Nothing.
    ''' </summary>
    Public Property lstProdDelGrupoDifCostos() As List(Of producto)
        Get
            If _lstProdDelGrupoDifCostos Is Nothing Then
                _lstProdDelGrupoDifCostos = New List(Of producto)
            End If
            Return _lstProdDelGrupoDifCostos
        End Get
        Set(value As List(Of producto))
            _lstProdDelGrupoDifCostos = value
        End Set
    End Property

    Private _npLstGrupoProdConDifCostos As List(Of producto_grupo_linea)
    ''' <summary>
    ''' Created empty on the first read, like the other lazily built lists in this class.
    ''' </summary>
    Public Property npLstGrupoProdConDifCostos() As List(Of producto_grupo_linea)
        Get
            If _npLstGrupoProdConDifCostos Is Nothing Then
                _npLstGrupoProdConDifCostos = New List(Of producto_grupo_linea)
            End If
            Return _npLstGrupoProdConDifCostos
        End Get
        Set(value As List(Of producto_grupo_linea))
            _npLstGrupoProdConDifCostos = value
        End Set
    End Property

    Private _lstProductoCalculoProgramacion As List(Of producto_calculo_programacion)
    ''' <summary>
    ''' Programmed price changes shown in the schedule grid. The methods that apply, modify and
    ''' delete schedules act only on items whose id is found in this list, so it must be loaded
    ''' before they are called.
    ''' </summary>
    Public Property lstProductoCalculoProgramacion As List(Of producto_calculo_programacion)
        Get
            If _lstProductoCalculoProgramacion Is Nothing Then _lstProductoCalculoProgramacion = New List(Of producto_calculo_programacion)
            Return _lstProductoCalculoProgramacion
        End Get
        Set(ByVal value As List(Of producto_calculo_programacion))
            _lstProductoCalculoProgramacion = value
        End Set
    End Property
    ''' <summary>
    ''' The DataTable the column helpers currently work on. ProductoCalculosSource and
    ''' ProductoCalculoProgramacionSource point it at their grid's cached table before calling
    ''' CrearColumnasFijas, ColumnasCalculos or CrearColumnasFijasProductoCalculoProgramacion.
    ''' </summary>
    Dim table As New DataTable
    ''' <summary>
    ''' One cached DataTable per grid, found by a TableName equal to the grid's Name, so columns
    ''' added on one load are still there on the next.
    ''' </summary>
    Dim listaTablas As New List(Of DataTable)

#End Region

#Region "Funciones Varias"

    ''' <summary>
    ''' Replaces lstProducto with the products matching Mark as the text filter and RubroId as the
    ''' rubro filter; the other filter slots keep the defaults of FillListByFilter.
    ''' </summary>
    Public Sub FindProductos(ByVal RubroId As Integer, ByVal Mark As String)
        lstProducto = Nothing
        lstProducto = producto.FillListByFilter(Me.getConn, Mark, , , RubroId)
    End Sub

    ''' <summary>
    ''' Rubro must not be Nothing, because its rubro_padre_id is read with no check.
    ''' </summary>
    Public Sub FindProductos(desc As String, cod As String, CodProv As String, Rubro As rubro, ByVal lstProdNotIn As List(Of producto))

        Dim StrlstProdNotIn As String = ""
        Dim StrFiltro As String = ""


        ' Builds a comma-separated list of ids to exclude: products 4, 9 and 12 give "4,9,12," and
        ' the last comma is then removed, leaving "4,9,12". A Nothing or empty list leaves "", so
        ' no product is excluded.
        If lstProdNotIn IsNot Nothing Then
            If lstProdNotIn.Count > 0 Then
                For Each prod As producto In lstProdNotIn
                    StrlstProdNotIn += prod.id & ","
                Next
            End If
            If StrlstProdNotIn <> "" Then
                StrlstProdNotIn = StrlstProdNotIn.Remove(StrlstProdNotIn.Length - 1, 1)
            End If
        End If


        ' A rubro whose parent id is 0 is searched through its list of child rubro ids instead of
        ' its own id; any other rubro is matched by its id alone.
        If Rubro.rubro_padre_id = 0 Then
            lstProducto = producto.FillListByFilter(Me.getConn, desc, cod, CodProv, , StrlstProdNotIn, , Rubro.v_lstIdRubroHijos)
        Else
            lstProducto = producto.FillListByFilter(Me.getConn, desc, cod, CodProv, Rubro.id, StrlstProdNotIn)
        End If

    End Sub

    ''' <summary>
    ''' Loads lstProducto and then attaches to each product its price components, promotion lines
    ''' and, when enabled, its properties. Each kind is loaded in one bulk query for all product ids
    ''' rather than one query per product.
    ''' </summary>
    Public Sub FindProductos(Optional descCodMarcaProp As String = "", Optional ByVal cod As String = "", Optional ByVal CodProv As String = "", Optional Rubro As rubro = Nothing, Optional IncluirRubrosHijos As Boolean = True, Optional MarcaId As Integer = 0, Optional ByVal idListaPrecio As Integer = 0, Optional ByRef lstProductosActualizados As List(Of producto) = Nothing, Optional ByVal idProveedor As Integer = 0, Optional fechaActualizacion? As Date = Nothing, Optional ByVal Anterior As Boolean = False)
        Dim RubroId As Integer = 0
        Dim VrubIdHijos As String = ""
        ' The rubro filter applies only when a rubro is given and its cuenta_id is positive;
        ' otherwise RubroId stays 0 and no child id list is passed.
        If Rubro IsNot Nothing Then
            If Rubro.cuenta_id > 0 Then
                RubroId = Rubro.id
                If IncluirRubrosHijos Then
                    VrubIdHijos = Rubro.v_lstIdRubroHijos
                End If
            End If
        End If
        If lstProductosActualizados Is Nothing Then
            ' With child rubros included, the rubro id slot gets 0 and the child id list does the
            ' filtering; without them, the rubro's own id is used. The update date goes to one of
            ' two filter slots chosen by Anterior, and the other slot gets Nothing.
            lstProducto = producto.FillListByFilter(Me.getConn, descCodMarcaProp, cod, CodProv, IIf(IncluirRubrosHijos, 0, RubroId), , , VrubIdHijos, , MarcaId, , , , , , IIf(Anterior = True, fechaActualizacion, Nothing), , , IIf(Anterior = False, fechaActualizacion, Nothing), , idProveedor)
        Else
            ' When a list of just-updated products is passed, every filter argument is ignored and
            ' exactly those products are reloaded by id.
            Dim lstIds = lstProductosActualizados.Select(Function(x) x.id).ToList()
            lstProducto = producto.FillListByIds(lstIds, getConn())
        End If

        Dim lstProdCalculo = New List(Of producto_calculo)
        Dim lstProdCalculoFiltrada = lstProdCalculo

        ' Components are loaded for the session company only. The filter keeps supplier-code
        ' components from any list plus those of the requested list; with idListaPrecio left at 0,
        ' that means components stored with list id 0.
        lstProdCalculo = producto_calculo.FillListByProductoIds(lstProducto.Select(Function(p) p.id).Distinct.ToList, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.Empresa.id)
        lstProdCalculoFiltrada = lstProdCalculo.Where(Function(pc) pc.Tipo_producto_calculo.vIdentificador = "CODIGO PROV" OrElse
                                                                   pc.lista_precio_id = idListaPrecio).ToList()

        Dim lstPromLinea As New List(Of promocion_linea)
        ' Promotion lines for all products come back in one call and are split per product in the
        ' loop at the end.
        lstPromLinea = promocion_linea.FillListByProductoIds(lstProducto.Select(Function(p) p.id).Distinct.ToList, ClsVariablesSesion.Instancia.getConn)


        If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
            Dim lstPropProd As New List(Of propiedad_producto)
            lstPropProd = propiedad_producto.FillListByProductoIds(lstProducto.Select(Function(p) p.id).Distinct.ToList, ClsVariablesSesion.Instancia.getConn)

            Dim lstPropValor As New List(Of propiedad_valor)
            ' Values are loaded only for the distinct property ids in use and then linked to each
            ' product property by propiedad_valor_id; a value that is not found leaves
            ' Propiedad_valor as Nothing.
            lstPropValor = propiedad_valor.FillListByPropiedadIds(lstPropProd.Select(Function(p) p.propiedad_id).Distinct.ToList, ClsVariablesSesion.Instancia.getConn)

            For Each Pp In lstPropProd
                Pp.Propiedad_valor = lstPropValor.Find(Function(x As propiedad_valor) x.id = Pp.propiedad_valor_id)
            Next

            ' Properties are attached to each product only inside this branch, when product
            ' properties are in use.
            For Each Prod In lstProducto
                Prod.lst_PropiedadProducto = lstPropProd.FindAll(Function(x As propiedad_producto) x.producto_id = Prod.id)
            Next
        End If

        ' FindAll returns a new list for each product, so a product with no components or no lines
        ' gets an empty list, not Nothing, which the grid and update methods then iterate.
        For Each Prod In lstProducto
            Prod.lstProductoCalculo = lstProdCalculoFiltrada.FindAll(Function(x As producto_calculo) x.producto_id = Prod.id)
            Prod.lst_Promocion_linea = lstPromLinea.FindAll(Function(x As promocion_linea) x.producto_id = Prod.id)
        Next


    End Sub

    ''' <summary>
    ''' Promotions that apply to client categories; NuevoComponentePrecio and ArmarGrillaFormatos
    ''' match these by description.
    ''' </summary>
    Public Function CargarListaPromocionCategoria() As List(Of promocion)
        Return promocion.FillListAplicableCliente_categoria(getConn)
    End Function

    ''' <summary>
    ''' Builds the confirmation text listing the selected products by DescMarc, one per line, with
    ''' tipo and tipocalculo naming the action and the value in the question.
    ''' </summary>
    Public Function ArmarMensajeActualizacion(ByVal filas As DataGridViewRowCollection, ByVal tipo As String, ByVal tipocalculo As String, Optional ByVal ProgramarAct As Boolean = False) As String
        Dim lstProductos As String = ""
        Dim i As Integer = 0
        ' Counted over all rows before the loop, so the total in the message stays complete even
        ' though names stop after 20.
        Dim cantSeleccionados As Integer = filas.Cast(Of DataGridViewRow).Count(Function(f) f.Selected)
        For Each Row As DataGridViewRow In filas
            With Row
                If .Selected = True Then
                    i += 1
                    Dim productoDesc As String = ""
                    ' First throws when the row's producto_id is not in lstProducto, so the grid
                    ' must show the products of the last search.
                    productoDesc = lstProducto.Where(Function(pr As producto) pr.id = Row.Cells("producto_id").Value).First.DescMarc
                    lstProductos = lstProductos & productoDesc & Chr(13) & Chr(10)
                    If i = 20 Then
                        ' After 20 names, the rest is counted against the selected rows: 50
                        ' selected rows give "y 30 mas...".
                        lstProductos = lstProductos & "y " & cantSeleccionados - 20 & " mas... "
                        Exit For
                    End If
                End If
            End With
        Next
        Dim Mensaje As String = ""
        ' The wording for a scheduled update ignores tipo and tipocalculo.
        If ProgramarAct Then
            Mensaje = "¿Está seguro que desea Programar la Actualización de Precios de los siguientes " & cantSeleccionados & " productos seleccionados?" & Chr(13) & Chr(10) & lstProductos
        Else
            Mensaje = "¿Está seguro que desea " & tipo & " el " & tipocalculo & " de los siguientes " & cantSeleccionados & " productos seleccionados?" + Chr(13) + Chr(10) + lstProductos
        End If

        Return Mensaje
    End Function

    ''' <summary>
    ''' Writes the price components of each selected grid row's product, together with the group
    ''' products that follow it, then its promotion lines and stock prices. A progress form is shown
    ''' for the length of the loop.
    ''' </summary>
    Public Sub PersistirPreciosActualizados(ByVal filas As DataGridViewRowCollection, ByVal idListaPrecio As Integer, Optional ByVal programarAct As Boolean = False, Optional fechaProgramada As Date = Nothing)
        Dim frmP As New Form
        Dim pbr As New ProgressBar
        Dim lbl As New Label
        frmP = FormularioProgreso(pbr, lbl)
        ' The maximum counts every row, but the value grows only for selected rows, so the bar may
        ' not reach its end.
        pbr.Maximum = filas.Count
        frmP.Show()

        ' Products already handled. A product reached through another product's group is skipped
        ' when its own row comes up, so each product is written at most once per call.
        Dim lstIdsAnalizados As New List(Of producto)

        For Each filaDGV As DataGridViewRow In filas
            With filaDGV
                If .Selected = True Then
                    Producto = lstProducto.Where(Function(pr As producto) pr.id = filaDGV.Cells("producto_id").Value).First
                    Dim lstProdActualizar As New List(Of producto)

                    If Not lstIdsAnalizados.Exists(Function(x) x.id = Producto.id) Then
                        lstProdActualizar.Add(Producto)
                        lstIdsAnalizados.Add(Producto)

                        'Verifica si es componente de un grupo, si hubiera que actualiza el precio del grupo con el mismo porcentaje
                        If Producto.vGrupoComponenteCosto.id > 0 Then

                            Dim lstProductoGrupoACambiar As List(Of producto)
                            lstProductoGrupoACambiar = New List(Of producto)

                            ' ToList passes a new copy of the handled list, so the group lookup
                            ' cannot change the caller's list; the products it returns are added
                            ' here instead.
                            lstProductoGrupoACambiar = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Producto, lstIdsAnalizados.ToList(), False)
                            If lstProductoGrupoACambiar.Any Then
                                lstProdActualizar.AddRange(lstProductoGrupoACambiar)
                                lstIdsAnalizados.AddRange(lstProductoGrupoACambiar)
                            End If
                        End If

                        'Verifico si tengo que calcular el costo a los productos fabricados
                        If ClsEnumerados.Instancia.Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS Then
                            ' Manufactured-product costs are recalculated for the whole batch,
                            ' product plus group members, before anything is written.
                            Dim ClsStkProd As New modStock.ClsProducto
                            ClsStkProd.actualizarCostosProductosFabricados(lstProdActualizar)
                        End If

                        For Each Prod In lstProdActualizar
                            ' forzarAct is False here, so a product's components are written only
                            ' when they differ from the stored ones; the promotion and stock steps
                            ' run either way.
                            ActualizarProductosCalculos(Prod, ClsMain.FechaHora, idListaPrecio, False, programarAct, fechaProgramada)
                            ActualizarProductosPromociones(Prod, ClsMain.FechaHora)
                            ActualizarProductosStock(Prod, ClsMain.FechaHora)
                        Next
                    End If

                    pbr.Value += 1
                    lbl.Text = "Cargando Productos: " & pbr.Value & " de " & pbr.Maximum
                    ' DoEvents lets the progress form repaint while the loop holds the UI thread.
                    Application.DoEvents()
                End If
            End With
        Next
        frmP.Close()

    End Sub

    ''' <summary>
    ''' Restores a product's price from history rows. Each row becomes a current component stamped
    ''' with one shared time, the components replace the product's in-memory list, and they go
    ''' through the same group, manufactured-cost and write steps as PersistirPreciosActualizados.
    ''' An empty history list writes nothing.
    ''' </summary>
    Public Sub PersistirPreciosProductoFromHistorico(ByVal Prod As producto, ByVal lstPCH As List(Of producto_calculo_historico), ByVal ListaPrecioId As Integer)
        Dim lstPC As New List(Of producto_calculo)
        Dim lstProdActualiz As New List(Of producto)

        Dim dthoy As DateTime = ClsMain.FechaHora
        For Each pch As producto_calculo_historico In lstPCH
            ' The current user is set on each history row before it is converted.
            pch.usuario_id = ClsEnumerados.Instancia.Usuario.id
            Dim pc As producto_calculo = producto_calculo.FromProductoCalculoHistorico(pch)
            pc.fechahora = dthoy
            lstPC.Add(pc)
        Next

        If lstPC.Any Then
            Prod.lstProductoCalculo = lstPC
            lstProdActualiz.Add(Prod)
            'Verifica si es componente de un grupo, si hubiera que actualiza el precio del grupo con el mismo porcentaje
            If Prod.vGrupoComponenteCosto.id > 0 Then

                Dim lstProductoGrupoACambiar As List(Of producto)
                lstProductoGrupoACambiar = New List(Of producto)


                ' The evaluated list handed to the group lookup starts with only this product.
                Dim lstEvaluados = New List(Of producto)
                lstEvaluados.Add(Prod)
                lstProductoGrupoACambiar = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Prod, lstEvaluados, False)
                If lstProductoGrupoACambiar.Any Then
                    lstProdActualiz.AddRange(lstProductoGrupoACambiar)
                End If
            End If

            'Verifico si tengo que calcular el costo a los productos fabricados
            If ClsEnumerados.Instancia.Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS Then
                Dim ClsStkProd As New modStock.ClsProducto
                ClsStkProd.actualizarCostosProductosFabricados(lstProdActualiz)
            End If

            For Each p In lstProdActualiz
                ' Not forced, so each product is written only if its components differ from the
                ' stored ones.
                ActualizarProductosCalculos(p, dthoy, ListaPrecioId)
                ActualizarProductosPromociones(p, dthoy)
                ActualizarProductosStock(p, dthoy)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes a product's in-memory components for the chosen companies and lists, after saving the
    ''' stored ones to history. Returns True when it wrote, False when nothing changed and forzarAct
    ''' was not set.
    ''' </summary>
    Public Function ActualizarProductosCalculos(ByVal Prod As producto, ByVal fechaHora As Date, ByVal idListaPrecio As Integer, Optional ByVal forzarAct As Boolean = False, Optional ByVal programarAct As Boolean = False, Optional ByVal fechaProgramada As Date = Nothing, Optional empresa_id As Integer = 0) As Boolean
        Dim lstProductoAux As New List(Of producto)
        Dim lstProdCalculo As New List(Of producto_calculo)
        Dim lstProdCalProgramacion As New List(Of producto_calculo_programacion)

        'Carga Empresas para guardar los cambios, en caso de que quiera guardarlo para todas
        Dim lstEmpresas As New List(Of empresa)
        ' The parameter is read with a default of "0"; when it is set, the change is written for
        ' every company.
        Dim Param_MANEJA_MISMO_PRECIO_TODAS_EMPRESAS = parametro.GetValor("MANEJA MISMO PRECIO TODAS EMPRESAS", "0", "Si el cliente a la hora de actualizar el precio actualiza para todas la empresas")
        If Param_MANEJA_MISMO_PRECIO_TODAS_EMPRESAS Then
            lstEmpresas = ClsEnumerados.Instancia.Empresas
        ElseIf empresa_id <> 0 AndAlso ClsEnumerados.Instancia.Empresas.Exists(Function(x) x.id = empresa_id) Then
            lstEmpresas.Add(ClsEnumerados.Instancia.Empresas.Find(Function(x) x.id = empresa_id))
        Else
            lstEmpresas.Add(ClsVariablesSesion.Instancia.Empresa)
        End If

        Dim lstProdCalculoTotal = New List(Of producto_calculo)

        ' Stored components are loaded for this product and the session company,
        ' then filtered as in the search: supplier codes plus the chosen list.
        lstProdCalculoTotal = producto_calculo.FillListByProductoIds(New List(Of Integer) From {Prod.id}, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.Empresa.id)

        lstProdCalculo = lstProdCalculoTotal.Where(Function(pc) pc.Tipo_producto_calculo.vIdentificador = "CODIGO PROV" OrElse
                                                                   pc.lista_precio_id = idListaPrecio).ToList()


        ' The first argument is the in-memory list and the second the stored one, so new in-memory
        ' components or changed values count as changes, and forzarAct writes even without any.
        If TieneCambiosEnComponentes(Prod.lstProductoCalculo, lstProdCalculo) OrElse forzarAct Then
            If Not programarAct Then
                ' Before overwriting, each stored component is reloaded by id and its history
                ' saved for the chosen companies. Scheduled updates skip this, since they insert a
                ' schedule row and do not overwrite the component.
                For Each pc In lstProdCalculo
                    Dim NuevopcHist As New producto_calculo
                    NuevopcHist.FillByproducto_calculo(pc.id, getConn)
                    NuevopcHist.GuardarHistorial(lstEmpresas)
                Next
            End If
            For Each ProdCalculo In Prod.lstProductoCalculo
                For Each Emp In lstEmpresas
                    ' Cost, IVA and freight components are written to every active price list that
                    ' does not depend on another list: two companies and three such lists give six
                    ' writes of one component. With no active lists they are written with list 0;
                    ' other components keep their own list.
                    If (ProdCalculo.Tipo_producto_calculo.tipo = "COSTO BRUTO" Or ProdCalculo.Tipo_producto_calculo.tipo = "IVA" Or ProdCalculo.Tipo_producto_calculo.tipo = "FLETE") Then
                        If ClsEnumerados.Instancia.lstListaPrecioActivas.Count <> 0 Then
                            For Each lp In ClsEnumerados.Instancia.lstListaPrecioActivas.FindAll(Function(x As lista_precio) x.lista_precio_depende_id = 0)
                                ActualizarProductoCalculo(ProdCalculo, Emp, lp.id, programarAct, fechaProgramada)
                            Next
                        Else
                            ActualizarProductoCalculo(ProdCalculo, Emp, , programarAct, fechaProgramada)
                        End If
                    Else
                        ActualizarProductoCalculo(ProdCalculo, Emp, ProdCalculo.lista_precio_id, programarAct, fechaProgramada)
                    End If
                Next
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes one component for one company and list right away, or stores it as a scheduled change
    ''' when programarAct is set.
    ''' </summary>
    Private Sub ActualizarProductoCalculo(ByVal ProductoCalculo As producto_calculo, ByVal Emp As empresa, Optional ByVal listaPrecioId As Integer = 0, Optional ByVal programarAct As Boolean = False, Optional ByVal fechaProgramada As Date = Nothing)
        With ProductoCalculo
            If Not programarAct Then
                ' A company id of 0 keeps the component's own company.
                .empresa_id = If(Emp.id <> 0, Emp.id, .empresa_id)
                .fechahora = ClsMain.FechaHora
                .lista_precio_id = listaPrecioId
                Dim ProductoCalculoBD As New producto_calculo
                ' The same object is written once per company and list, so on every call its id is
                ' taken from the stored row matching the current company and list. That row is
                ' then updated, or deleted when the component is marked "D"; with no match it is
                ' inserted, unless marked "D".
                ProductoCalculoBD = .Existe
                If Not ProductoCalculoBD Is Nothing AndAlso ProductoCalculoBD.id > 0 Then
                    .id = ProductoCalculoBD.id
                    If ProductoCalculo.EstadoFila = "D" Then
                        .Delete(getConn, gettrn)
                    Else
                        .Update(getConn, gettrn)
                    End If
                Else
                    If ProductoCalculo.EstadoFila <> "D" Then
                        .Insert(getConn, gettrn)
                    End If
                End If
            Else
                ' A scheduled change becomes a new schedule row copying the component's values,
                ' with the fixed time fechaProgramada; the component itself is not written.
                Dim pcp As New producto_calculo_programacion
                With pcp
                    .importe = ProductoCalculo.importe
                    .texto = ProductoCalculo.texto
                    .fechahora = ClsMain.FechaHora
                    .fechahora_actualizar = fechaProgramada
                    .define_precio = ProductoCalculo.define_precio
                    .tipo_producto_calculo_id = ProductoCalculo.tipo_producto_calculo_id
                    .producto_id = ProductoCalculo.producto_id
                    .empresa_id = Emp.id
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
    ''' Writes the product's promotion lines when they differ from the lines stored for the session
    ''' company.
    ''' </summary>
    Private Sub ActualizarProductosPromociones(ByVal Prod As producto, ByVal fechaHoraAct As Date)
        Dim lstPromLineaBD As New List(Of promocion_linea)
        lstPromLineaBD = promocion_linea.FillListByProductoEmpresaSesion(Prod.id, getConn)
        ' Lines are written when any line is not stored yet or its discount differs from the
        ' stored one.
        If Prod.lst_Promocion_linea.Exists(Function(pl) Not lstPromLineaBD.Exists(Function(b) b.id = pl.id AndAlso b.descuento = pl.descuento)) Then
            ' Once any line differs, every line of the product is written, not only the changed
            ' ones.
            For Each promoLinea In Prod.lst_Promocion_linea
                With promoLinea
                    .InsertUpdate(getConn, gettrn)
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Updates the stock rows of the product with the sale price and utility worked out from its
    ''' in-memory components; with no stock rows nothing is written.
    ''' </summary>
    Public Sub ActualizarProductosStock(ByVal Prod As producto, ByVal fechaHora As Date)
        Dim lstProdStk As New List(Of producto_stk)
        lstProdStk = producto_stk.FillListToActualizarPrecio(0, "", getConn, Prod.id)
        If lstProdStk.Count > 0 Then
            producto_stk.UpdatePrecioUtilidad(lstProdStk, Prod.ObtenerPrecioVta(Prod.lstProductoCalculo), Prod.ObtenerUtilidad(Prod.lstProductoCalculo), getConn, gettrn)
        End If
    End Sub

    ''' <summary>
    ''' Returns True at the first in-memory component that has no stored row with the same id, as a
    ''' new component with id 0 does, or whose importe, vTipoIvaAdic, moneda_id or texto differs.
    ''' Stored components that are absent from the in-memory list do not count, and an empty
    ''' in-memory list gives False.
    ''' </summary>
    Public Function TieneCambiosEnComponentes(ByVal lstProdCalculo As List(Of producto_calculo), ByVal lstProdCalculoActual As List(Of producto_calculo)) As Boolean
        For Each pcAct In lstProdCalculo
            Dim pc As producto_calculo = lstProdCalculoActual.Find(Function(x As producto_calculo) x.id = pcAct.id)
            If pc IsNot Nothing Then
                If pcAct.importe <> pc.importe OrElse pcAct.vTipoIvaAdic <> pc.vTipoIvaAdic OrElse pcAct.moneda_id <> pc.moneda_id OrElse pcAct.texto <> pc.texto Then
                    Return True
                End If
            Else
                Return True
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Applies the chosen scheduled changes now, inside one transaction. Returns True only when
    ''' every change was applied and committed.
    ''' </summary>
    Public Function ActualizarProductoCalculoProgramacion(ByVal lstProdCalculoProg As List(Of producto_calculo_programacion)) As Boolean
        Dim continuar As Boolean = False
        IniciarTrn()
        Try
            For Each pcp In lstProdCalculoProg
                ' Items not found by id in lstProductoCalculoProgramacion are skipped.
                Dim pcpEnMemoria = lstProductoCalculoProgramacion.Find(Function(x) x.id = pcp.id)
                If pcpEnMemoria IsNot Nothing Then
                    Dim ProductoAActualizar As New producto
                    ' The product is reloaded from the database, so the change is compared against
                    ' its stored state rather than grid data.
                    ProductoAActualizar.FillByproducto(pcpEnMemoria.producto_id, ClsVariablesSesion.Instancia.getConn)
                    'Actualizo/Instancio el producto calculo a actualizar
                    Dim prodCalculo As producto_calculo = ProductoAActualizar.lstProductoCalculo.Find(Function(x As producto_calculo) x.tipo_producto_calculo_id = pcpEnMemoria.tipo_producto_calculo_id)
                    ' When the product has no component of the scheduled type, a new one is added
                    ' so the write inserts it.
                    If prodCalculo Is Nothing Then
                        prodCalculo = New producto_calculo
                        prodCalculo.producto_id = ProductoAActualizar.id
                        prodCalculo.tipo_producto_calculo_id = pcpEnMemoria.tipo_producto_calculo_id
                        ProductoAActualizar.lstProductoCalculo.Add(prodCalculo)
                    End If
                    With prodCalculo
                        .importe = pcpEnMemoria.importe
                        .texto = pcpEnMemoria.texto
                        .define_precio = pcpEnMemoria.define_precio
                        .empresa_id = pcpEnMemoria.empresa_id
                        .moneda_id = pcpEnMemoria.moneda_id
                        .proveedor_id = pcpEnMemoria.proveedor_id
                        .lista_precio_id = pcp.lista_precio_id
                        .adicionales = pcpEnMemoria.adicionales
                    End With
                    'Llamo a la persistencia/actualizacion del producto
                    ActualizarProductosCalculos(ProductoAActualizar, ClsVariablesSesion.Instancia.FechaHora, pcpEnMemoria.lista_precio_id)

                    ' Marco la programacion como actualizada
                    pcpEnMemoria.actualizado = True
                    pcpEnMemoria.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                End If
            Next
            ' The commit comes after the whole loop; any exception rolls back every change, shows
            ' the message and returns False.
            gettrn.Commit()
            continuar = True
        Catch ex As Exception
            gettrn.Rollback()
            MessageBox.Show("Ha ocurrido un error al intentar actualizar los datos." + Chr(13) + Chr(10) + Chr(13) + Chr(10) + ex.Message)
        End Try
        Return continuar
    End Function

    ''' <summary>
    ''' Changes the type, date and amount of one scheduled change and saves it in its own
    ''' transaction. When no item with pcpId is in memory, nothing is updated and False is returned.
    ''' </summary>
    Public Function ModificarProductoCalculoProgramacion(ByVal pcpId As Integer, tipoProdCalculoId As Integer, fechaProg As Date, importe As Decimal) As Boolean
        Dim result As Boolean = False
        IniciarTrn()
        Try
            Dim pcpEnMemoria = lstProductoCalculoProgramacion.Find(Function(x) x.id = pcpId)
            If pcpEnMemoria IsNot Nothing Then
                ' A type id that is not among the known types makes Find return Nothing, so
                ' reading its id throws; the handler below then rolls back and returns False.
                pcpEnMemoria.tipo_producto_calculo_id = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.id = tipoProdCalculoId).id
                pcpEnMemoria.fechahora_actualizar = fechaProg
                pcpEnMemoria.importe = importe
                pcpEnMemoria.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                gettrn.Commit()
                result = True
            End If
        Catch ex As Exception
            gettrn.Rollback()
            MessageBox.Show("Ha ocurrido un error al intentar actualizar los datos." + Chr(13) + Chr(10) + Chr(13) + Chr(10) + ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Deletes the chosen scheduled changes in one transaction; ids not found in memory are
    ''' skipped. Returns True only after the commit.
    ''' </summary>
    Public Function EliminarProductoCalculoProgramacion(ByVal lstProdCalculoProg As List(Of producto_calculo_programacion)) As Boolean
        Dim continuar As Boolean = False
        IniciarTrn()
        Try
            For Each pcp In lstProdCalculoProg
                Dim pcpEnMemoria = lstProductoCalculoProgramacion.Find(Function(x) x.id = pcp.id)
                If pcpEnMemoria IsNot Nothing Then
                    pcpEnMemoria.Delete(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
                End If
            Next
            gettrn.Commit()
            continuar = True
        Catch ex As Exception
            gettrn.Rollback()
            MessageBox.Show("Ha ocurrido un error al intentar eliminar los datos." + Chr(13) + Chr(10) + Chr(13) + Chr(10) + ex.Message)
        End Try

        Return continuar
    End Function

    ''' <summary>
    ''' Entry point for applying pending scheduled changes; it writes the start time to the console
    ''' and then applies them.
    ''' </summary>
    Public Sub ActualizarProductosCalculoProgramacion(ByRef strErrores As String)
        Dim hoy As Date
        hoy = ClsVariablesSesion.Instancia.FechaHora
        Console.WriteLine(String.Format("Inicio: {0}", hoy))
        Console.WriteLine("")
        'Actualizo los Precio/Costo del Component en la/s Lista
        BuscarProductosCalculoProgramacionAActualizar()
    End Sub

    ''' <summary>
    ''' Loads the pending scheduled changes and applies each one to its product as
    ''' ActualizarProductoCalculoProgramacion does, then marks it as applied.
    ''' </summary>
    Private Sub BuscarProductosCalculoProgramacionAActualizar()

        Dim pcEstado As String = "PENDIENTE"
        ' fechaDesde is never assigned, so it holds the minimum Date value when it is passed as
        ' the lower bound; the upper bound is today.
        Dim fechaDesde As Date
        Dim fechaHasta As Date
        fechaHasta = ClsVariablesSesion.Instancia.FechaHoy

        Dim lstPCP As New List(Of producto_calculo_programacion)

        lstPCP = producto_calculo_programacion.FillListByFilter(ClsVariablesSesion.Instancia.getConn, fechaDesde, fechaHasta, pcEstado)
        If lstPCP.Any() Then
            For Each pcp In lstPCP
                Dim ProductoAActualizar As New producto
                ProductoAActualizar.FillByproducto(pcp.producto_id, ClsVariablesSesion.Instancia.getConn)
                'Actualizo/Instancio el producto calculo a actualizar
                Dim prodCalculo As producto_calculo = ProductoAActualizar.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = pcp.tipo_producto_calculo_id)
                If prodCalculo Is Nothing Then
                    prodCalculo = New producto_calculo
                    prodCalculo.producto_id = ProductoAActualizar.id
                    prodCalculo.tipo_producto_calculo_id = pcp.tipo_producto_calculo_id
                    ProductoAActualizar.lstProductoCalculo.Add(prodCalculo)
                End If
                With prodCalculo
                    .importe = pcp.importe
                    .texto = pcp.texto
                    .define_precio = pcp.define_precio
                    .empresa_id = pcp.empresa_id
                    .moneda_id = pcp.moneda_id
                    .proveedor_id = pcp.proveedor_id
                    .lista_precio_id = pcp.lista_precio_id
                    .adicionales = pcp.adicionales
                End With
                'Llamo a la persistencia/actualizacion del producto
                ActualizarProductosCalculos(ProductoAActualizar, ClsVariablesSesion.Instancia.FechaHora, pcp.lista_precio_id, , , , pcp.empresa_id)

                pcp.actualizado = True
                pcp.Update(ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills and returns the cached DataTable for the grid with one row per product, adding a
    ''' column for each component type that appears. listProdAux, when given, replaces lstProducto
    ''' as the source.
    ''' </summary>
    Public Function ProductoCalculosSource(ByRef grilla As DataGridView, ByVal fechaActualizacion? As Date, ByVal idListaPrecio As Integer, ByVal Anterior As Boolean, Optional ByVal pendiente As Boolean = False, Optional ByVal listProdAux As List(Of producto) = Nothing) As DataTable
        Dim lstProdAux As New List(Of producto)
        If listProdAux IsNot Nothing Then
            lstProdAux = listProdAux
        Else
            lstProdAux = lstProducto
        End If

        Dim nombreGrilla As String = grilla.Name
        ' Tables are found by grid name, so each grid keeps its own column set across reloads.
        table = listaTablas.Find(Function(x) x.TableName = nombreGrilla)
        If table Is Nothing Then
            table = New DataTable
            table.TableName = nombreGrilla
            listaTablas.Add(table)
        End If
        ' Fixed columns are created only once per table; component columns added later by
        ' ColumnasCalculos stay for later loads.
        If table.Columns.Count = 0 Then
            CrearColumnasFijas()
        End If
        ' Only the rows are cleared, not the columns.
        table.Rows.Clear()

        ' Promotion columns are hidden and nothing here shows them again, while ColumnasCalculos
        ' makes the component columns visible.
        QuitarColumnasPromocion(grilla)

        Dim r As DataRow

        Dim frmP As New Form
        Dim pbr As New ProgressBar
        Dim lbl As New Label
        frmP = FormularioProgreso(pbr, lbl)
        pbr.Maximum = lstProdAux.Count
        frmP.Show()

        For Each Prod In lstProdAux
            r = table.NewRow()
            'columnas fijas
            r.Item("cod_bar") = Prod.cod_bar
            r.Item("cod_bar_proveedor") = Prod.vCodBarProveedores
            r.Item("descripcion") = Prod.descripcion
            r.Item("StringRubro") = Prod.StringRubro
            r.Item("v_Marca") = Prod.v_Marca
            r.Item("vGrupo") = Prod.vLstGrupo
            ' Both prices start at 0 and are filled in by ColumnasCalculos.
            r.Item("vPrecioActual") = 0
            r.Item("v_FechaUltimaActu") = Prod.v_FechaUltimaActu
            r.Item("vPrecioModificado") = 0
            r.Item("producto_id") = Prod.id
            r.Item("marca_id") = Prod.marca_id
            r.Item("rubro_id") = Prod.rubro_id
            r.Item("grupo_id") = Prod.vGrupoComponenteCosto.id
            ' Whether the price is calculated is judged for the chosen price list.
            r.Item("v_EsPrecioCalculado") = Prod.v_EsPrecioCalculado(idListaPrecio)
            If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
                r.Item("v_Propiedades") = Prod.v_Propiedades
            End If

            'columnas de costos,precios,propiedades
            ColumnasCalculos(grilla, r, Prod, idListaPrecio)
            table.Rows.Add(r)

            pbr.Value += 1
            lbl.Text = "Cargando Productos: " & pbr.Value & " de " & pbr.Maximum
            Application.DoEvents()
        Next

        frmP.Close()

        Return table
    End Function

    ''' <summary>
    ''' Column names must match the items ProductoCalculosSource writes; v_Propiedades depends on
    ''' the same parameter checked there, so the two checks must stay in step.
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
        If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
            table.Columns.Add("v_Propiedades", GetType(String))
        End If
        table.Columns.Add("producto_id", GetType(Integer))
        table.Columns.Add("grupo_id", GetType(Integer))
        table.Columns.Add("marca_id", GetType(String))
        table.Columns.Add("rubro_id", GetType(String))

    End Sub

    ''' <summary>
    ''' Gives the listed columns DisplayIndex 0, 1, 2 and so on in this order; a column that is not
    ''' found takes no slot.
    ''' </summary>
    Public Sub OrdenarColumnas(ByVal grilla As DataGridView)
        Dim nro As Integer = 0
        UbicarSiExiste(grilla, "cod_bar", nro)
        UbicarSiExiste(grilla, "cod_bar_proveedor", nro)
        UbicarSiExiste(grilla, "descripcion", nro)
        UbicarSiExiste(grilla, "v_Marca", nro)
        UbicarSiExiste(grilla, "vGrupo", nro)

        ' Component columns follow in type order; their grid names carry a prefix, so they are
        ' found by the substring rule in UbicarSiExiste.
        For Each tpc In ClsEnumerados.Instancia.lstTipoProductoCalculo.OrderBy(Function(t) t.orden).ToList
            UbicarSiExiste(grilla, tpc.vDescripcionCompletaColumna, nro)
        Next

        UbicarSiExiste(grilla, "vPrecioActual", nro)
        UbicarSiExiste(grilla, "vPrecioModificado", nro)

        ' Promotion columns are found by prefix, and only one column per prefix is moved.
        UbicarSiExiste(grilla, "colPromoPA_", nro)
        UbicarSiExiste(grilla, "colPromoPM_", nro)

        UbicarSiExiste(grilla, "v_FechaUltimaActu", nro)


    End Sub

    ''' <summary>
    ''' Orden advances only when a column was moved: with no cod_bar_proveedor column, cod_bar takes
    ''' 0 and descripcion takes 1.
    ''' </summary>
    Private Sub UbicarSiExiste(ByVal grilla As DataGridView, ByVal NombreCol As String, ByRef Orden As Integer)


        ' A column with exactly this name is preferred; otherwise names match by substring. Only
        ' the matching column with the highest DisplayIndex is moved.
        Dim Coincidentes = grilla.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Name = NombreCol).ToList
        If Coincidentes.Count = 0 Then
            Coincidentes = grilla.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Name.Contains(NombreCol)).ToList
        End If
        If Coincidentes.Count > 0 Then

            Dim Ult As DataGridViewColumn = Coincidentes.OrderByDescending(Function(c) c.DisplayIndex).First

            Ult.DisplayIndex = Orden

            Orden += 1

        End If


    End Sub

    ''' <summary>
    ''' Hides, without removing, every column whose name contains either promotion prefix.
    ''' </summary>
    Public Sub QuitarColumnasPromocion(ByRef grilla As DataGridView)
        For Each c As DataGridViewColumn In grilla.Columns
            If c.Name.Contains("colPromoPA_") Then
                c.Visible = False
            End If
            If c.Name.Contains("colPromoPM_") Then
                c.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds to the row one formatted value per component of the product, creating table and grid
    ''' columns the first time a type appears, then fills the current and modified prices.
    ''' </summary>
    Public Sub ColumnasCalculos(ByRef grilla As DataGridView, ByRef r As DataRow, ByVal Prod As producto, ByVal idListaPrecio As Integer)

        ' Sale price components are left out, and the rest follow the order of their types.
        For Each pcal In Prod.lstProductoCalculo.Where(Function(p) p.Tipo_producto_calculo.tipo <> "PRECIO VENTA").OrderBy(Function(p) p.Tipo_producto_calculo.orden).ToList
            Dim nombreCol As String = pcal.Tipo_producto_calculo.vDescripcionCompletaColumna
            ' The first product with a type adds the table column and a bound grid column; cells
            ' of that column stay DBNull in rows of earlier products.
            If Not table.Columns.Contains("vCalculo_" & nombreCol) Then
                table.Columns.Add("vCalculo_" & nombreCol, GetType(String))
                Dim c As New DataGridViewColumn
                With c
                    .DataPropertyName = "vCalculo_" & nombreCol
                    .Name = "colCalculo_" & nombreCol
                    .HeaderText = pcal.Tipo_producto_calculo.vDescripcionCompleta
                    ' The cell template is taken from grid column 1, so the grid needs at least
                    ' two columns; the new column goes just before the last one.
                    .CellTemplate = grilla.Columns(1).CellTemplate
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    .DefaultCellStyle = grilla.DefaultCellStyle.Clone()
                    .DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular)
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .SortMode = DataGridViewColumnSortMode.Automatic
                End With
                grilla.Columns.Insert(grilla.Columns.Count - 1, c)
            End If
            grilla.Columns("colCalculo_" & nombreCol).Visible = True
            ' Gross cost and amount-type components are shown in currency format. Text components
            ' pass their string through "{0:n}", which leaves a string as it is; the rest show
            ' vImporte in number format.
            If pcal.Tipo_producto_calculo.tipo.ToLower = "costo bruto" Then
                r.Item("vCalculo_" & nombreCol) = String.Format("{0:c}", pcal.importe)
            ElseIf pcal.Tipo_producto_calculo.formacalculo.ToLower = "importe" Then
                r.Item("vCalculo_" & nombreCol) = String.Format("{0:c}", pcal.importe)
            ElseIf pcal.Tipo_producto_calculo.formacalculo.ToLower = "Texto".ToLower Then
                r.Item("vCalculo_" & nombreCol) = String.Format("{0:n}", pcal.texto)
            Else
                r.Item("vCalculo_" & nombreCol) = String.Format("{0:n}", pcal.vImporte)
            End If
        Next

        ' When any component type contains "BONIF", a net cost column shows ObtenerCostoBruto of
        ' the product's components.
        If Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.Contains("BONIF")) IsNot Nothing Then
            If Not table.Columns.Contains("vCalculo_costoBrutoBonif") Then
                table.Columns.Add("vCalculo_costoBrutoBonif", GetType(String))
                Dim c As New DataGridViewColumn
                With c
                    .DataPropertyName = "vCalculo_costoBrutoBonif"
                    .Name = "vCalculo_costoBrutoBonif"
                    .HeaderText = "Costo Neto"
                    .CellTemplate = grilla.Columns(1).CellTemplate
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    .DefaultCellStyle = grilla.DefaultCellStyle.Clone()
                    .DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular)
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .SortMode = DataGridViewColumnSortMode.Automatic
                End With
                grilla.Columns.Insert(grilla.Columns.Count - 1, c)
            End If
            grilla.Columns("vCalculo_costoBrutoBonif").Visible = True
            r.Item("vCalculo_costoBrutoBonif") = String.Format("{0:c}", Prod.ObtenerCostoBruto(Prod.lstProductoCalculo))
        End If

        'Calculo Precio Actual
        r.Item("vPrecioActual") = Prod.ObtenerPrecioActual(Prod, idListaPrecio)

        Dim lpActiva As lista_precio
        lpActiva = ClsEnumerados.Instancia.lstListaPrecioActivas.Find(Function(x) x.id = idListaPrecio)
        ' For a price list that depends on another list, the product's component list is set to
        ' Nothing before the modified price is read; this changes the product object itself, not
        ' only the row.
        If lpActiva IsNot Nothing AndAlso lpActiva.lista_precio_depende_id <> 0 Then
            Prod.lstProductoCalculo = Nothing
        End If
        r.Item("vPrecioModificado") = Prod.ObtenerPrecioVta(Prod.lstProductoCalculo, False, , idListaPrecio)


    End Sub

    ''' <summary>
    ''' Builds a detached grid whose headers describe the import layout: cod_bar, one column per
    ''' component type in type order, and one per category promotion. The grid is not shown; only
    ''' its columns are used.
    ''' </summary>
    Public Function ArmarGrillaFormatos(ByVal celdatemplate As DataGridViewCell) As DataGridView
        Dim grilla As New DataGridView
        Dim col As New DataGridViewColumn
        Dim Index As Integer
        With col
            .DataPropertyName = "cod_bar"
            .Name = "cod_bar"
            .HeaderText = "cod_bar"
            .SortMode = DataGridViewColumnSortMode.Automatic
            .CellTemplate = celdatemplate
        End With
        Index = grilla.Columns.Count
        grilla.Columns.Insert(Index, col)
        Dim lstTPC As New List(Of tipo_producto_calculo)
        lstTPC = ClsEnumerados.Instancia.lstTipoProductoCalculo
        For Each tpc In lstTPC.OrderBy(Function(t) t.orden)
            col = New DataGridViewColumn
            With col
                .DataPropertyName = tpc.tipo & "-" & tpc.formacalculo
                .Name = tpc.descripcion & "_" & tpc.id
                ' Headers swap spaces for underscores and drop dots, so "Costo Br." becomes
                ' "Costo_Br" and "Bonif. 1" becomes "Bonif_1", the column names ImportarExcel
                ' reads.
                .HeaderText = (tpc.descripcion).Replace(" ", "_").Replace(".", "")
                .SortMode = DataGridViewColumnSortMode.Automatic
                .CellTemplate = celdatemplate
            End With
            Index = grilla.Columns.Count
            grilla.Columns.Insert(Index, col)
        Next

        ' First requires at least one component type; an empty type list throws here.
        Dim orden As Integer = lstTPC.OrderByDescending(Function(t) t.orden).Select(Function(t) t).First.orden + 1


        Dim lstPromo As New List(Of promocion)
        lstPromo = CargarListaPromocionCategoria()
        For Each p As promocion In lstPromo
            col = New DataGridViewColumn
            With col
                .DataPropertyName = p.descripcion & "-PORCENTAJE"
                .Name = "Bonif." & p.descripcion & "_" & p.id
                ' A promotion named "Precio Mayorista" gets the header "Precio_Mayorista_(%)", the
                ' column ImportarExcel maps back to that promotion.
                .HeaderText = (p.descripcion & " (%)").Replace(" ", "_").Replace(".", "")
                .SortMode = DataGridViewColumnSortMode.Automatic
                .CellTemplate = celdatemplate
            End With
            Index = grilla.Columns.Count
            grilla.Columns.Insert(Index, col)
            orden += 1
        Next

        Return grilla
    End Function

    ''' <summary>
    ''' Loads prices from an imported sheet into lstProducto, with one product per row and each
    ''' filled cell turned into a component or a promotion line. Nothing is written to the database
    ''' here.
    ''' </summary>
    Public Sub ImportarExcel(ByVal T As DataTable)
        Dim cod_bar As String = ""
        Dim ColFaltante As String = ""
        ' Every required column is checked before anything changes; a missing one throws, and
        ' lstProducto is left untouched.
        ColFaltante = ControlarColumnas(T)
        If ColFaltante.Length = 0 Then
            ' The list is cleared before the rows are read, so an unknown bar code partway through
            ' leaves only the rows before it.
            lstProducto.Clear()

            For Each row As DataRow In T.Rows
                cod_bar = row("cod_bar")
                Dim Prod As New producto
                ' The bar code is looked up with a "0" prefix, and an id of 0 means no product was
                ' found.
                Prod.FillproductoByCodBar("0" & cod_bar, ClsVariablesSesion.Instancia.getConn)
                If Prod.id = 0 Then
                    Throw New Exception("No se encontró el producto con el codigo de barra " & cod_bar & ". Por favor corregir para poder procesar.")
                End If

                ' Empty cells are skipped, so the product keeps its existing value for that
                ' component.
                If Not row.IsNull("Costo_Br") Then
                    NuevoComponentePrecio(Prod, "Costo Br.", row("Costo_Br"), True)
                End If
                If Not row.IsNull("Bonif_1") Then
                    NuevoComponentePrecio(Prod, "Bonif. 1", row("Bonif_1"), True)
                End If
                If Not row.IsNull("Bonif_2") Then
                    NuevoComponentePrecio(Prod, "Bonif. 2", row("Bonif_2"), True)
                End If
                If Not row.IsNull("Bonif_3") Then
                    NuevoComponentePrecio(Prod, "Bonif. 3", row("Bonif_3"), True)
                End If
                If Not row.IsNull("Bonif_4") Then
                    NuevoComponentePrecio(Prod, "Bonif. 4", row("Bonif_4"), True)
                End If
                If Not row.IsNull("Iva") Then
                    NuevoComponentePrecio(Prod, "Iva", row("Iva"), True)
                End If
                If Not row.IsNull("Flete_%") Then
                    NuevoComponentePrecio(Prod, "Flete %", row("Flete_%"), True)
                End If
                If Not row.IsNull("Flete_$") Then
                    NuevoComponentePrecio(Prod, "Flete $", row("Flete_$"), True)
                End If
                If Not row.IsNull("Costo_Finan_%") Then
                    NuevoComponentePrecio(Prod, "Costo Finan. %", row("Costo_Finan_%"), True)
                End If
                If Not row.IsNull("Utilidad") Then
                    NuevoComponentePrecio(Prod, "Utilidad", row("Utilidad"), True)
                End If
                If Not row.IsNull("Precio_Mayorista_(%)") Then
                    ' The wholesale price column becomes a promotion line rather than a price
                    ' component.
                    NuevoComponentePrecio(Prod, "Precio Mayorista", row("Precio_Mayorista_(%)"), False)
                End If

                lstProducto.Add(Prod)
            Next
        Else
            Throw New Exception("Error en el formato Excel. Falta la columna " & ColFaltante & ". Por favor corregir para poder procesar.")
        End If
    End Sub

    ''' <summary>
    ''' Makes the sale price (fijar True) or the utility (fijar False) the component that defines
    ''' the price, for each selected row's product and the group members that follow it, and
    ''' force-writes them.
    ''' </summary>
    Friend Sub FijarPrecioVenta(ByVal filas As DataGridViewSelectedRowCollection, ByVal idListaPrecio As Integer, ByVal fijar As Boolean, Optional ByVal programarAct As Boolean = False, Optional fechaProgramada As Date = Nothing)
        Dim frmP As New Form
        Dim pbr As New ProgressBar
        Dim lbl As New Label
        frmP = FormularioProgreso(pbr, lbl)
        pbr.Maximum = filas.Count
        frmP.Show()
        Dim lstProductos As New List(Of producto)
        Dim lstIdsAnalizados As New List(Of producto)
        If fijar Then
            For Each filaDGV As DataGridViewRow In filas
                With filaDGV
                    Producto = lstProducto.Where(Function(pr As producto) pr.id = filaDGV.Cells("producto_id").Value).First
                    lstProductos.Clear()
                    lstProductos.Add(Producto)
                    ' Products already handled; a product reached through a group is skipped by
                    ' later group lookups.
                    lstIdsAnalizados.Add(Producto)
                    Dim fechaHoraActual As Date = ClsMain.FechaHora
                    Dim lstEmpresas As New List(Of empresa)
                    Dim Param_MANEJA_MISMO_PRECIO_TODAS_EMPRESAS = parametro.GetValor("MANEJA MISMO PRECIO TODAS EMPRESAS", "0", "Si el cliente a la hora de actualizar el precio actualiza para todas la empresas")
                    If Param_MANEJA_MISMO_PRECIO_TODAS_EMPRESAS Then
                        lstEmpresas = ClsEnumerados.Instancia.Empresas
                    Else
                        lstEmpresas.Add(ClsVariablesSesion.Instancia.Empresa)
                    End If
                    If Producto.vGrupoComponenteCosto.id > 0 Then

                        ' Records which of the product's component types the group lists as
                        ' updatable, before the group members are gathered.
                        Producto.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar = Producto.lstProductoCalculo.Where(Function(x)
                                                                                                                              Return Producto.vGrupoComponenteCosto.vlstComponentesGrupoActualizables.Exists(Function(y) y = x.Tipo_producto_calculo.tipo)
                                                                                                                          End Function).Select(Function(x) x.Tipo_producto_calculo).ToList()

                        Dim lstProductoGrupoACambiar As List(Of producto)
                        lstProductoGrupoACambiar = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Producto, lstIdsAnalizados, True)
                        If lstProductoGrupoACambiar.Any Then
                            lstProductos.AddRange(lstProductoGrupoACambiar)
                            lstIdsAnalizados.AddRange(lstProductoGrupoACambiar)
                        End If
                    End If

                    For Each Prod In lstProductos

                        ' Only products whose price is calculated, or that have no defining
                        ' component, are switched to a fixed sale price.
                        If Prod.v_EsPrecioCalculado OrElse Not Prod.lstProductoCalculo.Exists(Function(x) x.define_precio = True) Then

                            Dim ProdCalculoPV = Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "PRECIO VENTA")
                            If ProdCalculoPV IsNot Nothing AndAlso ProdCalculoPV.id > 0 Then
                                ' The stored sale price component gets the price the current
                                ' components give, worked out before any defining flag changes.
                                ProdCalculoPV.importe = Producto.ObtenerPrecioVta(Prod.lstProductoCalculo, False, , idListaPrecio)
                            Else
                                ProdCalculoPV = New producto_calculo
                                With ProdCalculoPV
                                    .fechahora = fechaHoraActual
                                    .lista_precio_id = idListaPrecio
                                    .producto_id = Prod.id
                                    .empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                                    .tipo_producto_calculo_id = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo = "PRECIO VENTA").id
                                    ' The currency comes from the first component of the row's
                                    ' product, or 1 when it has none.
                                    .moneda_id = If(Producto.lstProductoCalculo.Any, Producto.lstProductoCalculo.First.moneda_id, 1)
                                    .importe = Producto.ObtenerPrecioVta(Prod.lstProductoCalculo, False, , idListaPrecio)
                                End With
                                Prod.lstProductoCalculo.Add(ProdCalculoPV)
                            End If

                            ' Only the first defining component loses its flag, and the sale price
                            ' then defines the price.
                            If Prod.lstProductoCalculo.Exists(Function(x) x.define_precio = True) Then
                                Prod.lstProductoCalculo.Find(Function(x) x.define_precio = True).define_precio = False
                            End If
                            ProdCalculoPV.define_precio = True
                            ' Forced, since switching the defining component may leave every value
                            ' the same.
                            ActualizarProductosCalculos(Prod, fechaHoraActual, idListaPrecio, True, programarAct, fechaProgramada)
                        End If

                    Next

                    pbr.Value += 1
                    lbl.Text = "Cargando Productos: " & pbr.Value & " de " & pbr.Maximum
                    Application.DoEvents()
                End With
            Next
        Else
            ' Utility branch: the utility component becomes the one that defines the price.
            For Each filaDGV As DataGridViewRow In filas
                With filaDGV
                    Producto = lstProducto.Where(Function(pr As producto) pr.id = filaDGV.Cells("producto_id").Value).First
                    Dim fechaHoraActual As Date = ClsMain.FechaHora
                    lstProductos.Clear()
                    lstProductos.Add(Producto)
                    lstIdsAnalizados.Add(Producto)

                    If Producto.vGrupoComponenteCosto.id > 0 Then

                        Producto.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar = Producto.lstProductoCalculo.Where(Function(x)
                                                                                                                              Return Producto.vGrupoComponenteCosto.vlstComponentesGrupoActualizables.Exists(Function(y) y = x.Tipo_producto_calculo.tipo)
                                                                                                                          End Function).Select(Function(x) x.Tipo_producto_calculo).ToList()

                        Dim lstProductoGrupoACambiar As List(Of producto)
                        lstProductoGrupoACambiar = modStock.ClsProductoGrupo.ObtenerProdParaActualizar(Producto, lstIdsAnalizados, True)
                        If lstProductoGrupoACambiar.Any Then
                            lstProductos.AddRange(lstProductoGrupoACambiar)
                            lstIdsAnalizados.AddRange(lstProductoGrupoACambiar)
                        End If
                    End If

                    For Each Prod In lstProductos

                        If Prod.lstProductoCalculo.Exists(Function(x) x.Tipo_producto_calculo.tipo = "UTILIDAD") Then

                            ' When the price is not calculated and positive, the utility
                            ' percentage is worked back from the current price: price 150, gross
                            ' cost 100 and IVA 20 leave 30 over a base of 120, which is 25%.
                            If Not Prod.v_EsPrecioCalculado AndAlso Prod.vPrecioVta > 0 Then

                                Dim ImportePrecioVta As Decimal
                                Dim ImporteNoUt As Decimal
                                Dim CtoBruto As Decimal
                                Dim Iva As Decimal
                                Dim Impuesto As Decimal
                                Dim Flete As Decimal
                                Dim flteprcn As Decimal
                                Dim Utilidad As Decimal
                                ImportePrecioVta = Prod.ObtenerPrecioVta(Prod.lstProductoCalculo, False, , idListaPrecio)
                                CtoBruto = Prod.ObtenerCostoBruto(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                Dim CtoConIva As String = parametro.GetValor("FORMULA PRECIO VENTA CON IMPUESTOS", "1", "1=El sistema TIENE en cuenta los impuestos para calcular el precio de venta de un producto. Precio=(Costo+Iva)*Utilidad. 0=No tiene en cuenta. Precio=Costo*Utilidad.")
                                ' IVA and luxury tax join the base only when the parameter is "1";
                                ' otherwise they stay 0.
                                If CtoConIva = "1" Then
                                    Iva = Prod.ObtenerIVA(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                    Impuesto = Prod.ObtenerSUNTUARIO(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                End If
                                flteprcn = Prod.ObtenerFletePorcentaje(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                Flete = Prod.ObtenerFleteImporte(Prod.lstProductoCalculo, True, , , idListaPrecio)
                                ImporteNoUt = CtoBruto + Iva + Impuesto + Flete + flteprcn
                                Utilidad = ImportePrecioVta - ImporteNoUt
                                Dim UtilidadPorcentaje As Decimal
                                ' A zero base leaves the percentage at 0 instead of dividing.
                                If ImporteNoUt <> 0 Then
                                    UtilidadPorcentaje = (Utilidad * 100) / ImporteNoUt
                                End If
                                Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "UTILIDAD").importe = UtilidadPorcentaje

                            End If
                            ' The utility component is marked as defining even when its percentage
                            ' was not recalculated.
                            Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "UTILIDAD").define_precio = True

                        Else
                            ' A product without a utility component gets a new one, marked as
                            ' defining and filled with the recalculated percentage when it
                            ' applies, or 0.
                            Dim newpcUtilidad As New producto_calculo
                            With newpcUtilidad
                                .fechahora = fechaHoraActual
                                .lista_precio_id = idListaPrecio
                                .producto_id = Prod.id
                                .empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                                .tipo_producto_calculo_id = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo = "UTILIDAD").id
                                .moneda_id = If(Prod.lstProductoCalculo.Any, Prod.lstProductoCalculo.First.moneda_id, 1)
                                .define_precio = True
                            End With
                            If Not Prod.v_EsPrecioCalculado AndAlso Prod.vPrecioVta > 0 Then

                                Dim ImportePrecioVta As Decimal
                                Dim ImporteNoUt As Decimal
                                Dim CtoBruto As Decimal
                                Dim Iva As Decimal
                                Dim Impuesto As Decimal
                                Dim Flete As Decimal
                                Dim flteprcn As Decimal
                                Dim Utilidad As Decimal
                                ImportePrecioVta = Prod.ObtenerPrecioVta(Prod.lstProductoCalculo, False, , idListaPrecio)
                                CtoBruto = Prod.ObtenerCostoBruto(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                Dim CtoConIva As String = parametro.GetValor("FORMULA PRECIO VENTA CON IMPUESTOS", "1", "1=El sistema TIENE en cuenta los impuestos para calcular el precio de venta de un producto. Precio=(Costo+Iva)*Utilidad. 0=No tiene en cuenta. Precio=Costo*Utilidad.")
                                If CtoConIva = "1" Then
                                    Iva = Prod.ObtenerIVA(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                    Impuesto = Prod.ObtenerSUNTUARIO(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                End If
                                flteprcn = Prod.ObtenerFletePorcentaje(Prod.lstProductoCalculo, False, , , idListaPrecio)
                                Flete = Prod.ObtenerFleteImporte(Prod.lstProductoCalculo, True, , , idListaPrecio)
                                ImporteNoUt = CtoBruto + Iva + Impuesto + Flete + flteprcn
                                Utilidad = ImportePrecioVta - ImporteNoUt
                                Dim UtilidadPorcentaje As Decimal
                                If ImporteNoUt <> 0 Then
                                    UtilidadPorcentaje = (Utilidad * 100) / ImporteNoUt
                                End If
                                newpcUtilidad.importe = UtilidadPorcentaje
                            End If
                            Prod.lstProductoCalculo.Add(newpcUtilidad)
                        End If

                        ' The sale price component stops defining the price, so the utility one is
                        ' the one that does.
                        If Prod.lstProductoCalculo.Exists(Function(x) x.define_precio = True AndAlso x.Tipo_producto_calculo.tipo = "PRECIO VENTA") Then
                            Prod.lstProductoCalculo.Find(Function(x) x.define_precio = True AndAlso x.Tipo_producto_calculo.tipo = "PRECIO VENTA").define_precio = False
                        End If

                        ActualizarProductosCalculos(Prod, fechaHoraActual, idListaPrecio, True, programarAct, fechaProgramada)

                    Next

                    pbr.Value += 1
                    lbl.Text = "Cargando Productos: " & pbr.Value & " de " & pbr.Maximum
                    Application.DoEvents()
                End With
            Next

        End If
        frmP.Close()

    End Sub

    ''' <summary>
    ''' Sets or adds the component whose type description equals tipo, or, when esProductoCalculo is
    ''' False, the promotion line of the category promotion with that description.
    ''' </summary>
    Private Sub NuevoComponentePrecio(ByVal Prod As producto, ByVal tipo As String, ByVal importe As Decimal, ByVal esProductoCalculo As Boolean)
        If esProductoCalculo Then
            Dim prodcalculo As New producto_calculo
            ' Components are matched by their type's description, the same text ImportarExcel
            ' passes, such as "Costo Br.".
            If Prod.lstProductoCalculo.Count > 0 AndAlso Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.descripcion = tipo) IsNot Nothing Then
                prodcalculo = Prod.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.descripcion = tipo)
                prodcalculo.fechahora = ClsMain.FechaHora
                prodcalculo.importe = importe
                ' The currency is always set to 1, both for existing and for new components.
                prodcalculo.moneda_id = 1
            Else
                prodcalculo.producto_id = Prod.id
                prodcalculo.tipo_producto_calculo_id = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.descripcion = tipo).id
                prodcalculo.Tipo_producto_calculo = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.descripcion = tipo)
                prodcalculo.fechahora = ClsMain.FechaHora
                prodcalculo.moneda_id = 1
                ' New components are marked "N".
                prodcalculo.EstadoFila = "N"
                prodcalculo.importe = importe
                Prod.lstProductoCalculo.Add(prodcalculo)
            End If
        Else
            Dim promo As New promocion
            ' A description that is not among the category promotions leaves promo as Nothing, and
            ' reading its id below then throws.
            promo = CargarListaPromocionCategoria().Find(Function(x) x.descripcion = tipo)
            Dim prodPromo As New promocion_linea
            If Prod.lst_Promocion_linea.Count > 0 AndAlso Prod.lst_Promocion_linea.Find(Function(x) x.promocion_id = promo.id) IsNot Nothing Then
                prodPromo = Prod.lst_Promocion_linea.Find(Function(x) x.promocion_id = promo.id)
                prodPromo.descuento = importe
            Else
                prodPromo.producto_id = Prod.id
                prodPromo.Producto = Prod
                prodPromo.promocion_id = promo.id
                prodPromo.descripcion = Prod.descripcion + " - " + tipo
                ' New lines are percentage discounts, with the cell value as the discount.
                prodPromo.tipo = "PORCENTAJE"
                prodPromo.descuento = importe
                prodPromo.EstadoFila = "N"
                Prod.lst_Promocion_linea.Add(prodPromo)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the first missing column in this fixed order, or "" when all exist. A missing bar
    ''' code column is reported as "cod_bar".
    ''' </summary>
    Private Function ControlarColumnas(ByVal Ta As DataTable) As String
        With Ta
            If Not .Columns.Contains("cod_bar") Then
                Return "cod_bar"
            ElseIf Not .Columns.Contains("Costo_Br") Then
                Return "Costo_Br"
            ElseIf Not .Columns.Contains("Bonif_1") Then
                Return "Bonif_1"
            ElseIf Not .Columns.Contains("Bonif_2") Then
                Return "Bonif_2"
            ElseIf Not .Columns.Contains("Bonif_3") Then
                Return "Bonif_3"
            ElseIf Not .Columns.Contains("Bonif_4") Then
                Return "Bonif_4"
            ElseIf Not .Columns.Contains("Iva") Then
                Return "Iva"
            ElseIf Not .Columns.Contains("Flete_%") Then
                Return "Flete_%"
            ElseIf Not .Columns.Contains("Flete_$") Then
                Return "Flete_$"
            ElseIf Not .Columns.Contains("Costo_Finan_%") Then
                Return "Costo_Finan_%"
            ElseIf Not .Columns.Contains("Utilidad") Then
                Return "Utilidad"
            ElseIf Not .Columns.Contains("Precio_Mayorista_(%)") Then
                Return "Precio_Mayorista_(%)"
            End If
            Return ""
        End With
    End Function

    ''' <summary>
    ''' Fills and returns the cached DataTable for the schedule grid with one row per scheduled
    ''' change, showing the current value next to the scheduled one.
    ''' </summary>
    Public Function ProductoCalculoProgramacionSource(ByRef grilla As DataGridView) As DataTable
        Dim prodAux As New List(Of producto)

        Dim lstIDProductos As List(Of Integer) = lstProductoCalculoProgramacion.Select(Function(pcp) pcp.producto_id).Distinct.Distinct.ToList
        prodAux = producto.FillListByIds(lstIDProductos, getConn())

        Dim nombreGrilla As String = grilla.Name
        table = listaTablas.Find(Function(x) x.TableName = nombreGrilla)
        If table Is Nothing Then
            table = New DataTable
            table.TableName = nombreGrilla
            listaTablas.Add(table)
        End If
        If table.Columns.Count = 0 Then
            ' The fixed columns are created only once per cached table.
            CrearColumnasFijasProductoCalculoProgramacion()
        End If
        table.Rows.Clear()

        Dim r As DataRow

        Dim frmP As New Form
        Dim pbr As New ProgressBar
        Dim lbl As New Label
        frmP = FormularioProgreso(pbr, lbl)
        pbr.Maximum = lstProductoCalculoProgramacion.Count
        frmP.Show()

        For Each ProdCalcProg In lstProductoCalculoProgramacion
            Dim ProdCalcProgNw As producto_calculo_programacion = ProdCalcProg
            r = table.NewRow()
            'columnas fijas
            r.Item("Actualizado") = ProdCalcProg.actualizado
            r.Item("fechahora_actualizar") = ProdCalcProg.fechahora_actualizar
            r.Item("StrCodBar") = ProdCalcProg.Producto.cod_bar
            r.Item("StrCodBarProveedor") = ProdCalcProg.Producto.vCodBarProveedores
            r.Item("StrDescripcionProducto") = ProdCalcProg.Producto.descripcion
            r.Item("StrRubro") = ProdCalcProg.Producto.StringRubro
            r.Item("StrMarca") = ProdCalcProg.Producto.v_Marca
            r.Item("vGrupo") = ProdCalcProg.Producto.vLstGrupo
            r.Item("StrTipoProductoCalculo") = ProdCalcProg.Tipo_producto_calculo.descripcion
            ' The current value is that of the product component with the scheduled type, or 0
            ' when the product has none; both are stored as strings.
            Dim pc As producto_calculo = ProdCalcProg.Producto.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = ProdCalcProgNw.tipo_producto_calculo_id)
            Dim v_Valor As String = ""
            If pc IsNot Nothing Then
                v_Valor = pc.importe
            Else
                v_Valor = 0
            End If
            r.Item("ValorActual") = v_Valor
            r.Item("ValorActualizar") = ProdCalcProg.importe
            r.Item("producto_id") = ProdCalcProg.producto_id
            r.Item("producto_calculo_programacion_id") = ProdCalcProg.id
            r.Item("marca_id") = ProdCalcProg.Producto.marca_id
            r.Item("rubro_id") = ProdCalcProg.Producto.rubro_id
            r.Item("grupo_id") = ProdCalcProg.Producto.vGrupoComponenteCosto.id
            ' Whether the price is calculated is judged with list id 0 here.
            r.Item("vEsPrecioCalculado") = ProdCalcProg.Producto.v_EsPrecioCalculado(0)
            If cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO Then
                r.Item("vPropiedades") = ProdCalcProg.Producto.v_Propiedades
            End If
            table.Rows.Add(r)

            pbr.Value += 1
            lbl.Text = "Cargando Productos: " & pbr.Value & " de " & pbr.Maximum
            Application.DoEvents()
        Next

        frmP.Close()


        Return table
    End Function

    ''' <summary>
    ''' Column names must match the items ProductoCalculoProgramacionSource writes; vPropiedades
    ''' depends on the same parameter checked there.
    ''' </summary>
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
    ''' Groups the scheduled changes by product and then by scheduled time, and builds the grid
    ''' source from one product entry per group.
    ''' </summary>
    Public Function getSourceProductoCalculoProgramacion()
        Dim lstIDProductos As List(Of Integer) = lstProductoCalculoProgramacion.Select(Function(pcp) pcp.producto_id).Distinct.Distinct.ToList
        Dim prodAux As New List(Of producto)
        prodAux = producto.FillListByIds(lstIDProductos, ClsVariablesSesion.Instancia.getConn)
        Dim lstProds As New List(Of producto)
        ' A product with changes at two different times gives two entries, each carrying only its
        ' own group of changes.
        For Each ProdGrupby In lstProductoCalculoProgramacion.GroupBy(Function(p) p.producto_id).ToList
            For Each pcpGruop In ProdGrupby.ToList.GroupBy(Function(x) x.fechahora_actualizar).ToList()
                Dim Prod = pcpGruop.ToList().First().Producto
                Prod.lstProductoCalculoProgramacion = pcpGruop.ToList()
                lstProds.Add(Prod)
            Next

        Next
        Dim result = producto.getSourceProductoCalculoProgramacion(lstProds)

        Return result

    End Function

#End Region


End Class
