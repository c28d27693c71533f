Imports modCompras

''' <summary>
''' Invoice management, registration, credit notes and note types through the classes the
''' screens call, then the rules they rest on: balanced journal entries with taxes, the duplicate
''' number check and the reconciliation of a test invoice.
''' </summary>
Public Class GestionFacturasTests
    Implements IClassFixture(Of BaseDatos)

    Public Sub New(bd As BaseDatos)
        With ClsVariablesSesion.Instancia
            .Sucursal.FillBysucursal(3, .getConn)
            .Usuario.FillByUsuario(1, .getConn)
            .Empresa.FillByempresa(.Sucursal.empresa_id, .getConn)
        End With
    End Sub

    ''' <summary>
    ''' What FrmRegistracionProv_2015 saves on Aceptar: an expense line (FLETES, ADMINISTRACION) whose
    ''' price was entered in pesos, VAT 21 on a type A voucher, and the taxes given.
    ''' </summary>
    Private Shared Function Nuevo(proveedorId As Integer, tipoFactura As String, nro As String, importe As Decimal,
                                  Optional conciliado As Boolean = True, Optional percepcion As Decimal = 0) As ClsFacturas
        Dim cls As New ClsFacturas
        cls.Proveedor.FillByproveedor(proveedorId, ClsVariablesSesion.Instancia.getConn)
        With cls.Factura
            .tipo_factura = tipoFactura : .conciliado = conciliado : .v_real = True
            .Entidad = cls.Proveedor.Entidad : .entidad_id = cls.Proveedor.entidad_id
            .sucursal_id = 3 : .nro_factura = nro : .fecha = ClsMain.FechaHoy
            .vencimiento = CDate("1900-01-01") : .observacion = "" : .tipo = If(conciliado, "A", "X")
        End With
        Dim fl As New factura_linea With {.descripcion = "Flete", .cantidad = 1, .gasto_tipo_id = 1, .entidad_id = 1101,
                                          .sucursal_id = 3, .iva = If(conciliado, 21D, 0D), .EstadoFila = "N"c, .Factura = cls.Factura}
        fl.lst_Factura_Linea_Precio.Add(New factura_linea_precio With {.moneda_id = 1, .importe = importe, .conciliado = conciliado, .Factura_linea = fl})
        cls.Factura.lst_FacturaLinea.Add(fl)
        If percepcion <> 0 Then cls.Factura.lst_FacturaImpuesto.Add(New factura_impuesto With {.impuesto_id = 5, .importe = percepcion, .EstadoFila = "N"c})
        Return cls
    End Function

    Private Shared Sub Guardar(cls As ClsFacturas)
        cls.AdecuarPreciosDeLineas()
        cls.IniciarTrn()
        If cls.Factura.tipo_factura = "COMPRA" Then cls.PersistirFacturaCompra() Else cls.PersistirNotaCredDeb()
        cls.getTrn.Commit()
    End Sub

    Private Shared Function Valor(sql As String, ParamArray p() As Object) As Decimal
        Return CDec(EntidadBase.Escalar(sql, ClsVariablesSesion.Instancia.getConn, Nothing, p))
    End Function

    ''' <summary>A control or field of a screen (WithEvents controls are properties).</summary>
    Private Shared Function Campo(o As Object, nombre As String) As Object
        Const b = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim p = o.GetType.GetProperty(nombre, b)
        Return If(p IsNot Nothing, p.GetValue(o), o.GetType.GetField(nombre, b).GetValue(o))
    End Function

    ''' <summary>The supplier's FrmFacturasCompra (the host menu's invoices), shown.</summary>
    Private Shared Function FacturasCompra(proveedorId As Integer) As FrmFacturasCompra
        Dim prv As New proveedor
        prv.FillByproveedor(proveedorId, ClsVariablesSesion.Instancia.getConn)
        Dim f As New FrmFacturasCompra(prv, ClsVariablesSesion.Instancia)
        f.Show()
        Return f
    End Function

    ' ---- FrmRegistracionProv: registering an invoice saves it with its lines, taxes and journal entries ----

    <Fact>
    Public Sub Registrar_GuardaFacturaLineaImpuestoYAsientoBalanceado()
        Dim cls = Nuevo(1, "COMPRA", "0001-00000123", 1000, percepcion:=30)
        Guardar(cls)
        Dim id = cls.Factura.id
        Assert.Equal(1000D, Valor("SELECT SUM(precio * cantidad) FROM factura_linea WHERE factura_id = @f", "@f", id))
        Assert.Equal(30D, Valor("SELECT SUM(importe) FROM factura_impuesto WHERE factura_id = @f", "@f", id))
        ' Expense 826.45 + VAT 173.55 + perception 30 against the supplier's 1030.
        Assert.Equal(1030D, Math.Round(Valor("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p", "@p", cls.Factura.proceso_id), 2))
        Assert.Equal(1030D, Valor("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p", "@p", cls.Factura.proceso_id))
    End Sub

    ''' <summary>
    ''' 7 units for 6655.50 leave a unit price of 950.7857: every amount of the entry is at 2
    ''' decimals, and it balances with the supplier owing the 6655.50 shown. A net 48400.50 has a VAT
    ''' of 10164.105, and the supplier owes the 58564.61 shown (halves away from zero).
    ''' </summary>
    <Fact>
    Public Sub Registrar_PrecioUnitarioConCuatroDecimales_AsientoAlCentavo()
        For Each caso In {({"0001-00000124", 6655.5D, 7D, 6655.5D}), ({"0001-00000125", 58564.605D, 1D, 58564.61D})}
            Dim cls = Nuevo(1, "COMPRA", caso(0), caso(1))
            cls.Factura.lst_FacturaLinea(0).cantidad = caso(2)
            Guardar(cls)
            Dim p = cls.Factura.proceso_id
            Assert.Equal(CDec(caso(3)), Valor("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21100001", "@p", p))
            Assert.Equal(0D, Valor("SELECT SUM(debe - haber) FROM libro_diario WHERE proceso_id = @p", "@p", p))
            Assert.Equal(0D, Valor("SELECT COUNT(*) FROM libro_diario WHERE proceso_id = @p AND (debe <> ROUND(debe, 2) OR haber <> ROUND(haber, 2))", "@p", p))
        Next
    End Sub

    ''' <summary>
    ''' "Cargar gasto de caja" (FrmRegistracionProv with EFECTIVO): 10 for a net 48400.40 at 21, 3 for
    ''' 1234.50 at 10.5, 7 for 1000 at 21 and a perception of 987.65, 62126.26 in all. The invoice's
    ''' entry and the cash payment's, each under its own process, balance to the cent on that total.
    ''' Then 48400.50 and 12345.50 at 21 with an extra of U$S 100: the conciliated part and the
    ''' extra's each balance, the extra's MONEDA EXTRANJERA at its pair's 105000.
    ''' </summary>
    <Fact>
    Public Sub Registrar_GastoDeCajaEnEfectivo_CadaProcesoBalanceaAlCentavo()
        For Each dolares In {0D, 100D}
            Dim nro = If(dolares = 0, "0001-00000126", "0001-00000127")
            Dim cls = If(dolares = 0, Nuevo(1, "COMPRA", nro, 58564.484D, percepcion:=987.65D), Nuevo(1, "COMPRA", nro, 58564.605D))
            cls.Factura.lst_FacturaLinea(0).cantidad = 10
            For Each linea In If(dolares = 0, {({3D, 1234.5D, 10.5D}), ({7D, 1000D, 21D})}, {({1D, 12345.5D, 21D})})
                Dim fl As New factura_linea With {.descripcion = "Flete", .cantidad = linea(0), .gasto_tipo_id = 1, .entidad_id = 1101,
                                                  .sucursal_id = 3, .iva = linea(2), .EstadoFila = "N"c, .Factura = cls.Factura}
                fl.lst_Factura_Linea_Precio.Add(New factura_linea_precio With {.moneda_id = 1, .importe = linea(1) * (100 + linea(2)) / 100, .conciliado = True, .Factura_linea = fl})
                cls.Factura.lst_FacturaLinea.Add(fl)
            Next
            If dolares > 0 Then cls.Factura.lst_FacturaExtra.Add(New factura_extra With {.moneda_id = 2, .importe = dolares})
            Dim efectivo As New forma_pago
            efectivo.FillByforma_pago(1, ClsVariablesSesion.Instancia.getConn)
            cls.AdecuarPreciosDeLineas()
            cls.IniciarTrn() : cls.PersistirFacturaCompra(False, efectivo) : cls.getTrn.Commit()
            Const sql = "SELECT SUM({0}) FROM libro_diario WHERE comprobante = @c AND cuenta_id = {1} AND conciliado"
            Dim total = If(dolares = 0, 62126.26D, 73502.66D)
            Assert.Equal({total, total, total}, {Valor(String.Format(sql, "haber", 21100001), "@c", nro), Valor(String.Format(sql, "debe", 21100001), "@c", nro), Valor(String.Format(sql, "haber", 11100001), "@c", nro)})
            Assert.Equal(2D, Valor("SELECT COUNT(DISTINCT proceso_id) FROM libro_diario WHERE comprobante = @c", "@c", nro))
            Assert.Equal(0D, Valor("SELECT COUNT(*) FROM (SELECT proceso_id FROM libro_diario WHERE comprobante = @c GROUP BY proceso_id, conciliado, moneda_id HAVING SUM(debe - haber) <> 0) x", "@c", nro))
            If dolares > 0 Then Assert.Equal(105000D, Valor("SELECT SUM(debe) FROM libro_diario WHERE comprobante = @c AND cuenta_id = 14001 AND moneda_id = 1", "@c", nro))
        Next
    End Sub

    ' FrmRemitosProveedor's "Generar Nota de Crédito" on remito 30005 (goods sent back to supplier 1):
    ' FrmRegistracionProv saves a credit note tied to the remito's line. Two expenses added on its
    ' expense tab show as rows of their own, and the note's entry (amounts negative, VAT of
    ' 10164.084 and 129.6225) balances to the cent.
    <Fact>
    Public Sub RegistracionDesdeRemitoDeEgreso_GuardaNotaDeCreditoLigadaAlRemito()
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Dim r As New remito
        r.FillByremito(30005, ClsVariablesSesion.Instancia.getConn)
        Using f As New FrmRegistracionProv(prv, New List(Of remito) From {r}, True, False, False)
            f.Show()
            Campo(f, "tbcLineas").SelectedTab = Campo(f, "tbpGasto")
            For Each gasto In {({"MANTENIMIENTO", 10, 21D, "48400.40"}), ({"FLETES", 3, 10.5D, "1234.50"})}
                Campo(f, "cbxGasto").SelectedIndex = 0
                Campo(f, "cbxCentroCostos").SelectedIndex = 1
                Campo(f, "txtGasto").Text = gasto(0)
                Campo(f, "nudCantGasto").Value = gasto(1)
                Campo(f, "cbxIvaGasto").SelectedItem = gasto(2)
                Campo(f, "txtImporteGasto").Text = gasto(3)
                Campo(f, "btnAgregarGasto").PerformClick()
            Next
            Assert.Equal({"MARTILLO CARPINTERO 500G", "MANTENIMIENTO", "FLETES", "---- TOTALES ----"},
                         CType(Campo(f, "dgvLineas"), Windows.Forms.DataGridView).Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(x) CStr(x.Cells("colDescripcion").Value)).ToArray)
            CType(Campo(f, "txtComprobante1"), Windows.Forms.TextBox).Text = "0001"
            CType(Campo(f, "txtComprobante2"), Windows.Forms.TextBox).Text = "00000901"
            CType(Campo(f, "btnConfirmar"), Windows.Forms.Button).PerformClick()
        End Using
        Dim id = Valor("SELECT id FROM factura WHERE nro_factura = '0001-00000901'")
        Assert.Equal("NC COMPRA", CStr(EntidadBase.Escalar("SELECT tipo_factura FROM factura WHERE id = @f", ClsVariablesSesion.Instancia.getConn, Nothing, "@f", id)))
        Assert.Equal(1D, Valor("SELECT COUNT(*) FROM factura_linea_remito_linea x JOIN factura_linea l ON l.id = x.factura_linea_id WHERE l.factura_id = @f AND x.remito_linea_id = 30007", "@f", id))
        ' 8500 back on the remito, 58564.48 and 1364.12 of expenses.
        Dim p = Valor("SELECT proceso_id FROM factura WHERE id = @f", "@f", id)
        Assert.Equal(-68428.61D, Valor("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21100001", "@p", p))
        Assert.Equal(0D, Valor("SELECT SUM(debe - haber) FROM libro_diario WHERE proceso_id = @p", "@p", p))
    End Sub

    ' FrmRegistracionProv_2015's Buscar Remito on 0003-00030002 (3 x MARTILLO, line 30004): the saved line
    ' is tied to the remito line, and Buscar Remito no longer offers the remito.
    <Fact>
    Public Sub RegistracionConRemito_LigaLaLineaAlRemitoQueNoSeOfreceMas()
        Dim cls = Nuevo(1, "COMPRA", "0004-00000777", 0)
        Dim r As New remito
        r.FillByremito(30002, ClsVariablesSesion.Instancia.getConn)
        cls.lstRemitos.Add(r)
        cls.CargarRemitoEnFactura(False)
        Guardar(cls)
        Dim fl = cls.Factura.lst_FacturaLinea.Single.id
        Assert.Equal(3D, Valor("SELECT cantidad FROM factura_linea_remito_linea WHERE factura_linea_id = @fl AND remito_linea_id = 30004", "@fl", fl))
        Assert.Equal(CDec(fl), Valor("SELECT factura_linea_id FROM remito_linea WHERE id = 30004"))
        Dim buscar As New ClsRemito
        buscar.BuscarRemitos("no", "recibidos", cls.Proveedor.Entidad)
        Assert.DoesNotContain(30002, buscar.lst_Remito.Select(Function(x) x.id))
    End Sub

    ''' <summary>
    ''' FrmRegistracionProv: a product typed by its code (Enter) and its amount make a line that keeps
    ''' the product, and the totals box follows it.
    ''' </summary>
    <Fact>
    Public Sub FrmRegistracionProv_ProductoPorCodigo_LineaConProductoYTotales()
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Using f As New FrmRegistracionProv(prv, New List(Of remito), True, False, False)
            f.Show()
            Campo(f, "txtCodigoProducto").Text = "7790000000028"
            f.GetType.GetMethod("txtCodigoProducto_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(f, {Campo(f, "txtCodigoProducto"), New System.Windows.Forms.KeyPressEventArgs(ChrW(13))})
            Campo(f, "txtImporteMercaderia").Text = "1000"
            Campo(f, "btnAgregarLinea").PerformClick()
            Dim cls = CType(f.GetType.GetField("Cls", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ClsFacturas)
            Assert.Equal(2, cls.Factura.lst_FacturaLinea.Single.producto_id)
            Assert.Equal(cls.Factura.v_TotalFactura.ToString("C2"), Campo(f, "lblTotalFactura").Text)
            ' The expense tab offers the branches by their names.
            Assert.Equal("Casa Central", Campo(f, "cbxSucursalGasto").Text)
        End Using
    End Sub

    ' "Devolver Cheques": the rejected cheque 71500002, which supplier 1's debit note 0001-00000630
    ' charges, goes back to the portfolio as rejected on the movement tied to that note's line.
    <Fact>
    Public Sub DevolverCheques_ElRechazadoVuelveACarteraPorSuNotaDeDebito()
        Using f = FacturasCompra(1)
            Dim mensajes As New List(Of String)
            ConDialogos(AddressOf CType(Campo(f, "btnDevolverCheques"), Windows.Forms.ToolStripMenuItem).PerformClick,
                        Sub(d)
                            If TypeOf d Is modTesoreria.DlgCheque Then
                                CType(Campo(d, "btnAceptar"), Windows.Forms.Button).PerformClick()
                            Else
                                mensajes.Add(d.Text)
                                d.Close()
                            End If
                        End Sub)
            Assert.Empty(mensajes)
            ' Back in the portfolio, it is not offered to return again.
            Dim filas = -1
            ConDialogos(AddressOf CType(Campo(f, "btnDevolverCheques"), Windows.Forms.ToolStripMenuItem).PerformClick,
                        Sub(d)
                            filas = CType(Campo(d, "dgvFilas"), Windows.Forms.DataGridView).RowCount
                            d.Close()
                        End Sub)
            Assert.Equal(0, filas)
        End Using
        Assert.Equal("EN CARTERA - RECHAZADO|15002", CStr(EntidadBase.Escalar("SELECT CONCAT(e.nombre, '|', m.factura_linea_id) FROM cheque_movimiento m JOIN movimiento_estado e ON e.id = m.movimiento_estado_id WHERE m.cheque_id = 15002", ClsVariablesSesion.Instancia.getConn, Nothing)))
    End Sub

    ''' <summary>
    ''' FrmRegistracionProv_2015 (host menu), supplier 1: a line of 1000 and an extra of 500 in the
    ''' currency FrmFacturaExtra offers (the dollar). The extras grid names it; Aceptar saves the extra
    ''' and its dollar debt on the dollar supplier account, each currency's entry balanced.
    ''' </summary>
    <Fact>
    Public Sub Registracion2015_ExtraEnDolares_GuardadoConAsientoBalanceado()
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Dim mensajes As New List(Of String)
        Dim dialogo = Sub(d As Windows.Forms.Form)
                          If TypeOf d Is FrmFacturaLineaPrecio OrElse TypeOf d Is FrmFacturaExtra Then
                              Campo(d, "txtImporte").Text = If(TypeOf d Is FrmFacturaExtra, "500", "1000")
                              Campo(d, "btnAceptar").PerformClick()
                          Else
                              mensajes.Add(d.Text)
                              d.Close()
                          End If
                      End Sub
        Using f As New FrmRegistracionProv_2015(prv, "COMPRA")
            f.Show()
            Campo(f, "txtDescProd").Text = "MARTILLO CARPINTERO 500G"
            ConDialogos(AddressOf CType(Campo(f, "btnAgregarLinea"), Windows.Forms.Button).PerformClick, dialogo)
            ConDialogos(AddressOf CType(Campo(f, "btnAgregarExtra"), Windows.Forms.ToolStripMenuItem).PerformClick, dialogo)
            Assert.Equal("DOLAR", Campo(f, "dgvFacturaExtra").Rows(0).Cells("colExtraMoneda").FormattedValue)
            Campo(f, "txtComprobante1").Text = "0004"
            Campo(f, "txtComprobante2").Text = "00000778"
            ConDialogos(AddressOf CType(Campo(f, "btnAceptar"), Windows.Forms.Button).PerformClick, dialogo)
        End Using
        Assert.Empty(mensajes)
        Dim p = Valor("SELECT proceso_id FROM factura WHERE nro_factura = '0004-00000778' AND entidad_id = 1001")
        Assert.Equal(500D, Valor("SELECT x.importe FROM factura_extra x JOIN factura f ON f.id = x.factura_id WHERE f.proceso_id = @p AND x.moneda_id = 2", "@p", p))
        Assert.Equal(500D, Valor("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21100002 AND moneda_id = 2", "@p", p))
        Assert.Equal(0D, Valor("SELECT COUNT(*) FROM (SELECT moneda_id FROM libro_diario WHERE proceso_id = @p GROUP BY moneda_id HAVING ROUND(SUM(debe - haber), 2) <> 0) x", "@p", p))
    End Sub

    ''' <summary>The screen's first concept added with an amount of 100, given in the price dialog.</summary>
    Private Shared Sub AgregarConcepto(f As Windows.Forms.Form)
        Campo(f, "tbcLineas").SelectedTab = Campo(f, "tbpConcepto")
        Campo(f, "cbxServicio").SelectedIndex = 0
        ' The amount goes in this box where the screen shows it, else in the price dialog.
        Campo(f, "txtImporteConcepto").Text = "100"
        ConDialogos(AddressOf CType(Campo(f, "btnAgregarConcepto"), Windows.Forms.Button).PerformClick,
                    Sub(d)
                        Campo(d, "txtImporte").Text = "100"
                        Campo(d, "btnAceptar").PerformClick()
                    End Sub)
    End Sub

    ''' <summary>FrmRegistracionProv_2015 and FrmRegistracionProv on a test invoice (types as plain letters): a concept, its amount given in the price dialog, goes in as a line without VAT.</summary>
    <Fact>
    Public Sub Registracion2015_Prueba_ConceptoSinIva()
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        For Each f As Windows.Forms.Form In {New FrmRegistracionProv_2015(prv, "COMPRA", Nothing, False), New FrmRegistracionProv(prv, Nothing, False, False, "")}
            Using f
                f.Show()
                AgregarConcepto(f)
                Dim linea = CType(Campo(f, "Cls"), ClsFacturas).Factura.lst_FacturaLinea.Single
                Assert.Equal({1D, 0D}, {linea.cantidad, linea.iva})
                ' The amount column's currency format is its own: the quantity shows as a number.
                Assert.Equal(1D.ToString(), CType(Campo(f, "dgvLineas"), Windows.Forms.DataGridView).Rows(0).Cells("colCantidad").FormattedValue)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Form1's FacturaCompra opens supplier 1's invoice 0001-00010001 (10 screws): with a concept
    ''' added, the amount columns' currency format stays their own and the quantities show as numbers.
    ''' </summary>
    <Fact>
    Public Sub FrmFacturaCompra_ConceptoAgregado_CantidadesComoNumeros()
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Using f As New FrmFacturaCompra(ClsVariablesSesion.Instancia, factura.FillList(ClsVariablesSesion.Instancia.getConn).Find(Function(x) x.tipo_factura = "COMPRA"), prv)
            f.Show()
            AgregarConcepto(f)
            Dim dgv = CType(Campo(f, "dgvLineas"), Windows.Forms.DataGridView)
            Assert.Equal({10D.ToString(), 1D.ToString()}, {dgv.Rows(0).Cells("colCantidad").FormattedValue, dgv.Rows(1).Cells("colCantidad").FormattedValue})
        End Using
    End Sub

    ' ---- FrmFacturasCompra: the management screen finds it by number and dates, cancels and deletes it ----

    <Fact>
    Public Sub Gestion_BuscaAnulaYElimina()
        Dim reg = Nuevo(1, "COMPRA", "0001-00000555", 500)
        Guardar(reg)
        Dim cls As New ClsFacturasCompra
        cls.Proveedor = reg.Proveedor
        cls.CargarlstFacturasCompra(Date.MinValue, Date.MinValue, 3, 0, "00000555")
        Assert.Equal({reg.Factura.id}, cls.lstFacturasCompra.Select(Function(f) f.id).ToArray)
        cls.CargarlstFacturasCompra(ClsMain.FechaHoy.AddDays(-1), ClsMain.FechaHoy, 3)
        Assert.Contains(reg.Factura.id, cls.lstFacturasCompra.Select(Function(f) f.id))

        cls.Factura = cls.lstFacturasCompra.Single(Function(f) f.id = reg.Factura.id)
        cls.IniciarTrn() : cls.AnularFactura() : cls.getTrn.Commit()
        Assert.NotEqual(0D, Valor("SELECT anulado FROM factura WHERE id = @f", "@f", reg.Factura.id))
        ' The reverse entry cancels the supplier's debt.
        Assert.Equal(0D, Valor("SELECT SUM(haber - debe) FROM libro_diario WHERE cuenta_id = 21100001 AND comprobante = '0001-00000555'"))

        cls.IniciarTrn() : cls.EliminarFactura() : cls.getTrn.Commit()
        Assert.Equal(0D, Valor("SELECT COUNT(*) FROM factura WHERE id = @f", "@f", reg.Factura.id))
        Assert.Equal(0D, Valor("SELECT COUNT(*) FROM factura_linea WHERE factura_id = @f", "@f", reg.Factura.id))
        Assert.Equal(0D, Valor("SELECT COUNT(*) FROM libro_diario WHERE proceso_id = @p", "@p", reg.Factura.proceso_id))
    End Sub

    ' The demo vouchers of the payment screens (suppliers 1, 21 and 991, November): the management
    ' screen's total of each is what its entry owes the supplier (the credit note's negative).
    <Fact>
    Public Sub Gestion_TotalDeLosComprobantesDePagosEsLoQueAdeudaSuAsiento()
        Dim cls As New ClsFacturasCompra, n = 0
        For Each prv In {1, 21, 991}
            cls.Proveedor.FillByproveedor(prv, ClsVariablesSesion.Instancia.getConn)
            cls.CargarlstFacturasCompra(#11/1/2026#, #11/30/2026#, 3)
            For Each f In cls.lstFacturasCompra.Where(Function(x) x.id >= 40001 AndAlso x.id <= 40006)
                Assert.Equal(Valor("SELECT SUM(haber - debe) FROM libro_diario WHERE proceso_id = @p AND cuenta_id LIKE '211%'", "@p", f.proceso_id), f.v_TotalFactura)
                n += 1
            Next
        Next
        Assert.Equal(6, n)
    End Sub

    ' Invoice 0007-00020901 of supplier 3: 50 of product 1 (20 received with its remito 0003-00000501)
    ' and 2 of product 2 (remito 0003-00000502). "Generar Remito Ingr." offers the numbers still open
    ' and, for TODOS, hands the remito the quantities still pending.
    <Fact>
    Public Sub GenerarRemitoIngr_ConLasCantidadesPendientesDelRemitoElegido()
        Using f = FacturasCompra(3)
            f.GetType.GetMethod("cmsFactura_Opening", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, New ComponentModel.CancelEventArgs})
            Dim item = CType(Campo(f, "btnGenerarRemitoIngr"), Windows.Forms.ToolStripMenuItem)
            Assert.True(item.Enabled)
            Dim nros As New List(Of String), lineas As New List(Of String)
            ConDialogos(AddressOf item.PerformClick,
                        Sub(d)
                            If TypeOf d Is FrmIngresar Then
                                Dim cbx = CType(Campo(d, "cbxDato"), Windows.Forms.ComboBox)
                                nros = cbx.Items.Cast(Of String).ToList
                                cbx.SelectedItem = "TODOS"
                                d.DialogResult = Windows.Forms.DialogResult.OK
                            ElseIf TypeOf d Is modStock.FrmRemito Then
                                lineas = CType(CType(Campo(d, "dgvFilas"), Windows.Forms.DataGridView).DataSource, List(Of remito_linea)).Select(Function(l) l.producto_id & ":" & CInt(l.cantidad)).ToList
                                d.DialogResult = Windows.Forms.DialogResult.Cancel
                            End If
                        End Sub)
            Assert.Equal({"0003-00000502", "TODOS"}, nros)
            Assert.Equal({"1:30", "2:2"}, lineas)
        End Using
    End Sub

    ' The line menu's "Imprimir Etiqueta": one label per unit bought, handed to FrmEtiquetas.
    <Fact>
    Public Sub EtiquetaCompra_PasaUnaEtiquetaPorUnidadAFrmEtiquetas()
        Using f = FacturasCompra(3)
            Dim dgv = CType(Campo(f, "dgvFacturaLinea"), Windows.Forms.DataGridView)
            dgv.CurrentCell = dgv.Rows(0).Cells(1)
            Dim etiquetas As New List(Of FrmEtiquetas.Etiqueta)
            ConDialogos(AddressOf CType(Campo(f, "btnEtiquetaCompra"), Windows.Forms.ToolStripMenuItem).PerformClick,
                        Sub(d)
                            If TypeOf d Is FrmEtiquetas Then etiquetas = CType(Campo(d, "dgvEtiquetas"), Windows.Forms.DataGridView).DataSource
                            d.Close()
                        End Sub)
            Assert.Equal(50, etiquetas.Count)
            Assert.Equal("7790000000011", etiquetas.First.codigo)
        End Using
    End Sub

    ''' <summary>
    ''' FrmFacturasCompra shows what a search by number finds (the total and the lines), and a search
    ''' that finds fewer lines than the current line's row replaces them.
    ''' </summary>
    <Fact>
    Public Sub FrmFacturasCompra_BuscarPorNumeroMuestraTotalYLineas()
        Using f = FacturasCompra(1)
            Dim lineas = Campo(f, "dgvFacturaLinea")
            Campo(f, "txtNumero").Text = "0003-00001234"
            Campo(f, "btnBuscarFacturas").PerformClick()
            ' Demo invoice 60001: 100 x 121 + 10 x 110.50 and an IIBB perception of 250.
            Dim total As Windows.Forms.DataGridViewCell = Campo(f, "dgvFacturas").Rows(0).Cells("colTotalFactura")
            Assert.Equal(13455D, CDec(total.Value))
            ' The total shows whole: its column is as wide as its value.
            Assert.InRange(total.OwningColumn.Width, Windows.Forms.TextRenderer.MeasureText(CStr(total.FormattedValue), total.InheritedStyle.Font).Width, 1000)
            Assert.Equal("CABLE UNIPOLAR 2,5MM", lineas.Rows(1).Cells("colDescripcion").Value)
            Assert.Equal(12100D, CDec(lineas.Rows(0).Cells("colSubTotalNeto").Value))
            lineas.CurrentCell = lineas.Rows(1).Cells("colDescripcion")
            Campo(f, "txtNumero").Text = "0001-00010001"
            Campo(f, "btnBuscarFacturas").PerformClick()
            Assert.Equal(1, lineas.RowCount)
        End Using
    End Sub

    ' "Actualizar costos" on invoice 0003-00050001 of supplier 21 (1210 and 605 with VAT 21): DlgProductosDetalle
    ' opens with each line's new cost, its price net of VAT; that is the stored cost, so "Solo Cambios" marks neither.
    <Fact>
    Public Sub ActualizarCostos_ElDialogoMuestraLosCostosNuevos()
        Using f = FacturasCompra(21)
            Campo(f, "txtNumero").Text = "0003-00050001"
            Campo(f, "btnBuscarFacturas").PerformClick()
            Dim costos As New List(Of Decimal), marcadas = -1
            ConDialogos(AddressOf CType(Campo(f, "btnActCostosProd"), Windows.Forms.ToolStripMenuItem).PerformClick,
                        Sub(d)
                            Dim filas = CType(Campo(d, "dgvProductos"), Windows.Forms.DataGridView).Rows.Cast(Of Windows.Forms.DataGridViewRow)
                            costos = filas.Select(Function(r) CDec(r.Cells("colCostoBrutoAct").Value)).ToList
                            Campo(d, "cbxActualizar").Text = "Solo Cambios"
                            Campo(d, "btnAplicarActualizar").PerformClick()
                            marcadas = filas.Count(Function(r) CBool(r.Cells("colActualizarCheck").Value))
                            d.DialogResult = Windows.Forms.DialogResult.Cancel
                        End Sub)
            Assert.Equal({1000D, 500D}, costos)
            Assert.Equal(0, marcadas)
        End Using
    End Sub

    ' ---- FrmNotaCredDebProv: a credit note (amounts negative) reverses the supplier's debt ----

    <Fact>
    Public Sub NotaCredito_DisminuyeLaDeudaDelProveedor()
        Dim cls = Nuevo(3846, "NC COMPRA", "0002-00000088", -242)
        Guardar(cls)
        Assert.Equal("NC COMPRA", CStr(EntidadBase.Escalar("SELECT tipo_factura FROM factura WHERE id = @f", ClsVariablesSesion.Instancia.getConn, Nothing, "@f", cls.Factura.id)))
        Dim p = cls.Factura.proceso_id
        Assert.Equal(-242D, Valor("SELECT SUM(haber - debe) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21100001", "@p", p))
        Assert.Equal(0D, Math.Round(Valor("SELECT SUM(debe - haber) FROM libro_diario WHERE proceso_id = @p", "@p", p), 2))
    End Sub

    ' ---- frmCred_deb_tipo: the credit/debit note types: add, modify, delete ----

    <Fact>
    Public Sub TiposCredDeb_AltaModificacionYBaja()
        Dim cls As New ClsFacturaCompraCantidad
        cls.CredDebTipo = New cred_deb_tipo With {.descripcion = "RECUPERO DE GASTOS", .aplicable = "PROVEEDOR", .tipo_nota = "CREDITO", .cuenta_id = 41000001, .tiene_gastos = True, .EstadoFila = "N"c}
        cls.IniciarTrn() : cls.PersistirCreDeb() : cls.getTrn.Commit()
        Dim nuevo = ClsEnumerados.Instancia.lst_credDebTipo.Single(Function(t) t.descripcion = "RECUPERO DE GASTOS")
        Assert.True(nuevo.tiene_gastos)

        nuevo.descripcion = "RECUPERO DE GASTOS VARIOS" : nuevo.EstadoFila = "U"c
        cls.CredDebTipo = nuevo
        cls.IniciarTrn() : cls.PersistirCreDeb() : cls.getTrn.Commit()
        Assert.Contains("RECUPERO DE GASTOS VARIOS", ClsEnumerados.Instancia.lst_credDebTipo.Select(Function(t) t.descripcion))

        nuevo.EstadoFila = "D"c
        cls.IniciarTrn() : cls.PersistirCreDeb() : cls.getTrn.Commit()
        Assert.DoesNotContain(nuevo.id, ClsEnumerados.Instancia.lst_credDebTipo.Select(Function(t) t.id))
    End Sub

    ' ---- rules ----

    <Fact>
    Public Sub NroFacturaValido_RechazaElNumeroYaRegistradoDelProveedor()
        Dim guardada = Nuevo(1, "COMPRA", "0009-00000001", 100)
        Guardar(guardada)
        Assert.False(Nuevo(1, "COMPRA", "0009-00000001", 100).NroFacturaValido())
        ' The saved invoice does not clash with itself.
        Assert.True(guardada.NroFacturaValido())
        ' The same number of another supplier, or of a test voucher, is another voucher.
        Assert.True(Nuevo(3846, "COMPRA", "0009-00000001", 100).NroFacturaValido())
        Assert.True(Nuevo(1, "COMPRA", "0009-00000001", 100, conciliado:=False).NroFacturaValido())
    End Sub

    <Fact>
    Public Sub ConciliarPrueba_PasaLaFacturaDePruebaAlIvaConAsientoBalanceado()
        ' 7 units for 500 leave a unit price of 71.4286, so the line comes to 500.0002.
        Dim reg = Nuevo(1, "COMPRA", "2001-00000001", 500, conciliado:=False)
        reg.Factura.lst_FacturaLinea(0).cantidad = 7
        Guardar(reg)
        Dim cls As New ClsFacturasCompra
        cls.Proveedor = reg.Proveedor
        cls.Factura = reg.Factura
        cls.Factura.nro_factura = "0004-00000555"
        cls.IniciarTrn() : cls.ConciliarPrueba("2001-00000001") : cls.getTrn.Commit()
        Dim p = reg.Factura.proceso_id
        Assert.Equal(21D, Valor("SELECT iva FROM factura_linea WHERE factura_id = @f", "@f", reg.Factura.id))
        Assert.Equal(500D, Valor("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p", "@p", p))
        Assert.Equal(500D, Valor("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p", "@p", p))
        Assert.Equal("0004-00000555", CStr(EntidadBase.Escalar("SELECT comprobante FROM proceso WHERE id = @p", ClsVariablesSesion.Instancia.getConn, Nothing, "@p", p)))
    End Sub

    ''' <summary>A test invoice copied to its conciliated counterpart: the copy's prices are rows of its own, and the source keeps its conciliated price.</summary>
    <Fact>
    Public Sub DuplicarFacturaColor_LaCopiaGuardaSusPreciosYLaFuenteLosSuyos()
        Dim reg = Nuevo(1, "COMPRA", "2001-00000002", 500, conciliado:=False)
        Dim fl = reg.Factura.lst_FacturaLinea(0)
        fl.lst_Factura_Linea_Precio.Add(New factura_linea_precio With {.moneda_id = 1, .importe = 400, .conciliado = True, .Factura_linea = fl})
        Guardar(reg)
        Dim fuente = reg.Factura.id
        Assert.True(reg.DuplicarFacturaColor())
        reg.Factura.nro_factura = "0004-00000556" : reg.Factura.tipo = "A"
        Guardar(reg)
        Const precios = "SELECT COUNT(*) FROM factura_linea_precio p JOIN factura_linea l ON l.id = p.factura_linea_id WHERE l.factura_id = @f"
        Assert.Equal({1D, 1D}, {Valor(precios, "@f", fuente), Valor(precios, "@f", reg.Factura.id)})
    End Sub

End Class
