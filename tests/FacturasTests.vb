Imports modCompras

''' <summary>
''' Purchase invoices: FrmFacturaCompra over ClsFacturas, and FrmFacturaCompraCantidad over
''' ClsFacturaCompraCantidad, from remito 372 of supplier 25), as the screens join the classes.
''' </summary>
Public Class FacturasTests
    Implements IClassFixture(Of BaseDatos)

    Public Sub New(bd As BaseDatos)
        With ClsVariablesSesion.Instancia
            .Sucursal.FillBysucursal(3, .getConn)
            .Usuario.FillByUsuario(1, .getConn)
            .Empresa.FillByempresa(.Sucursal.empresa_id, .getConn)
        End With
    End Sub

    Private Shared Function Cuenta(sql As String, ParamArray p() As Object) As Decimal
        Dim v = EntidadBase.Consultar(sql, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn, p).Rows(0)(0)
        Return If(IsDBNull(v), 0D, CDec(v))
    End Function

    ''' <summary>An invoice of supplier 1 with one line (10 x 121 with IVA 21) and a perception of 25.</summary>
    Private Shared Function NuevaFacturaProveedor1(nro As String) As ClsFacturas
        Dim cls As New ClsFacturas
        cls.Proveedor.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        With cls.Factura
            .tipo_factura = "COMPRA" : .tipo = "A" : .conciliado = True : .v_real = True
            .Entidad = cls.Proveedor.Entidad : .entidad_id = cls.Proveedor.entidad_id
            .sucursal_id = 3 : .nro_factura = nro : .fecha = ClsMain.FechaHoy
            .lst_FacturaLinea.Add(New factura_linea With {.EstadoFila = "N"c, .descripcion = "TORNILLO HEXAGONAL 1/4 X 2", .producto_id = 1,
                                                         .cantidad = 10, .precio = 121, .iva = 21})
            .lst_FacturaImpuesto.Add(New factura_impuesto With {.EstadoFila = "N"c, .impuesto_id = 5, .importe = 25})
        End With
        Return cls
    End Function

    <Fact>
    Public Sub FacturaCompra_RegistraFacturaLineasImpuestosYAsientosBalanceados()
        Dim cls = NuevaFacturaProveedor1("0001-00000501")
        Assert.True(cls.NroFacturaValido())
        Assert.Equal(1235D, CDec(cls.Factura.v_TotalFactura))
        cls.IniciarTrn()
        cls.PersistirFacturaCompra()
        cls.getTrn.Commit()

        Dim id = cls.Factura.id
        Dim proc = cls.Factura.proceso_id
        Assert.Equal(1D, Cuenta("SELECT COUNT(*) FROM factura WHERE id = @id AND entidad_id = 1001 AND tipo_factura = 'COMPRA'", "@id", id))
        Assert.Equal(1210D, Cuenta("SELECT SUM(cantidad * precio) FROM factura_linea WHERE factura_id = @id", "@id", id))
        Assert.Equal(25D, Cuenta("SELECT SUM(importe) FROM factura_impuesto WHERE factura_id = @id", "@id", id))
        ' Goods 1000 + IVA 210 + perception 25 against the supplier's 1235.
        Assert.Equal(1235D, Cuenta("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p", "@p", proc))
        Assert.Equal(1235D, Cuenta("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p AND cuenta_id DIV 100 = 211000", "@p", proc))
        Assert.Equal(210D, Cuenta("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 11500001", "@p", proc))
    End Sub

    ''' <summary>A partial save keeps lines and remito links without journal entries (rolled back here so the
    ''' remito stays pending); the final one posts them balanced.</summary>
    <Fact>
    Public Sub FacturaCompraCantidad_DesdeRemito372_GuardaParcialSinAsientosYFinalAsentada()
        For Each parcial In {True, False}
            Dim prv As New proveedor
            prv.FillByproveedor(25, ClsVariablesSesion.Instancia.getConn)
            Dim rem1 As New remito()
            rem1.FillByremito(372, ClsVariablesSesion.Instancia.getConn)
            Dim cls As New ClsFacturaCompraCantidad
            cls.lstRemito = New List(Of remito) From {rem1}
            cls.lstRemitoLinea.AddRange(remito_linea.FillListByRemito(372, ClsVariablesSesion.Instancia.getConn))
            cls.Proveedor = prv
            With cls.Factura
                .tipo_factura = "COMPRA" : .conciliado = True : .EstadoFila = "N"c : .tipo = "A"
                .Entidad = prv.Entidad : .entidad_id = prv.entidad_id
            End With
            cls.CargarRemitoEnFactura(False, False, True)
            Assert.Equal(2, cls.Factura.lst_FacturaLinea.Count)
            ' 8 x 95000 and 4 x 120000, plus IVA 21.
            Assert.Equal(1500400D, CDec(cls.Factura.v_TotalFactura))
            cls.Factura.nro_factura = "0001-00010372"
            cls.Factura.fecha = ClsMain.FechaHoy
            cls.Factura.vFacturaParcialAdic = If(parcial, 1, 0)

            cls.IniciarTrn()
            cls.PersistirFacturaCompra(False, 1, Nothing, parcial, 1)
            Dim p = cls.Factura.proceso_id
            Assert.Equal(2D, Cuenta("SELECT COUNT(*) FROM factura_linea fl JOIN factura_linea_remito_linea x ON x.factura_linea_id = fl.id " &
                                    "WHERE fl.factura_id = @id AND x.remito_linea_id IN (10001, 10002)", "@id", cls.Factura.id))
            Dim debe = Cuenta("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p", "@p", p)
            Assert.Equal(If(parcial, 0D, 1500400D), debe)
            Assert.Equal(debe, Cuenta("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p", "@p", p))
            If parcial Then cls.getTrn.Rollback() Else cls.getTrn.Commit()
        Next
    End Sub

    ''' <summary>
    ''' A line with a bonificacion: goods before it and its VAT against the bonificacion with its VAT.
    ''' Autorizar OC, Cargar factura on an order of cable (7 % off), oil at 10.5 (4 % off), a service
    ''' and an expense: the lines post rounded, and the supplier is owed the 185798.63 shown, to the
    ''' cent of the entry's debits. Then an order of lines whose VAT each ends in .xx49 and one of
    ''' 100.50, whose VAT of 21.105 posts as the 21.11 shown, and two taxes of 10 and 20, each kept.
    ''' </summary>
    <Fact>
    Public Sub FacturaCompraCantidad_Bonificaciones_AsientoBalanceadoAlCentavo()
        For Each caso In {0, 1, 2}
            Dim orden = caso > 0
            Dim cls As New ClsFacturaCompraCantidad
            cls.Proveedor.FillByproveedor(If(orden, 1, 25), ClsVariablesSesion.Instancia.getConn)
            With cls.Factura
                .tipo_factura = "COMPRA" : .conciliado = True : .EstadoFila = "N"c : .tipo = "A"
                .Entidad = cls.Proveedor.Entidad : .entidad_id = cls.Proveedor.entidad_id
                .nro_factura = {"0012-00010500", "0004-00041501", "0004-00041502"}(caso) : .fecha = ClsMain.FechaHoy
            End With
            If caso = 2 Then
                cls.lstOrdenCompraLinea.AddRange({
                    New ordencompra_linea With {.descripcion = "CABLE", .producto_id = 4, .cantidad = 1, .importe = 100.69D, .iva = 21, .sucursal_id = 3},
                    New ordencompra_linea With {.descripcion = "MARTILLO", .producto_id = 2, .cantidad = 1, .importe = 200.69D, .iva = 21, .sucursal_id = 3},
                    New ordencompra_linea With {.descripcion = "INSTALACION", .servicio_id = 20001, .cantidad = 1, .importe = 300.69D, .iva = 21, .sucursal_id = 3},
                    New ordencompra_linea With {.descripcion = "FLETE", .gasto_tipo_id = 1, .cantidad = 1, .importe = 100.5D, .iva = 21, .sucursal_id = 3},
                    New ordencompra_linea With {.impuesto_id = 5, .cantidad = 1, .importe = 10},
                    New ordencompra_linea With {.impuesto_id = 6, .cantidad = 1, .importe = 20}})
                cls.CargarOrdenEnFactura()
            ElseIf orden Then
                cls.lstOrdenCompraLinea.AddRange({
                    New ordencompra_linea With {.descripcion = "CABLE", .producto_id = 1, .cantidad = 110, .importe = 402.15D, .iva = 21, .bonif1 = 7, .sucursal_id = 3},
                    New ordencompra_linea With {.descripcion = "ACEITE", .producto_id = 2, .cantidad = 18, .importe = 2745.3D, .iva = 10.5D, .bonif1 = 4, .sucursal_id = 3},
                    New ordencompra_linea With {.descripcion = "INSTALACION", .servicio_id = 20001, .cantidad = 3, .importe = 21400, .iva = 21, .sucursal_id = 3},
                    New ordencompra_linea With {.descripcion = "FLETE", .gasto_tipo_id = 1, .cantidad = 1, .importe = 4890.45D, .iva = 21, .sucursal_id = 3}})
                cls.CargarOrdenEnFactura()
            Else
                cls.Factura.lst_FacturaLinea.Add(New factura_linea With {.EstadoFila = "N"c, .descripcion = "CUBIERTA 195/65 R15 ENERGY",
                                                                        .cantidad = 8, .precio = 95000, .bonificacion = 38000, .iva = 21})
            End If
            Dim total = {722000D, 185798.63D, 880.11D}(caso)
            Assert.Equal(total, Math.Round(CDec(cls.Factura.v_TotalFactura), 2))
            cls.IniciarTrn()
            cls.PersistirFacturaCompra()
            cls.getTrn.Commit()
            Dim p = cls.Factura.proceso_id
            Assert.Equal(total, Cuenta("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21100001", "@p", p))
            Assert.Equal(0D, Cuenta("SELECT SUM(debe - haber) FROM libro_diario WHERE proceso_id = @p", "@p", p))
            If caso = 2 Then Assert.Equal(1D, Cuenta("SELECT COUNT(*) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 11500001 AND debe = 21.11", "@p", p))
        Next
    End Sub

    ''' <summary>
    ''' FrmRecargoFactura names its concepts with their tipo and starts on the configured one
    ''' (RECARGO); a surcharge added leaves the concepts and counts in the total.
    ''' </summary>
    <Fact>
    Public Sub RecargoFactura_ConceptosConSuTipo_ElAgregadoSumaAlTotal()
        Using f As New FrmRecargoFactura(ClsVariablesSesion.Instancia)
            f.Show()
            Dim cbx = CType(f.Controls.Find("cbxImpuesto", True)(0), System.Windows.Forms.ComboBox)
            Assert.Equal("RECARGO CREDITO", cbx.Text)
            f.Controls.Find("txtImporte", True)(0).Text = "150"
            CType(f.Controls.Find("btnAgregar", True)(0), System.Windows.Forms.Button).PerformClick()
            Assert.Equal(150D, CDec(CType(f.Controls.Find("dgvImpuestos", True)(0), System.Windows.Forms.DataGridView).Rows(0).Cells(0).Value))
            Assert.DoesNotContain("RECARGO CREDITO", cbx.Items.Cast(Of Object).Select(Function(i) cbx.GetItemText(i)))
            Assert.Equal("Recargo: " & 150D.ToString("C"), f.Controls.Find("gbxImpuestos", True)(0).Text)
        End Using
    End Sub

    ''' <summary>The AI import of a PDF (tests/data/facturas), as the screen calls it: header, both lines and the total.</summary>
    <Fact>
    Public Sub ImportarFacturaIA_LeeCabeceraLineasYTotalDelPdf()
        Dim prov As New proveedor
        prov.FillByproveedor(25, ClsVariablesSesion.Instancia.getConn)
        Dim imp As New ClsImportarFacturaCompra With {.Proveedor = prov}
        Dim pdf = IO.File.ReadAllBytes(IO.Path.Combine(BaseDatos.Raiz, "tests", "data", "facturas", "michelin_0012-00010500.pdf"))
        Dim strError As String = ""
        Dim fc = imp.GetDataFacturaCompraAsync(New List(Of String) From {Convert.ToBase64String(pdf)}, prov, True, strError)
        Assert.Equal("", strError & imp.strAdvertencia)
        Assert.Equal({"0012-00010500", "2026-12-10", "2027-01-09", "A", "1454420.00"}, {fc.nro_factura, fc.fecha, fc.vencimiento, fc.tipo, fc.total})
        Assert.Equal({"106543 CUBIERTA 195/65 R15 ENERGY 8 90250.00 21 722000.00", "106544 CUBIERTA 205/55 R16 PRIMACY 4 120000.00 21 480000.00"},
                     fc.lineas.Select(Function(l) String.Join(" ", l.codigo, l.descripcion, l.cantidad, l.importe, l.iva, l.subtotal)).ToArray())
    End Sub

    ''' <summary>
    ''' Saving with "Actualizar Costos Productos": DlgProductosDetalle hands each line the components and
    ''' lists to update; the new cost goes to the product's own row with the old rows in the history, and
    ''' a product with no PRECIO VENTA component set to a fixed price gets one that defines the price.
    ''' </summary>
    <Fact>
    Public Sub FacturaCompraCantidad_ActualizarCostos_ComponentesEHistorico()
        Dim cls As New ClsFacturaCompraCantidad
        cls.Proveedor.FillByproveedor(25, ClsVariablesSesion.Instancia.getConn)
        With cls.Factura
            .tipo_factura = "COMPRA" : .conciliado = True : .EstadoFila = "N"c : .tipo = "A"
            .Entidad = cls.Proveedor.Entidad : .entidad_id = cls.Proveedor.entidad_id
            .nro_factura = "0012-00010501" : .fecha = ClsMain.FechaHoy
            .lst_FacturaLinea.Add(New factura_linea With {.EstadoFila = "N"c, .producto_id = 3, .cantidad = 8, .precio = 121000, .iva = 21, .vCostoBrutoAct = 100000})
            .lst_FacturaLinea.Add(New factura_linea With {.EstadoFila = "N"c, .producto_id = 10001, .cantidad = 4, .precio = 145200, .iva = 21, .vCostoBrutoAct = 120000, .vTipoPrecioAct = "FIJO"})
        End With
        Using dlg As New DlgProductosDetalle(cls, ClsEnumerados.Instancia.lst_Moneda.First)
            dlg.Show()
            CType(dlg.Controls.Find("btnAceptar", True)(0), System.Windows.Forms.Button).PerformClick()
            Assert.Equal(System.Windows.Forms.DialogResult.OK, dlg.DialogResult)
        End Using
        Dim lstFlAct = cls.Factura.lst_FacturaLinea.FindAll(Function(fl) fl.vSeleccionadoAct)
        cls.IniciarTrn()
        cls.PersistirFacturaCompra(True, 1, lstFlAct, False, 1)
        cls.getTrn.Commit()

        ' The product's rows are updated, not repeated in the other list: one per component, FLETE (it had none) added once.
        Assert.Equal(100000D, Cuenta("SELECT importe FROM producto_calculo WHERE producto_id = 3 AND tipo_producto_calculo_id = 1"))
        Assert.Equal(5D, Cuenta("SELECT COUNT(*) FROM producto_calculo WHERE producto_id = 3"))
        Assert.Equal(95000D, Cuenta("SELECT importe FROM producto_calculo_historico WHERE producto_id = 3 AND tipo_producto_calculo_id = 1 AND lista_precio_id = 1"))
        Assert.Equal(188760D, Cuenta("SELECT importe FROM producto_calculo WHERE producto_id = 10001 AND tipo_producto_calculo_id = 6 AND lista_precio_id = 1 AND define_precio = 1"))
        Assert.Equal(0D, Cuenta("SELECT define_precio FROM producto_calculo WHERE producto_id = 10001 AND tipo_producto_calculo_id = 5 AND lista_precio_id = 1"))
    End Sub

End Class
