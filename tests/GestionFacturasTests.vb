Imports modCompras

''' <summary>
''' Jobs 5-8 (invoice management, registration, credit notes, note types) through the classes the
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

    Private Shared Function Ctl(f As System.Windows.Forms.Form, nombre As String) As Object
        Return f.Controls.Find(nombre, True)(0)
    End Function

    ' ---- job 6: registering an invoice saves it with its lines, taxes and journal entries ----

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
    ''' FrmRegistracionProv: a product typed by its code (Enter) and its amount make a line that keeps
    ''' the product, and the totals box follows it.
    ''' </summary>
    <Fact>
    Public Sub FrmRegistracionProv_ProductoPorCodigo_LineaConProductoYTotales()
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Using f As New FrmRegistracionProv(prv, New List(Of remito), True, False, False)
            f.Show()
            Ctl(f, "txtCodigoProducto").Text = "7790000000028"
            f.GetType.GetMethod("txtCodigoProducto_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(f, {Ctl(f, "txtCodigoProducto"), New System.Windows.Forms.KeyPressEventArgs(ChrW(13))})
            Ctl(f, "txtImporteMercaderia").Text = "1000"
            Ctl(f, "btnAgregarLinea").PerformClick()
            Dim cls = CType(f.GetType.GetField("Cls", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ClsFacturas)
            Assert.Equal(2, cls.Factura.lst_FacturaLinea.Single.producto_id)
            Assert.Equal(cls.Factura.v_TotalFactura.ToString("C2"), Ctl(f, "lblTotalFactura").Text)
        End Using
    End Sub

    ' ---- job 5: the management screen finds it by number and dates, cancels and deletes it ----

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

    ''' <summary>
    ''' FrmFacturasCompra shows what a search by number finds (the total and the lines), and a search
    ''' that finds fewer lines than the current line's row replaces them.
    ''' </summary>
    <Fact>
    Public Sub FrmFacturasCompra_BuscarPorNumeroMuestraTotalYLineas()
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Using f As New FrmFacturasCompra(prv, ClsVariablesSesion.Instancia)
            f.Show()
            Dim lineas = Ctl(f, "dgvFacturaLinea")
            Ctl(f, "txtNumero").Text = "0003-00001234"
            Ctl(f, "btnBuscarFacturas").PerformClick()
            ' Demo invoice 60001: 100 x 121 + 10 x 110.50 and an IIBB perception of 250.
            Assert.Equal(13455D, CDec(Ctl(f, "dgvFacturas").Rows(0).Cells("colTotalFactura").Value))
            Assert.Equal("CABLE UNIPOLAR 2,5MM", lineas.Rows(1).Cells("colDescripcion").Value)
            lineas.CurrentCell = lineas.Rows(1).Cells("colDescripcion")
            Ctl(f, "txtNumero").Text = "0001-00010001"
            Ctl(f, "btnBuscarFacturas").PerformClick()
            Assert.Equal(1, lineas.RowCount)
        End Using
    End Sub

    ' ---- job 7: a credit note (amounts negative) reverses the supplier's debt ----

    <Fact>
    Public Sub NotaCredito_DisminuyeLaDeudaDelProveedor()
        Dim cls = Nuevo(3846, "NC COMPRA", "0002-00000088", -242)
        Guardar(cls)
        Assert.Equal("NC COMPRA", CStr(EntidadBase.Escalar("SELECT tipo_factura FROM factura WHERE id = @f", ClsVariablesSesion.Instancia.getConn, Nothing, "@f", cls.Factura.id)))
        Dim p = cls.Factura.proceso_id
        Assert.Equal(-242D, Valor("SELECT SUM(haber - debe) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21100001", "@p", p))
        Assert.Equal(0D, Math.Round(Valor("SELECT SUM(debe - haber) FROM libro_diario WHERE proceso_id = @p", "@p", p), 2))
    End Sub

    ' ---- job 8: the credit/debit note types: add, modify, delete ----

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
        Dim reg = Nuevo(1, "COMPRA", "2001-00000001", 500, conciliado:=False)
        Guardar(reg)
        Dim cls As New ClsFacturasCompra
        cls.Proveedor = reg.Proveedor
        cls.Factura = reg.Factura
        cls.Factura.nro_factura = "0004-00000555"
        cls.IniciarTrn() : cls.ConciliarPrueba("2001-00000001") : cls.getTrn.Commit()
        Dim p = reg.Factura.proceso_id
        Assert.Equal(21D, Valor("SELECT iva FROM factura_linea WHERE factura_id = @f", "@f", reg.Factura.id))
        Assert.Equal(500D, Valor("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p", "@p", p))
        Assert.Equal(500D, Math.Round(Valor("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p", "@p", p), 1))
        Assert.Equal("0004-00000555", CStr(EntidadBase.Escalar("SELECT comprobante FROM proceso WHERE id = @p", ClsVariablesSesion.Instancia.getConn, Nothing, "@p", p)))
    End Sub

End Class
