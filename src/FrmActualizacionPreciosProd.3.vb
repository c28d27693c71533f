' The Load handler prepares a bulk product price update screen. It styles the form, fills the
' filter and option combos from the cached lists in ClsEnumerados.Instancia, then binds the
' product grid through bgsProducto. It can also run a first search. The order matters:
' cbxListaPrecio must be bound before chklListasPrecio and before the grid source is built,
' because both read its current selection.
Imports modVentas.ClsVenta
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modPermisos
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.UI

Partial Public Class FrmActualizacionPreciosProd
    Inherits System.Windows.Forms.Form

#Region "EVENTOS"
    Private Sub FrmActualizacionPreciosProd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        AgregarPestanias()

        ' Only the columns defined on the grid are shown, so the fields returned later cannot add
        ' columns of their own.
        dgvProductos.AutoGenerateColumns = False

        With cbxRubPadres
            .ValueMember = "id"
            .DisplayMember = "DescripcionModif"
            .DataSource = ClsEnumerados.Instancia.TreeRubros(True, Nothing)
        End With

        With cbxMarca
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            ' Only brands whose pertenece is "PRODUCTO" are listed, sorted by description;
            ' SelectedValue 0 picks the entry with id 0 if there is one.
            .DataSource = ClsEnumerados.Instancia.TodasMarcasActivas(True).FindAll(Function(x) x.pertenece = "PRODUCTO").OrderBy(Function(marca) marca.descripcion).ToList
            .SelectedValue = 0
        End With

        With cbxTipoCalculo
            .ValueMember = "id"
            .DisplayMember = "vDescripcionCompleta"
            ' Calculation types of tipo "CODIGO" are left out here, though their existence still
            ' controls pnlProveedor below.
            .DataSource = ClsEnumerados.Instancia.lstTipoProductoCalculo.FindAll(Function(x) x.tipo <> "CODIGO")
        End With

        With cbxTipoPromocion
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            .DataSource = Cls.CargarListaPromocionCategoria
        End With

        With cbxIva
            .ValueMember = "id"
            .DisplayMember = "v_nombre"
            ' Like with no wildcard characters works as an exact match, so only taxes whose
            ' lowercased group is "iva" and whose type is "debito" are listed.
            .DataSource = ClsEnumerados.Instancia.lst_impuesto.FindAll(Function(x) x.grupo.ToLower Like "iva" And x.tipo.ToLower = "debito")
        End With

        Dim lst_ListaPrecio As New List(Of lista_precio)
        With lst_ListaPrecio
            .AddRange(ClsEnumerados.Instancia.lstListaPrecio.Where(Function(l) Not l.vBaja).Select(Function(l) l).ToList)
        End With

        With cbxListaPrecio
            .ValueMember = "id"
            .DisplayMember = "nombre"
            .DataSource = ClsEnumerados.Instancia.lstListaPrecio.Where(Function(l) Not l.vBaja).Select(Function(l) l).OrderBy(Function(l) l.orden).ToList
            ' Visibility checks the full list, including lists marked vBaja, not only the active
            ' ones bound above.
            .Visible = ClsEnumerados.Instancia.lstListaPrecio.Any()
            lblListaPrecio.Visible = .Visible
            lblListaSeleccionada.Visible = .Visible
            pnlListaPrecio.Visible = .Visible
        End With
        FuncUtiles.cbxAjustaAncho(cbxListaPrecio)

        With chklListasPrecio
            .ValueMember = "id"
            .DisplayMember = "nombre"
            ' Offers the other active lists that depend on no list, and leaves out the one
            ' selected in cbxListaPrecio.
            .DataSource = ClsEnumerados.Instancia.lstListaPrecio.Where(Function(l) Not l.vBaja AndAlso l.id <> cbxListaPrecio.SelectedItem.id AndAlso l.lista_precio_depende_id = 0).Select(Function(l) l).OrderBy(Function(l) l.orden).ToList
            .Visible = ClsEnumerados.Instancia.lstListaPrecio.Any()
            pnlListasPrecios.Visible = .Visible
        End With

        With cbxFiltros
            .Items.Add("TODOS")
            .Items.Add("Sin Precio Vta.")
            .SelectedIndex = 0
        End With

        txtColor.BackColor = colorPrecioVtaMenor

        cbxOperacion.SelectedIndex = 0
        rbtNoRedondear.Checked = True

        lblCantidadProdSeleccionados.Text = ""

        ' With this text the flag passed below is False; only "ANTERIOR" makes it True.
        cbxFechaActualizacion.Text = "NO FILTRAR"

        ' The date is passed only while dtpFechaActualizacion is visible, otherwise Nothing. The
        ' grid is bound once bgsProducto holds the table, so its columns find their fields.
        bgsProducto.DataSource = Cls.ProductoCalculosSource(dgvProductos, IIf(dtpFechaActualizacion.Visible, dtpFechaActualizacion.Value, Nothing), CInt(cbxListaPrecio.SelectedValue), IIf(cbxFechaActualizacion.Text = "ANTERIOR", True, False), False, Nothing)
        dgvProductos.DataSource = bgsProducto
        txtImporte.Text = 0

        txtBuscar.Select()

        ' The property column is shown only when the configuration parameter for product
        ' properties is set.
        colPropiedades.Visible = cfg_Configuracion.Param_USA_PROPIEDAD_PRODUCTO

        Dim tipos_calculo_codigo As Boolean = ClsEnumerados.Instancia.lstTipoProductoCalculo.Exists(Function(tpc) tpc.tipo = "CODIGO")
        ' The supplier panel appears only when some calculation type is "CODIGO".
        pnlProveedor.Visible = tipos_calculo_codigo

        redimensionarControles()

        ' If the search box already holds text at load, a search runs at once, with Nothing as its
        ' third argument.
        If txtBuscar.Text.Length > 0 Then btnBuscar_Click(sender, e, Nothing)
    End Sub
#End Region


End Class
