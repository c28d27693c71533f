Imports System.Reflection
Imports System.Windows.Forms
Imports modCompras

''' <summary>
''' Product prices, products bought and prices from a spreadsheet, on the demo rows of the
''' precios section, then the rules of the price calculation.
''' </summary>
Public Class PreciosTests
    Implements IClassFixture(Of BaseDatos)

    Public Sub New(bd As BaseDatos)
        Sesion()
    End Sub

    ''' <summary>The session on branch 3 and user 1, as Form1 leaves it.</summary>
    Private Shared Sub Sesion()
        With ClsVariablesSesion.Instancia
            .Sucursal.FillBysucursal(3, .getConn)
            .Usuario.FillByUsuario(1, .getConn)
            .Empresa.FillByempresa(.Sucursal.empresa_id, .getConn)
        End With
    End Sub

    Private Shared Function Importe(productoId As Integer, tipoId As Integer, listaId As Integer) As Decimal
        Return CDec(EntidadBase.Escalar("SELECT importe FROM producto_calculo WHERE producto_id = @p AND tipo_producto_calculo_id = @t AND lista_precio_id = @l",
                                        ClsVariablesSesion.Instancia.getConn, Nothing, "@p", productoId, "@t", tipoId, "@l", listaId))
    End Function

    Private Shared Function Historial(productoId As Integer, tipoId As Integer) As List(Of Decimal)
        Return EntidadBase.Listar(Of producto_calculo_historico)("SELECT * FROM producto_calculo_historico WHERE producto_id = @p AND tipo_producto_calculo_id = @t ORDER BY id",
                                                                 ClsVariablesSesion.Instancia.getConn, "@p", productoId, "@t", tipoId).Select(Function(h) h.importe).ToList
    End Function

    ' ---- FrmActualizacionPreciosProd: search a supplier's products, raise a cost, apply, go back ----

    <Fact>
    Public Sub ActualizarPrecios_AplicaConHistorialYVuelveAlAnterior()
        Dim rubro As New rubro
        rubro.Cargar(50001, ClsVariablesSesion.Instancia.getConn)
        Dim cls As New ClsProducto
        cls.FindProductos(Rubro:=rubro, idListaPrecio:=1, idProveedor:=21)
        Assert.Equal({50004, 50001, 50002}, cls.lstProducto.Select(Function(p) p.id).ToArray)

        ' The screen's INCREMENTAR 10 % on the gross cost (an amount) of the olive oil.
        Dim oliva = cls.lstProducto.Single(Function(p) p.id = 50001)
        Dim costo = oliva.lstProductoCalculo.Single(Function(pc) pc.tipo_producto_calculo_id = 1)
        costo.importe += costo.importe * 10 / 100
        Assert.Equal(1730.3D, oliva.ObtenerPrecioVta(oliva.lstProductoCalculo, False, 0, 1))
        Dim filas = Planilla({"producto_id"}, {50001})
        Using g As New DataGridView With {.AllowUserToAddRows = False, .BindingContext = New BindingContext, .DataSource = filas}
            g.Rows(0).Selected = True
            cls.PersistirPreciosActualizados(g.Rows, 1)
        End Using
        ' The cost goes to every root list and to the other product of its cost group; the old one to the history.
        Assert.Equal({1100D, 1100D, 1100D, 1100D}, {Importe(50001, 1, 1), Importe(50001, 1, 50002), Importe(50004, 1, 1), Importe(50004, 1, 50002)})
        Assert.Equal({1000D}, Historial(50001, 1))
        Assert.Equal({1000D}, Historial(50004, 1))

        ' Back to the previous price: the latest history set, while the grid left the group's other product as Cls.Producto.
        Dim lstPCH = EntidadBase.Listar(Of producto_calculo_historico)(
            "SELECT * FROM producto_calculo_historico WHERE producto_id = 50001 AND fechahora = (SELECT MAX(fechahora) FROM producto_calculo_historico WHERE producto_id = 50001)",
            ClsVariablesSesion.Instancia.getConn)
        cls.Producto = cls.lstProducto.Single(Function(p) p.id = 50004)
        cls.PersistirPreciosProductoFromHistorico(oliva, lstPCH, 1)
        Assert.Equal({1000D, 1000D, 1000D, 1000D}, {Importe(50001, 1, 1), Importe(50001, 1, 50002), Importe(50004, 1, 1), Importe(50004, 1, 50002)})
        Assert.Equal({1000D, 1100D}, Historial(50001, 1))
    End Sub

    <Fact>
    Public Sub ActualizacionProgramada_SeAplicaAlLlegarSuFecha()
        Dim cls As New ClsProducto
        cls.FindProductos("7790050003", idListaPrecio:=1)
        Dim sal = cls.lstProducto.Single
        sal.lstProductoCalculo.Single(Function(pc) pc.tipo_producto_calculo_id = 1).importe = 220
        Dim filas = Planilla({"producto_id"}, {sal.id})
        Using g As New DataGridView With {.AllowUserToAddRows = False, .BindingContext = New BindingContext, .DataSource = filas}
            g.Rows(0).Selected = True
            cls.PersistirPreciosActualizados(g.Rows, 1, True, ClsMain.FechaHoy)
        End Using
        Assert.Equal(200D, Importe(sal.id, 1, 1))
        ' The pending ones up to today, as the scheduled-updates tab applies them; the cost goes to both lists.
        Dim errores As String = ""
        cls.ActualizarProductosCalculoProgramacion(errores)
        Assert.Equal({220D, 220D}, {Importe(sal.id, 1, 1), Importe(sal.id, 1, 50002)})
        Assert.Equal({200D}, Historial(sal.id, 1))
    End Sub

    <Fact>
    Public Sub ActualizacionProgramada_CadaProductoDelGrupoConservaSuFila()
        Dim rubro As New rubro
        rubro.Cargar(50001, ClsVariablesSesion.Instancia.getConn)
        Dim cls As New ClsProducto
        cls.FindProductos(Rubro:=rubro, idListaPrecio:=1, idProveedor:=21)
        ' The screen's MODIFICAR Utilidad 40 on the olive oil and its group partner, both selected.
        For Each p In cls.lstProducto.Where(Function(x) x.id <> 50002)
            p.lstProductoCalculo.Single(Function(pc) pc.tipo_producto_calculo_id = 5).importe = 40
        Next
        Using g As New DataGridView With {.AllowUserToAddRows = False, .BindingContext = New BindingContext, .DataSource = Planilla({"producto_id"}, {50004}, {50001})}
            g.Rows(0).Selected = True : g.Rows(1).Selected = True
            cls.PersistirPreciosActualizados(g.Rows, 1, True, ClsMain.FechaHoy.AddDays(1))
        End Using
        Dim utilidades = EntidadBase.Listar(Of producto_calculo_programacion)("SELECT * FROM producto_calculo_programacion WHERE tipo_producto_calculo_id = 5 ORDER BY producto_id",
                                                                             ClsVariablesSesion.Instancia.getConn)
        Assert.Equal({"50001:40", "50004:40"}, utilidades.Select(Function(u) u.producto_id & ":" & u.importe.ToString("0")).ToArray)
    End Sub

    ''' <summary>Runs the action answering Yes to each message box it shows.</summary>
    Private Shared Sub Confirmando(accion As Action)
        ConDialogos(accion, Sub(m) If m.GetType.Name.Contains("MessageBox") Then m.DialogResult = DialogResult.Yes)
    End Sub

    ''' <summary>
    ''' The component columns' style is their own: the product names keep the grid's left alignment.
    ''' The last update shows as a date.
    ''' </summary>
    <Fact>
    Public Sub Buscar_ColumnasDeComponentesConEstiloPropio()
        Using f As New FrmActualizacionPreciosProd
            f.Show()
            CType(f.Controls.Find("btnBuscar", True)(0), Button).PerformClick()
            Dim fila = CType(f.Controls.Find("dgvProductos", True)(0), DataGridView).Rows(0)
            Assert.Equal(DataGridViewContentAlignment.MiddleLeft, fila.Cells("descripcion").InheritedStyle.Alignment)
            Assert.Equal(CDate(fila.Cells("v_FechaUltimaActu").Value).ToShortDateString, fila.Cells("v_FechaUltimaActu").FormattedValue)
        End Using
    End Sub

    ''' <summary>
    ''' LISTA GENERAL shown and LISTA MAYORISTA ticked, on a demo of its own (the tests above start
    ''' from these products' prices): each list gets the operation once, on its own components.
    ''' </summary>
    Public Class OtraListaTildada
        Implements IClassFixture(Of BaseDatos)

        Public Sub New(bd As BaseDatos)
            Sesion()
        End Sub

        ''' <summary>
        ''' Searches ALIMENTOS, ticks LISTA MAYORISTA, selects the products given, presses Calcular the times given
        ''' and Actualizar, answering Yes.
        ''' </summary>
        Private Shared Sub Aplicar(f As FrmActualizacionPreciosProd, operacion As String, tipo As Integer, valor As String, ids As Integer(), Optional calculos As Integer = 1)
            Dim c = Function(n As String) f.GetType.GetProperty(n, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f)
            CType(c("btnBuscar"), Button).PerformClick()
            CType(c("cbxOperacion"), ComboBox).SelectedItem = operacion
            CType(c("cbxTipoCalculo"), ComboBox).SelectedValue = tipo
            CType(c("txtImporte"), TextBox).Text = valor
            CType(c("chklListasPrecio"), CheckedListBox).SetItemChecked(0, True)
            For Each r As DataGridViewRow In CType(c("dgvProductos"), DataGridView).Rows
                r.Selected = ids.Contains(CInt(r.Cells("producto_id").Value))
            Next
            For i = 1 To calculos
                Confirmando(Sub() CType(c("tsbCalcular"), ToolStripButton).PerformClick())
            Next
            Confirmando(Sub() CType(c("tsbActualizar"), ToolStripSplitButton).PerformButtonClick())
        End Sub

        ''' <summary>
        ''' DISMINUIR Costo bruto 20 % on SAL and VINAGRE (none in MAYORISTA) cuts SAL's 200 once and keeps
        ''' VINAGRE's fixed 800; INCREMENTAR Utilidad 10 on GIRASOL takes its 25 to 35 and gives MAYORISTA its own.
        ''' </summary>
        <Fact>
        Public Sub ActualizarPrecios_CadaListaUnaVezConSusComponentes()
            Using f As New FrmActualizacionPreciosProd
                f.Show()
                Aplicar(f, "DISMINUIR", 1, "20", {50003, 50002})
                Aplicar(f, "INCREMENTAR", 5, "10", {50004})
            End Using
            Assert.Equal({160D, 160D, 50D, 40D}, {Importe(50003, 1, 1), Importe(50003, 1, 50002), Importe(50003, 5, 1), Importe(50003, 5, 50002)})
            Assert.Equal(800D, Importe(50002, 6, 1))
            Assert.Equal({35D, 10D}, {Importe(50004, 5, 1), Importe(50004, 5, 50002)})
        End Sub

        ''' <summary>Calcular pressed again starts from the stored prices: OLIVA's Utilidad 30 and 15 each take 10 once.</summary>
        <Fact>
        Public Sub ActualizarPrecios_CalcularDosVecesAplicaUnaVez()
            Using f As New FrmActualizacionPreciosProd
                f.Show()
                Aplicar(f, "INCREMENTAR", 5, "10", {50001}, 2)
            End Using
            Assert.Equal({40D, 25D}, {Importe(50001, 5, 1), Importe(50001, 5, 50002)})
        End Sub
    End Class

    ''' <summary>
    ''' DlgProductosDetalle: each cell's text reads on its back; the previous and current columns and a
    ''' changed value (the new gross cost) take the colours of the legend under the grid.
    ''' </summary>
    <Fact>
    Public Sub ProductosDetalle_FilasLegiblesConLosColoresDeLaLeyenda()
        Dim cls As New ClsFacturaCompraCantidad
        cls.Factura.lst_FacturaLinea.Add(New factura_linea With {.EstadoFila = "N"c, .producto_id = 3, .cantidad = 8, .iva = 21, .vCostoBrutoAct = 100000})
        Using dlg As New DlgProductosDetalle(cls, ClsEnumerados.Instancia.lst_Moneda.First)
            dlg.Show()
            Dim g = CType(dlg.Controls.Find("dgvProductos", True)(0), DataGridView)
            Dim colores As New Dictionary(Of String, Drawing.Color())
            AddHandler g.CellFormatting, Sub(s, e) colores(g.Columns(e.ColumnIndex).Name) = {e.CellStyle.BackColor, e.CellStyle.ForeColor}
            For Each c As DataGridViewCell In g.Rows(0).Cells
                Assert.NotNull(c.FormattedValue)
            Next
            Assert.All(colores.Values, Sub(bf) Assert.NotEqual(bf(0), bf(1)))
            Dim leyenda = Function(n As String) dlg.Controls.Find(n, True)(0).BackColor
            Assert.Equal({leyenda("pnlValAnt"), leyenda("pnlValAnt"), leyenda("pnlRefVerde"), leyenda("pnlValAct")},
                         {"colCostoBrutoAnt", "colIvaAnt", "colCostoBrutoAct", "colIvaAct"}.Select(Function(n) colores(n)(0)))
        End Using
    End Sub

    ''' <summary>DlgProductosDetalle's buttons show their text in a colour that reads on the form's dark grey.</summary>
    <Fact>
    Public Sub ProductosDetalle_BotonesLegibles()
        Using dlg As New DlgProductosDetalle(New ClsFacturaCompraCantidad, ClsEnumerados.Instancia.lst_Moneda.First)
            For Each n In {"btnAceptar", "btnCancelar", "btnAplicarActualizar", "btnAplicarTipoPrecio", "btnAplicarTipoProdCalculo"}
                Dim b = dlg.Controls.Find(n, True)(0)
                Assert.True(Math.Abs(b.ForeColor.GetBrightness - b.BackColor.GetBrightness) > 0.3, n)
            Next
        End Using
    End Sub

    ' ---- FrmProductosComprados and ClsImportar: products bought, prices from a spreadsheet ----

    <Fact>
    Public Sub ProductosComprados_EncuentraLasLineasDeCompraDelProducto()
        Dim lstProd = producto.FillListByFilter(ClsVariablesSesion.Instancia.getConn, "7790050001")
        Dim lineas = factura_linea.FillListByCompraProductos(#10/1/2026#, #1/31/2027#, lstProd, "COMPRA")
        Assert.Equal(50001, lineas.Single.id)
        Assert.Contains("0003-00050001", lineas.Single.v_FacturaNro)
    End Sub

    Private Shared Function Planilla(columnas As String(), ParamArray filas As Object()()) As DataTable
        Dim t As New DataTable
        For Each c In columnas
            t.Columns.Add(c)
        Next
        For Each f In filas
            t.Rows.Add(f)
        Next
        Return t
    End Function

    ''' <summary>The sheet the file picker of ImportarExcel hands on to its reader.</summary>
    Private Shared Sub Leer(imp As ClsImportar, t As DataTable)
        Try
            GetType(ClsImportar).GetMethod("ImportarExcelPreciosGenericos", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(imp, {t, "P"c})
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Sub

    <Fact>
    Public Sub ImportarPrecios_ActualizaCostoOPrecioDeLosCodigosEncontrados()
        Dim imp As New ClsImportar
        Leer(imp, Planilla({"codigo", "cod_prov", "precio", "costo"},
                           {"7790050002", "VI-1000", "850", "0"}, {"7790000000011", "FI-TH14", "0", "160"}, {"7790099999", "XX-999", "100", "0"}))
        imp.ActualiarPrecios("P"c, 1)
        Assert.Equal(850D, Importe(50002, 6, 1))
        Assert.Equal(160D, Importe(1, 1, 1))
        Assert.Equal({800D}, Historial(50002, 6))
        Assert.Equal({150D}, Historial(1, 1))
        Assert.Equal("Código: 7790099999 --> Precio: 100", imp.lstCodigosNoEncontrados.Single)
        ' A sheet with only the barcode and the price finds the product by its barcode.
        imp = New ClsImportar
        Leer(imp, Planilla({"codigo", "precio"}, {"7790050002", "900"}))
        imp.ActualiarPrecios("P"c, 1)
        Assert.Equal(900D, Importe(50002, 6, 1))
    End Sub

    <Fact>
    Public Sub ImportarPrecios_SinColumnaPrecio_DiceQueFalta()
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() Leer(New ClsImportar, Planilla({"Cod.Prov.", "costo"}, {"AC-500", "1"})))
        Assert.Equal("Error en el formato Excel. Falta la columna precio. Por favor corregir para poder procesar.", ex.Message)
        ex = Assert.ThrowsAny(Of Exception)(Sub() Leer(New ClsImportar, Planilla({"descripcion", "precio"}, {"X", "1"})))
        Assert.Contains("Falta la columna codigo o sino cod.prov.", ex.Message)
    End Sub

    ' ---- the rules of the price calculation ----

    Private Shared Function Producto(ParamArray comps As Object()()) As producto
        Dim p As New producto With {.id = 0}
        p.lstProductoCalculo = comps.Select(Function(c) New producto_calculo With {.tipo_producto_calculo_id = CInt(c(0)), .importe = CDec(c(1)), .define_precio = c.Length > 2, .lista_precio_id = 1, .empresa_id = 1}).ToList
        Return p
    End Function

    <Fact>
    Public Sub Precio_CostoMenosBonificacionMasIvaMasUtilidad_OFijo()
        ' 95000 less 5 % = 90250, plus 21 % IVA = 109202.5, plus 30 % = 141963.25
        Dim calc = Producto({1, 95000}, {2, 5}, {3, 21}, {5, 30, True})
        Assert.True(calc.v_EsPrecioCalculado(1))
        Assert.Equal(141963.25D, calc.ObtenerPrecioVta(calc.lstProductoCalculo, False, 0, 1))
        ' A sale price that defines it wins over the utility; without utility a sale price is fixed too.
        Dim fijo = Producto({1, 500}, {3, 21}, {5, 30}, {6, 800, True})
        Assert.False(fijo.v_EsPrecioCalculado(1))
        Assert.Equal(800D, fijo.ObtenerPrecioVta(fijo.lstProductoCalculo, False, 0, 1))
        Assert.Equal(786.5D, fijo.vPrecioCalculado(0, 1))
        Dim sinUtil = Producto({1, 500}, {6, 700})
        Assert.Equal(700D, sinUtil.ObtenerPrecioVta(sinUtil.lstProductoCalculo, False, 0, 1))
    End Sub

    <Fact>
    Public Sub Precio_SinImpuestosEnLaFormula_UtilidadSobreElCosto()
        Dim p = Producto({1, 1000}, {3, 21}, {4, 3}, {5, 50, True})
        ' (1000 + 3 % freight + 21 % IVA) * 1.5
        Assert.Equal(1860D, p.ObtenerPrecioVta(p.lstProductoCalculo, False, 0, 1))
        EntidadBase.Ejecutar("UPDATE parametro SET valor = '0' WHERE nombre = 'FORMULA PRECIO VENTA CON IMPUESTOS'", ClsVariablesSesion.Instancia.getConn, Nothing)
        Try
            ' (1000 + 3 % freight) * 1.5
            Assert.Equal(1545D, p.ObtenerPrecioVta(p.lstProductoCalculo, False, 0, 1))
        Finally
            EntidadBase.Ejecutar("UPDATE parametro SET valor = '1' WHERE nombre = 'FORMULA PRECIO VENTA CON IMPUESTOS'", ClsVariablesSesion.Instancia.getConn, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub Aplicar_SinCambios_NoEscribeNiGuardaHistorial()
        Dim cls As New ClsProducto
        cls.FindProductos("7790000000035", idListaPrecio:=1)
        Dim cubierta = cls.lstProducto.Single
        Assert.False(cls.ActualizarProductosCalculos(cubierta, ClsMain.FechaHora, 1))
        Assert.Empty(Historial(cubierta.id, 1))
        cubierta.lstProductoCalculo.Single(Function(pc) pc.tipo_producto_calculo_id = 2).importe = 10
        Assert.True(cls.ActualizarProductosCalculos(cubierta, ClsMain.FechaHora, 1))
        Assert.Equal({5D}, Historial(cubierta.id, 2))
        Assert.Equal(10D, Importe(cubierta.id, 2, 1))
    End Sub

End Class
