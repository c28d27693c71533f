Imports System.Reflection
Imports System.Windows.Forms
Imports modCompras

''' <summary>
''' Purchase orders (the order screen, their authorisation, invoicing and the reorder
''' point) on the rows of the ordenes de compra section, then the rules of totals and states.
''' </summary>
Public Class OrdenCompraTests
    Implements IClassFixture(Of BaseDatos)

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this runs before every test. It
    ''' loads branch 3, user 1 and that branch's company into the shared session singleton, and
    ''' every screen and class under test reads them from there. The BaseDatos fixture is passed in
    ''' but not used here.
    ''' </summary>
    Public Sub New(bd As BaseDatos)
        With ClsVariablesSesion.Instancia
            ' The branch must be filled first, because the company on the next lines but one is
            ' looked up from its empresa_id.
            .Sucursal.FillBysucursal(3, .getConn)
            .Usuario.FillByUsuario(1, .getConn)
            .Empresa.FillByempresa(.Sucursal.empresa_id, .getConn)
        End With
    End Sub

    ''' <summary>
    ''' Returns a fresh proveedor filled from row 1 on the session connection, so no test sees
    ''' another test's changes to the object.
    ''' </summary>
    Private Shared Function Proveedor1() As proveedor
        Dim p As New proveedor
        p.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Return p
    End Function

    ''' <summary>
    ''' Reads a designer control by its exact name through reflection. Public and non-public
    ''' instance members are both searched. A misspelt name makes GetProperty return Nothing, and
    ''' the GetValue call then fails with a null reference rather than a clear message.
    ''' </summary>
    Private Shared Function Campo(f As Form, nombre As String) As Object
        ' Controls declared WithEvents are properties.
        Return f.GetType.GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Function Escalar(sql As String, ParamArray p() As Object) As Object
        Return EntidadBase.Escalar(sql, ClsVariablesSesion.Instancia.getConn, Nothing, p)
    End Function

    ''' <summary>Clicks the button and returns the texts of the message boxes it showed (each one closed).</summary>
    Private Shared Function Pulsar(b As Button) As List(Of String)
        Return Mensajes(AddressOf b.PerformClick)
    End Function

    ' ---- FrmOrdenCompra: Form1's new order for supplier 1 ----

    <Fact>
    Public Sub FrmOrdenCompra_VaciaOSinCantidadAvisa_ConLineasGuardaOrdenYLineas()
        ' The Using block disposes the screen even when an assertion fails. The order is built for
        ' supplier 1.
        Using f As New FrmOrdenCompra(Proveedor1(), ClsVariablesSesion.Instancia)
            f.Show()
            Dim err = CType(Campo(f, "ErrorProvider1"), ErrorProvider)
            ' The row count taken before any click is the baseline that proves exactly one order
            ' is saved at the end.
            Dim antes = CInt(Escalar("SELECT COUNT(*) FROM ordencompra"))
            ' Aceptar on an order with no lines shows no message box. It only sets an
            ' ErrorProvider error on the lines grid.
            Assert.Empty(Pulsar(CType(Campo(f, "btnAceptar"), Button)))
            Assert.Equal("Cargue al menos una línea", err.GetError(CType(Campo(f, "dgvOrdenCompraLinea"), Control)))

            ' A product found by its code, first without quantity.
            CType(Campo(f, "txtCodigoProducto"), TextBox).Text = "7790000000011"
            ' The product is searched by the code typed above, and the search must run before
            ' btnAgregarProducto can add it.
            Pulsar(CType(Campo(f, "btnBuscarProducto"), Button))
            Dim cant = CType(Campo(f, "numCant"), NumericUpDown)
            ' A quantity of zero is refused with an error on the NumericUpDown itself, and no line
            ' is added.
            cant.Value = 0
            Pulsar(CType(Campo(f, "btnAgregarProducto"), Button))
            Assert.Equal("La cantidad debe ser mayor que cero.", err.GetError(cant))
            cant.Value = 10
            Pulsar(CType(Campo(f, "btnAgregarProducto"), Button))

            ' A service (concept) line at 21 %.
            CType(Campo(f, "tbcLinea"), TabControl).SelectedTab = CType(Campo(f, "tbpServicio"), TabPage)
            CType(Campo(f, "txtDescripcionServ"), TextBox).Text = "Instalacion"
            CType(Campo(f, "txtImporteServ"), TextBox).Text = "5000"
            CType(Campo(f, "cbxIvaServ"), ComboBox).SelectedValue = 21D
            Pulsar(CType(Campo(f, "btnAgregarServ"), Button))

            ' Aceptar is clicked once, and the single message it shows is both captured and
            ' closed.
            Dim msgs = Pulsar(CType(Campo(f, "btnAceptar"), Button))
            Assert.Equal(antes + 1, CInt(Escalar("SELECT COUNT(*) FROM ordencompra")))
            ' This takes the highest id as the new order, which holds as long as nothing else
            ' inserts an order during the test.
            Dim id = CInt(Escalar("SELECT MAX(id) FROM ordencompra"))
            ' The number is the fixed prefix 0001- followed by the id padded to eight digits; for
            ' example, id 42 gives "0001-00000042".
            Assert.Equal({"Se guardó la Orden de Compra 0001-" & id.ToString("00000000") & "."}, msgs)
            Assert.Equal("1|INICIADO", CStr(Escalar("SELECT CONCAT(proveedor_id, '|', estado) FROM ordencompra WHERE id = @id", "@id", id)))
            Dim oc As New ordencompra
            oc.FillByordencompra(id, ClsVariablesSesion.Instancia.getConn)
            ' The lines keep the order they were added in: product 1 with quantity 10 first, then
            ' service 20001 with quantity 1.
            Assert.Equal({"1|0|10", "0|20001|1"}, oc.lst_OrdencompraLinea.Select(Function(l) l.producto_id & "|" & l.servicio_id & "|" & CInt(l.cantidad)).ToArray)
            ' Worked total: 10 × 150 × 1.21 = 1815 for the product, plus 5000 × 1.21 = 6050 for
            ' the service, giving 7865.
            Assert.Equal(10 * 150 * 1.21D + 5000 * 1.21D, oc.v_total)
        End Using
    End Sub

    <Fact>
    Public Sub FrmOrdenCompra_ModificarLineaDeGasto_AbreSuPestanaYLaGuardaComoGasto()
        ' This is an expense line (gasto_tipo_id set). The tax line beside it has impuesto_id 7,
        ' so the two lines belong to different tabs.
        Dim gasto As New ordencompra_linea With {.EstadoFila = "N", .gasto_tipo_id = 1, .entidad_id = 1101, .sucursal_id = 3, .descripcion = "FLETE",
                                                 .cantidad = 1, .importe = 1000, .iva = 21, .vencimiento = ClsMain.FechaHoy}
        Dim oc As New ordencompra With {.proveedor_id = 1, .sucursal_id = 3, .fecha = ClsMain.FechaHora, .lst_OrdencompraLinea = New List(Of ordencompra_linea) From {
            gasto, New ordencompra_linea With {.EstadoFila = "N", .impuesto_id = 7, .descripcion = "IMPUESTOS INTERNOS", .cantidad = 1, .importe = 500}}}
        Using f As New FrmOrdenCompra(oc, ClsVariablesSesion.Instancia)
            f.Show()
            Dim tbc = CType(Campo(f, "tbcLinea"), TabControl)
            tbc.SelectedTab = CType(Campo(f, "tbpImpuesto"), TabPage)
            ' Row 0 is the expense line, and the first visible cell is chosen because a
            ' DataGridView refuses a hidden cell as CurrentCell.
            Dim dgv = CType(Campo(f, "dgvOrdenCompraLinea"), DataGridView)
            dgv.CurrentCell = dgv.Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
            ' Modificar opens the tab of the selected line's kind, here the expense tab, even
            ' though the tax tab was selected just before.
            CType(Campo(f, "btnModificar"), ToolStripMenuItem).PerformClick()
            Assert.Equal("tbpGasto", tbc.SelectedTab.Name)
            ' While the line is modified the tab stays on it.
            tbc.SelectedTab = CType(Campo(f, "tbpImpuesto"), TabPage)
            Assert.Equal("tbpGasto", tbc.SelectedTab.Name)
            CType(Campo(f, "txtImporteGasto"), TextBox).Text = "1500"
            ' btnAgregarGasto writes the edit into the same ordencompra_linea object that was
            ' passed in. That is why the check after the form is closed can read it from the gasto
            ' variable.
            Pulsar(CType(Campo(f, "btnAgregarGasto"), Button))
        End Using
        ' Only the importe changes. The line stays an expense (gasto_tipo_id 1) and gets no
        ' impuesto_id.
        Assert.Equal("1|0|1500", gasto.gasto_tipo_id & "|" & gasto.impuesto_id & "|" & CInt(gasto.importe))
    End Sub

    ''' <summary>
    ''' A screen whose AutoValidate lets the focus leave lets it go from a field that fails its
    ''' Validating (the empty order's lines; its error stays and Aceptar's check still fails) and closes
    ''' all the same; a cancel of the screen's own FormClosing (FrmIngresar's number over its limit)
    ''' keeps it open.
    ''' </summary>
    <Fact>
    Public Sub CampoInvalido_DejaIrElFocoYCerrar_SalvoQueElFormularioLoCancele()
        ' There is no Using block here, because the test expects btnCancelar to close and dispose
        ' the screen itself.
        Dim f As New FrmOrdenCompra(Proveedor1(), ClsVariablesSesion.Instancia)
        f.Show()
        Dim dgv = CType(Campo(f, "dgvOrdenCompraLinea"), Control)
        ' Focusing the empty lines grid and then moving away fires its Validating, which sets the
        ' error below. The focus still moves, because the screen's AutoValidate allows it.
        f.ActiveControl = dgv
        f.ActiveControl = CType(Campo(f, "txtCodigoProducto"), Control)
        Assert.Same(Campo(f, "txtCodigoProducto"), f.ActiveControl)
        Assert.Equal("Cargue al menos una línea", CType(Campo(f, "ErrorProvider1"), ErrorProvider).GetError(dgv))
        ' ValidateChildren runs the grid's check again, and it fails because there are still no
        ' lines.
        Assert.False(f.ValidateChildren)
        Pulsar(CType(Campo(f, "btnCancelar"), Button))
        Assert.True(f.IsDisposed)
        Using ing As New FrmIngresar("Importe", "Importe", "", "D"c, 100, True, True)
            ing.Show()
            ' A lone sign is no number: it fails validation like an empty entry.
            CType(Campo(ing, "txtDato"), TextBox).Text = "-"
            Assert.False(ing.ValidateChildren())
            CType(Campo(ing, "txtDato"), TextBox).Text = "500"
            ' A value of 500 is valid as a number but over the screen's limit. The screen's own
            ' FormClosing therefore cancels the close, even with DialogResult OK, and the form is
            ' not disposed.
            ing.DialogResult = DialogResult.OK
            ing.Close()
            Assert.False(ing.IsDisposed)
        End Using
    End Sub

    ' ---- FrmAutorizarOrdenesCompra: authorise, invoice and delete through the authorisation classes ----

    <Fact>
    Public Sub AutorizarOrdenes_ListaAutorizaFacturaYElimina()
        ' The orders are loaded for the last 60 days up to today, and order 20001 has to fall in
        ' that window.
        Dim cls As New ClsAutorizarOrdenesCompra
        cls.CargarOrdenes(ClsMain.FechaHoy.AddDays(-60), ClsMain.FechaHoy)
        Assert.Contains(20001, cls.lst_ordenCompra.Select(Function(o) o.id))
        cls.Ordencompra = cls.lst_ordenCompra.Single(Function(o) o.id = 20001)
        Assert.True(cls.Ordencompra.vVencida)

        ' Enabled again (the screen's btnHabilitarVencida), then authorised as btnAutorizar does.
        cls.Ordencompra.setAdicional("rehabilitada", "1")
        Assert.False(cls.Ordencompra.vVencida)
        With cls.Ordencompra
            .fechahora_auth = ClsMain.FechaHora
            .usuario_auth_id = ClsVariablesSesion.Instancia.Usuario.id
            .estado = "APROBADO"
            .lst_OrdencompraLinea = Nothing
            .setAdicional("rehabilitada", "0")
        End With
        ' Persisting needs an open transaction first. The commit makes the change visible to
        ' Escalar, which reads without a transaction.
        cls.IniciarTrn()
        cls.PersistirOrdenCompra(False)
        cls.getTrn.Commit()
        Assert.Equal("APROBADO|1", CStr(Escalar("SELECT CONCAT(estado, '|', usuario_auth_id) FROM ordencompra WHERE id = 20001")))

        ' Invoicing: the invoice screen's class takes the order's lines.
        Dim fc As New ClsFacturaCompraCantidad
        fc.lstOrdenCompraLinea.AddRange(cls.Ordencompra.lst_OrdencompraLinea)
        ' The order's lines turn into one invoice line. Its price carries IVA: 150 × 1.21 = 181.5
        ' for 200 units of product 1.
        fc.CargarOrdenEnFactura()
        Dim fl = Assert.Single(fc.Factura.lst_FacturaLinea)
        Assert.Equal("1|200|181.5", fl.producto_id & "|" & CInt(fl.cantidad) & "|" & fl.precio.ToString("0.##", Globalization.CultureInfo.InvariantCulture))

        ' Deleting removes the order and its lines and leaves the log.
        cls.Ordencompra.EstadoFila = "D"
        cls.IniciarTrn()
        cls.PersistirOrdenCompra(False)
        cls.getTrn.Commit()
        Assert.Equal(0, CInt(Escalar("SELECT COUNT(*) FROM ordencompra WHERE id = 20001")))
        Assert.Equal(0, CInt(Escalar("SELECT COUNT(*) FROM ordencompra_linea WHERE ordencompra_id = 20001")))
        ' The delete leaves a log row with action ELIMINA ORDEN COMPRA whose adicionales hold the
        ' deleted id.
        Assert.Equal("id=20001", CStr(Escalar("SELECT adicionales FROM log WHERE accion = 'ELIMINA ORDEN COMPRA'")))
    End Sub

    ''' <summary>The lines of the expense order 20901, with its extra columns, still show their description whole.</summary>
    <Fact>
    Public Sub AutorizarOrdenes_LasLineasMuestranLaDescripcion()
        Using f As New FrmAutorizarOrdenesCompraNuevo
            f.Show()
            Dim ordenes = CType(Campo(f, "dgvOrdenesCompra"), DataGridView)
            ' Making a row of order 20901 current loads that order's lines into the second grid.
            ordenes.CurrentCell = ordenes.Rows.Cast(Of DataGridViewRow).Single(Function(r) CType(r.DataBoundItem, ordencompra).id = 20901).Cells(0)
            Dim col = CType(Campo(f, "dgvOrdenCompraLinea"), DataGridView).Columns("DataGridViewTextBoxColumn7")
            Assert.Equal("MANTENIMIENTO AUTOELEVADOR", CStr(col.DataGridView.Rows(0).Cells(col.Index).Value))
            ' DoEvents lets the pending layout and column sizing run before the width is measured
            ' against the rendered text.
            Application.DoEvents()
            Assert.True(col.Width > TextRenderer.MeasureText("MANTENIMIENTO AUTOELEVADOR", col.DataGridView.Font).Width, "Descripción: " & col.Width & " px")
        End Using
    End Sub

    ''' <summary>With no supplier chosen, Cargar factura opens each order with its own supplier, one after another.</summary>
    <Fact>
    Public Sub AutorizarOrdenes_CargarFacturaAbreCadaOrdenConSuProveedor()
        ' A second approved order, 20004, for supplier 21 is inserted with one line, so the two
        ' orders have different suppliers. The Finally block deletes both rows again, lines first.
        Escalar("INSERT INTO ordencompra (id, proveedor_id, sucursal_id, usuario_id, fecha, fecha_entrega, estado, tipo, tipo_orden, factura_id, gasto_id, usuario_auth_id, usuario_compra_id, usuario_recibe_id, observaciones, adicionales)" &
                " VALUES (20004, 21, 3, 1, CURDATE(), CURDATE() + INTERVAL 30 DAY, 'APROBADO', 'BIENES DE CAMBIO', 'COMPRA', 0, 0, 1, 0, 0, '', '')")
        Escalar("INSERT INTO ordencompra_linea (id, ordencompra_id, producto_id, servicio_id, gasto_tipo_id, impuesto_id, sucursal_id, entidad_id, descripcion, cantidad, importe, iva, bonif1, bonif2, bonif3, bonif4)" &
                " VALUES (20004, 20004, 2, 0, 0, 0, 0, 0, 'MARTILLO CARPINTERO 500G', 2, 8000, 21, 0, 0, 0, 0)")
        Try
            Using f As New FrmAutorizarOrdenesCompraNuevo
                f.Show()
                Dim ordenes = CType(Campo(f, "dgvOrdenesCompra"), DataGridView)
                Dim proveedores As New List(Of Integer)
                For Each id In {20002, 20004}
                    ordenes.CurrentCell = ordenes.Rows.Cast(Of DataGridViewRow).Single(Function(r) CType(r.DataBoundItem, ordencompra).id = id).Cells(0)
                    ' ConDialogos clicks Cargar factura and hands each dialog it opens to the
                    ' handler below. An invoice screen reports its supplier and is closed, and any
                    ' other dialog is answered Yes.
                    ConDialogos(AddressOf CType(Campo(f, "btnCargarFactura"), ToolStripItem).PerformClick,
                                Sub(d)
                                    If TypeOf d Is FrmFacturaCompraCantidad Then
                                        ' The supplier is read from the invoice screen's private
                                        ' Cls field, which holds the ClsFacturaCompraCantidad
                                        ' behind the screen.
                                        proveedores.Add(CType(d.GetType.GetField("Cls", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), ClsFacturaCompraCantidad).Proveedor.id)
                                        d.Close()
                                    Else
                                        d.Controls.OfType(Of Button).First(Function(b) b.Text = "Yes").PerformClick()
                                    End If
                                End Sub)
                Next
                ' The expected list is supplier 1 for order 20002 and supplier 21 for order 20004,
                ' in the order the rows were clicked.
                Assert.Equal({1, 21}, proveedores)
            End Using
        Finally
            Escalar("DELETE FROM ordencompra_linea WHERE id = 20004")
            Escalar("DELETE FROM ordencompra WHERE id = 20004")
        End Try
    End Sub

    <Fact>
    Public Sub CargarFactura_OrdenConBonificacion_AceptarHabilitadoConElTotalYLosCostosDeLaOrden()
        ' Autorizar OC, Cargar factura: the invoice screen with order 20002 (a line with a 10 % bonus).
        Dim oc As New ordencompra
        oc.FillByordencompra(20002, ClsVariablesSesion.Instancia.getConn)
        ' The screen is opened as Cargar factura does: a list holding one order, True, and that
        ' order's supplier.
        Using f As New FrmFacturaCompraCantidad(New List(Of ordencompra) From {oc}, True, oc.Proveedor, ClsVariablesSesion.Instancia)
            f.Show()
            ' The screen keeps its dark design, on which its white totals read.
            Assert.Equal(Drawing.Color.FromArgb(48, 48, 48).ToArgb, f.BackColor.ToArgb)
            Assert.True(CType(Campo(f, "btnAceptar"), ToolStripItem).Enabled)
            ' The invoice is read from the screen's private Cls field, so that its total and lines
            ' can be compared with the order.
            Dim fac = CType(f.GetType.GetField("Cls", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ClsFacturaCompraCantidad).Factura
            Assert.Equal(55176D, oc.v_total)
            Assert.Equal(oc.v_total, fac.v_TotalFactura)
            ' The net cost that a cost update takes from each line stays the order's (and the product's).
            Assert.Equal({"2|8500", "1|150"}, fac.lst_FacturaLinea.Select(Function(l) l.producto_id & "|" & (l.precio / (1 + l.iva / 100)).ToString("0.##")).ToArray)
        End Using
    End Sub

    ' ---- FrmPuntoPedido: reorder point → order ----

    <Fact>
    Public Sub PuntoPedido_GeneraOrdenConLosProductosBajoElPunto()
        Dim pp As New modStock.ClsPuntoPedido With {.Proveedor = Proveedor1()}
        ' This search fills lstPuntoPedido with supplier 1's products that are below their reorder
        ' point, each with the quantity to order.
        pp.BuscarProductosBajoPuntoPedido()
        Assert.Equal({"2|10", "1|100"}, pp.lstPuntoPedido.Select(Function(x) x.Producto.id & "|" & CInt(x.cant_pedir)).ToArray)
        ' Passing the reorder list prefills the order's lines, and the False and "COMPRA"
        ' arguments give the saved tipo_orden checked below.
        Using f As New FrmOrdenCompra(pp.Proveedor, ClsVariablesSesion.Instancia, False, "COMPRA", pp.lstPuntoPedido)
            f.Show()
            Pulsar(CType(Campo(f, "btnAceptar"), Button))
        End Using
        Dim id = CInt(Escalar("SELECT MAX(id) FROM ordencompra"))
        Assert.Equal("BIENES DE CAMBIO|COMPRA", CStr(Escalar("SELECT CONCAT(tipo, '|', tipo_orden) FROM ordencompra WHERE id = @id", "@id", id)))
        ' The lines are saved in list order with the product's cost as importe: product 2 with 10
        ' units at 8500, then product 1 with 100 units at 150.
        Assert.Equal("2:10:8500,1:100:150", CStr(Escalar("SELECT GROUP_CONCAT(CONCAT(producto_id, ':', ROUND(cantidad), ':', ROUND(importe)) ORDER BY id) FROM ordencompra_linea WHERE ordencompra_id = @id", "@id", id)))
    End Sub

    ' ---- rules ----

    <Fact>
    Public Sub Totales_BonificacionesEnCadenaIvaEImpuestos_SinLineasBorradas()
        ' The bonuses apply one after another: 8500 × 0.90 = 7650, then × 0.95 = 7267.5 for
        ' precio. With IVA, 7267.5 × 1.21 = 8793.675, and × 4 units = 35174.7.
        Dim prod As New ordencompra_linea With {.cantidad = 4, .importe = 8500, .iva = 21, .bonif1 = 10, .bonif2 = 5}
        Assert.Equal(8500D, prod.v_PrecioSinIva)
        Assert.Equal(7267.5D, prod.precio)
        Assert.Equal(8793.675D, prod.v_PrecioFinal)
        Assert.Equal(35174.7D, prod.v_totallinea)
        ' A tax line (impuesto_id set) totals its importe as it is: neither its IVA nor its 50 %
        ' bonus is applied.
        Dim imp As New ordencompra_linea With {.impuesto_id = 7, .cantidad = 1, .importe = 850.5D, .iva = 21, .bonif1 = 50}
        Assert.Equal(850.5D, imp.v_totallinea)
        Dim borrada As New ordencompra_linea With {.cantidad = 1, .importe = 1000, .iva = 21, .EstadoFila = "D"}
        ' The line marked "D" is left out of the order total: 35174.7 + 850.5 = 36025.2.
        Dim oc As New ordencompra With {.lst_OrdencompraLinea = New List(Of ordencompra_linea) From {prod, imp, borrada}}
        Assert.Equal(36025.2D, oc.v_total)
    End Sub

    <Fact>
    Public Sub Vencimiento_SoloSinRecibirNiRehabilitar()
        ' This date is one day past the expiry limit, so only the state and the rehabilitada extra
        ' decide vVencida.
        Dim vieja = ClsMain.FechaHoy.AddDays(-(ordencompra.vDiasVencimiento + 1))
        Assert.True(New ordencompra With {.fecha = vieja, .estado = "APROBADO"}.vVencida)
        Assert.False(New ordencompra With {.fecha = vieja, .estado = "RECIBIDO"}.vVencida)
        Assert.False(New ordencompra With {.fecha = vieja, .estado = "INICIADO", .adicionales = "rehabilitada=1"}.vVencida)
        Assert.False(New ordencompra With {.fecha = ClsMain.FechaHoy, .estado = "INICIADO"}.vVencida)
    End Sub

End Class
