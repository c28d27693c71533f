Imports modCompras

''' <summary>
''' The supplier remitos (FrmRemitosProveedor through ClsRemitosProveedor, invoicing them
''' through ClsFacturaCompraCantidad, annulling one; DlgRemito through ClsRemito). Supplier 1's
''' remitos 30001-30005 of db/demo.sql (30001: product 1 on two lines, 100 + 20, and product 2 x 5).
''' </summary>
Public Class RemitosTests
    Implements IClassFixture(Of BaseDatos)

    Public Sub New(bd As BaseDatos)
        With ClsVariablesSesion.Instancia
            .Sucursal.FillBysucursal(3, .getConn)
            .Usuario.FillByUsuario(1, .getConn)
            .Empresa.FillByempresa(.Sucursal.empresa_id, .getConn)
        End With
    End Sub

    Private Shared Function Sql(q As String) As DataTable
        Return EntidadBase.Consultar(q, ClsVariablesSesion.Instancia.getConn, Nothing)
    End Function

    ''' <summary>The remitos the screen lists for supplier 1 (branch 3, this search's dates, grouped lines).</summary>
    Private Shared Function Buscar(tipo As remito.EnumTipoRemito, Optional numero As String = "") As ClsRemitosProveedor
        Dim prov As New proveedor
        prov.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Dim cls As New ClsRemitosProveedor With {.Proveedor = prov}
        cls.CargarLstRemitos(#8/14/2026#, #12/14/2026#, tipo, 3, numero, True)
        Return cls
    End Function

    <Fact>
    Public Sub RemitosProveedor_ListaLosDelProveedorEnLasFechas_YAnularMarcaElRemito()
        Dim cls = Buscar(remito.EnumTipoRemito.INGRESO)
        ' not the June remito 30003, nor supplier 21's 30006; the annulled 30004 comes for the "Anulados" box
        Assert.Equal({30001, 30002, 30004}, cls.lstRemitos.Select(Function(r) r.id).OrderBy(Function(i) i).ToArray)
        Assert.Equal({30005}, Buscar(remito.EnumTipoRemito.EGRESO).lstRemitos.Select(Function(r) r.id).ToArray)

        ' Anular Remito, as the screen does it with its default configuration (stock items)
        Dim anular As New modStock.ClsRemito With {.Remito = cls.lstRemitos.Single(Function(r) r.id = 30002)}
        cls.IniciarTrn()
        anular.AnularRemitoStock(False)
        cls.getTrn.Commit()
        Assert.True(CBool(Sql("SELECT anulado FROM remito WHERE id = 30002").Rows(0)(0)))
    End Sub

    ''' <summary>Seguir Cargando Remito on a partial remito, where the configuration values the remitos and opens no loading form, leaves the screen as it was.</summary>
    <Fact>
    Public Sub RemitosProveedor_SeguirCargandoConRemitosValorizados_NoAbreNada()
        Dim prov As New proveedor
        prov.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        EntidadBase.Ejecutar("UPDATE remito SET adicionales = 'remito_parcial=1' WHERE id = 30001", ClsVariablesSesion.Instancia.getConn, Nothing)
        Try
            Using f As New FrmRemitosProveedor(prov, ClsVariablesSesion.Instancia) With {
                .Cfg = New Cfg_RemitosProveedor With {.proyecto = Cfg_RemitosProveedor.cfg_proyecto.DISTRIBUIDORA_BELVITIX, .utilizaRemitosValorizados = Cfg_RemitosProveedor.cfg_utilizaRemitosValorizados.SI}}
                f.Show()
                Dim miembro = Function(n As String) f.GetType.GetProperty(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                Dim dgv = CType(miembro("dgvRemitos"), System.Windows.Forms.DataGridView)
                dgv.CurrentCell = dgv.Rows.Cast(Of System.Windows.Forms.DataGridViewRow).Single(Function(r) CType(r.DataBoundItem, remito).id = 30001).Cells(0)
                Dim seguir = CType(miembro("btnSeguirCargandoRemito"), System.Windows.Forms.ToolStripMenuItem)
                Assert.True(seguir.Enabled)
                seguir.PerformClick()
                Assert.True(f.Visible)
            End Using
        Finally
            EntidadBase.Ejecutar("UPDATE remito SET adicionales = '' WHERE id = 30001", ClsVariablesSesion.Instancia.getConn, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub FacturarRemito_LlevaSusLineasPorProducto_YDejaDeEstarPendiente()
        Dim rem1 = Buscar(remito.EnumTipoRemito.INGRESO, "30001").lstRemitos.Single
        Assert.True(rem1.v_TieneLineasSinFactura)

        ' what FrmFacturaCompraCantidad(proveedor, remitos, ...) and its Load do
        Dim fcc As New ClsFacturaCompraCantidad With {.Proveedor = Buscar(remito.EnumTipoRemito.INGRESO).Proveedor, .lstRemito = New List(Of remito) From {rem1}}
        fcc.lstRemitoLinea.AddRange(remito_linea.FillListByRemito(rem1.id, ClsVariablesSesion.Instancia.getConn))
        With fcc.Factura
            .Entidad = fcc.Proveedor.Entidad
            .entidad_id = fcc.Proveedor.entidad_id
            .tipo = "A" : .tipo_factura = "COMPRA" : .conciliado = True : .EstadoFila = "N"c
            .nro_factura = "0003-00030001" : .fecha = ClsMain.FechaHoy
        End With
        fcc.CargarRemitoEnFactura(False, False, False)
        Assert.Equal({"1:120", "2:5"}, fcc.Factura.lst_FacturaLinea.Select(Function(l) l.producto_id & ":" & CInt(l.cantidad)).ToArray)

        fcc.IniciarTrn()
        fcc.PersistirFacturaCompra()
        fcc.getTrn.Commit()

        ' each remito line is covered by the invoice line of its product
        Dim cubierto = Sql("SELECT x.remito_linea_id, SUM(x.cantidad) c FROM factura_linea_remito_linea x JOIN factura_linea fl ON fl.id = x.factura_linea_id" &
                           " WHERE fl.factura_id = " & fcc.Factura.id & " GROUP BY x.remito_linea_id ORDER BY x.remito_linea_id")
        Assert.Equal({"30001:100", "30002:5", "30003:20"}, cubierto.Rows.Cast(Of DataRow).Select(Function(f) f(0) & ":" & CInt(f(1))).ToArray)
        ' the screen shows it invoiced: nothing pending on its grouped lines
        Dim otra = Buscar(remito.EnumTipoRemito.INGRESO, "30001").lstRemitos.Single
        Assert.False(otra.v_TieneLineasSinFactura)
        Assert.All(otra.lst_RemitoLinea, Sub(l) Assert.Equal(0D, l.v_CantPendienteIngr))
    End Sub

    <Fact>
    Public Sub DlgRemito_BuscaLosPendientesOLosRecibidosDelProveedor_SinLosYaUsados()
        Dim ent As New entidad
        ent.Cargar(1001, ClsVariablesSesion.Instancia.getConn)
        Dim cls As New modCompras.ClsRemito
        ' sent to the supplier and not received yet
        cls.BuscarRemitos("si", "emitidos", ent)
        Assert.Equal({30005}, cls.lst_Remito.Select(Function(r) r.id).ToArray)
        ' received from it, not annulled (30004), leaving out the ones already used (30003)
        cls.blkLstRemito = New List(Of remito) From {New remito With {.id = 30003}}
        cls.BuscarRemitos("no", "recibidos", ent)
        Dim ids = cls.lst_Remito.Select(Function(r) r.id).ToList
        Assert.Contains(30001, ids)
        Assert.True(ids.Intersect({30003, 30004, 30005, 30006}).Count = 0)
    End Sub

    ''' <summary>Filtered by its number, the remito shown is the one whose lines the dialog shows and Aceptar hands back.</summary>
    <Fact>
    Public Sub DlgRemito_FiltradoDevuelveElRemitoQueMuestra()
        Dim prov As New proveedor
        prov.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Using dlg As New DlgRemito("no", "recibidos", prov.Entidad, New List(Of remito))
            dlg.Show()
            dlg.Controls.Find("txtNroPedido", True)(0).Text = "00030001"
            Dim lineas = CType(CType(dlg.Controls.Find("dgvLineas", True)(0), Windows.Forms.DataGridView).DataSource, IEnumerable(Of remito_linea))
            Assert.All(lineas, Sub(l) Assert.Equal(30001, l.remito_id))
            CType(dlg.Controls.Find("btnAceptar", True)(0), Windows.Forms.Button).PerformClick()
            Assert.Equal(30001, CType(dlg.Tag, remito).id)
        End Using
    End Sub

    ''' <summary>
    ''' DlgRemito (supplier 1's received remitos): its dark design keeps its gold text on the plain rows;
    ''' the shaded alternate rows, the selected row and the buttons on the dark form show text that reads
    ''' on them (as painted), and its number and date columns (AllCells) are as wide as their values.
    ''' </summary>
    <Fact>
    Public Sub DlgRemito_FilasBotonesYColumnasSeLeen()
        Dim ent As New entidad
        ent.Cargar(1001, ClsVariablesSesion.Instancia.getConn)
        Using dlg As New DlgRemito("no", "recibidos", ent)
            dlg.Show()
            Dim dgv = CType(dlg.Controls.Find("dgvRemitos", True)(0), System.Windows.Forms.DataGridView)
            Dim estilo = Function(fila As Integer)
                             Dim celda = dgv.Rows(fila).Cells(0)
                             Dim args() As Object = {celda.Value, fila, celda.InheritedStyle, Nothing, Nothing, System.Windows.Forms.DataGridViewDataErrorContexts.Formatting}
                             GetType(System.Windows.Forms.DataGridViewCell).GetMethod("GetFormattedValue", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(celda, args)
                             Return CType(args(2), System.Windows.Forms.DataGridViewCellStyle)
                         End Function
            Assert.Equal(Drawing.Color.FromArgb(240, 204, 0).ToArgb, estilo(0).ForeColor.ToArgb)
            Assert.Equal({Drawing.Color.AliceBlue.ToArgb, Drawing.Color.Black.ToArgb}, {estilo(1).BackColor.ToArgb, estilo(1).ForeColor.ToArgb})
            Assert.Equal(Drawing.Color.Black.ToArgb, estilo(1).SelectionForeColor.ToArgb)
            Assert.Equal(Drawing.Color.White.ToArgb, dlg.Controls.Find("btnAceptar", True)(0).ForeColor.ToArgb)
            For Each col In {dgv.Columns("NroColDgv"), dgv.Columns("fechahoraColDgv")}
                Dim ancho = dgv.Rows.Cast(Of System.Windows.Forms.DataGridViewRow).Max(Function(r) System.Windows.Forms.TextRenderer.MeasureText(CStr(r.Cells(col.Index).FormattedValue), r.Cells(col.Index).InheritedStyle.Font).Width)
                Assert.InRange(col.Width, ancho, 1000)
            Next
        End Using
    End Sub

End Class
