Imports System.IO
Imports System.Windows.Forms
Imports modCompras

''' <summary>Cost centres, the AFIP purchase/sales files, importing AFIP's received invoices.</summary>
Public Class CentroCostosAfipTests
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

    Private Shared Sub Persistir(cls As ClsCentroCostos)
        cls.IniciarTrn()
        cls.PersistirCentroCostos()
        cls.getTrn.Commit()
    End Sub

    ' ---- FrmCentroCostos: cost centres ----

    <Fact>
    Public Sub CentroCostos_SeCreaYSeLista()
        Dim cls As New ClsCentroCostos
        cls.CentroCostos.nombre = "LOGISTICA"
        Persistir(cls)

        Dim lst = EntidadBase.Listar(Of centro_costo)("SELECT * FROM centro_costo ORDER BY nombre", ClsVariablesSesion.Instancia.getConn)
        Dim cc = lst.Single(Function(x) x.nombre = "LOGISTICA")
        Dim ent = Sql("SELECT apellido, observacion FROM entidad WHERE id = " & cc.entidad_id).Rows(0)
        Assert.Equal("LOGISTICA", ent("apellido"))
        Assert.Equal("CENTRO DE COSTOS", ent("observacion"))
    End Sub

    <Fact>
    Public Sub CentroCostos_RenombrarUsaLaMismaEntidad_YEliminarLoBorra()
        Dim cls As New ClsCentroCostos
        cls.CentroCostos.nombre = "DEPOSITO"
        Persistir(cls)
        Dim entidadId = cls.CentroCostos.entidad_id
        Dim entidades = Sql("SELECT COUNT(*) n FROM entidad").Rows(0)("n")

        cls.CentroCostos.nombre = "DEPOSITO CENTRAL"
        Persistir(cls)
        Assert.Equal(entidadId, cls.CentroCostos.entidad_id)
        Assert.Equal(entidades, Sql("SELECT COUNT(*) n FROM entidad").Rows(0)("n"))
        Assert.Equal("DEPOSITO CENTRAL", Sql("SELECT apellido FROM entidad WHERE id = " & entidadId).Rows(0)(0))

        cls.CentroCostos.EstadoFila = "D"
        Persistir(cls)
        Assert.Equal(0, Sql("SELECT * FROM centro_costo WHERE id = " & cls.CentroCostos.id).Rows.Count)
    End Sub

    ' ---- FrmRelacionCentroCostoGasto: vehicle models and their products ----

    ''' <summary>
    ''' In the mode it starts in, the products grid stands on screen under its filters: with VINAGRE
    ''' (4th row) current, the two oils found by their description are related to the first model;
    ''' selected together, they then have that model in common.
    ''' </summary>
    <Fact>
    Public Sub RelacionCentroCostoGasto_FiltraDosProductosYLosRelacionaConElModelo()
        Using f As New FrmRelacionCentroCostoGasto(ClsVariablesSesion.Instancia)
            f.Show()
            Dim dgv = CType(f.Controls.Find("dgvProducto", True).Single, DataGridView)
            Assert.True(f.Controls.Find("pnlProducto", True).Single.Contains(dgv))
            dgv.CurrentCell = dgv.Rows(3).Cells(0)
            f.Controls.Find("txtProductoDescripcion", True).Single.Text = "ACEITE"
            dgv.SelectAll()
            CType(f.Controls.Find("btnRelacionarHeradarArriba", True).Single, Button).PerformClick()
            dgv.SelectAll()
            Assert.Equal("# Modelos Común: 1", f.Controls.Find("lblCantidadModelosEnComun", True).Single.Text)
        End Using
        Assert.Equal("3,50001,50004", Sql("SELECT GROUP_CONCAT(producto_id ORDER BY producto_id) FROM producto_modelo WHERE modelo_id = 20901").Rows(0)(0))
    End Sub

    ''' <summary>
    ''' VINAGRE related to RANGER 3.2 (after a name filter with TORO 2.0 current) and then taken off
    ''' with "Quitar Modelo/s" from VINAGRE's models is no longer among RANGER 3.2's products.
    ''' </summary>
    <Fact>
    Public Sub RelacionCentroCostoGasto_QuitarModeloLoSacaDeLosProductosDelModelo()
        Using f As New FrmRelacionCentroCostoGasto(ClsVariablesSesion.Instancia)
            f.Show()
            Dim g = Function(n As String) CType(f.Controls.Find(n, True).Single, DataGridView)
            Dim productosDeRanger = Function() g("dgvModeloProducto1").Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, producto).descripcion).ToList
            g("dgvCentroCosto1").CurrentCell = g("dgvCentroCosto1").Rows(2).Cells(0)
            f.Controls.Find("txtNombreModelo1", True).Single.Text = "RANGER"
            g("dgvCentroCosto1").CurrentCell = g("dgvCentroCosto1").Rows(1).Cells(0)
            g("dgvProducto").CurrentCell = g("dgvProducto").Rows(3).Cells(0)
            CType(f.Controls.Find("btnRelacionarHeradarArriba", True).Single, Button).PerformClick()
            g("dgvCentroCosto1").CurrentCell = g("dgvCentroCosto1").Rows(1).Cells(0)
            Assert.Contains("VINAGRE DE VINO 1 L", productosDeRanger())

            g("dgvProducto").CurrentCell = g("dgvProducto").Rows(3).Cells(0)
            g("dgvProductoModelo").Rows(0).Selected = True
            g("dgvProductoModelo").ContextMenuStrip.Items("btnQuitarModelo").PerformClick()
            g("dgvCentroCosto1").CurrentCell = g("dgvCentroCosto1").Rows(1).Cells(0)
            Assert.DoesNotContain("VINAGRE DE VINO 1 L", productosDeRanger())
        End Using
        Assert.Equal(0, Sql("SELECT * FROM producto_modelo WHERE modelo_id = 20902").Rows.Count)
    End Sub

    ''' <summary>Each mode link draws the whole of its two-line text: as much ink as the text itself.</summary>
    <Fact>
    Public Sub RelacionCentroCostoGasto_LosVinculosDeModoMuestranTodoSuTexto()
        Dim tinta = Function(b As Drawing.Bitmap) Enumerable.Range(0, b.Width * b.Height).Count(Function(i) b.GetPixel(i Mod b.Width, i \ b.Width).GetBrightness < 0.5)
        Using f As New FrmRelacionCentroCostoGasto(ClsVariablesSesion.Instancia)
            f.Show()
            For Each n In {"lklModelosProductos", "lklModelosModelos"}
                Dim l = CType(f.Controls.Find(n, True).Single, LinkLabel)
                Using dibujado As New Drawing.Bitmap(l.Width, l.Height), texto As New Drawing.Bitmap(l.Width, l.Height), g = Drawing.Graphics.FromImage(texto)
                    l.DrawToBitmap(dibujado, New Drawing.Rectangle(0, 0, l.Width, l.Height))
                    g.Clear(Drawing.Color.White)
                    g.DrawString(l.Text, New Drawing.Font(l.Font, l.Font.Style Or Drawing.FontStyle.Underline), Drawing.Brushes.Black, 0, 0)
                    Assert.True(tinta(dibujado) > 0.9 * tinta(texto), n & ": " & tinta(dibujado) & " / " & tinta(texto))
                End Using
            Next
        End Using
    End Sub

    ' ---- FrmRegInfCompVentas: the AFIP files (demo vouchers of September 2026, db/demo.sql) ----

    Private Shared Function Archivo(nombre As String) As String()
        Return File.ReadAllLines(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "AFIP", nombre), Text.Encoding.GetEncoding(1252))
    End Function

    <Fact>
    Public Sub RegInfCompVtas_ArchivosDeComprasUnRegistroPorFactura()
        Dim cls As New ClsDisRegInfCompVtas
        cls.CargarCompras(#9/1/2026#, 1)
        Dim grilla As New DataGridView With {.BindingContext = New BindingContext, .DataSource = cls.lstAfipCompra}
        cls.GenerarArchivoCompras("09-2026", grilla)
        cls.GenerarArchivoAlicuotaCompras("09-2026")

        Dim enMes = CInt(Sql("SELECT COUNT(*) FROM factura WHERE tipo_factura IN ('COMPRA','NC COMPRA','ND COMPRA') AND conciliado AND NOT anulado AND fecha >= '2026-09-01' AND fecha < '2026-10-01'").Rows(0)(0))
        Dim cbte = Archivo("REGINFO_CV_COMPRAS_CBTE_09-2026.txt")
        Assert.Equal(enMes, cbte.Length)
        Assert.All(cbte, Sub(l) Assert.Equal(325, l.Length))
        ' 31 August (60004) is out; 30 September (60005) is in.
        Assert.DoesNotContain(cbte, Function(l) l.StartsWith("20260831"))
        Assert.Contains(cbte, Function(l) l.StartsWith("20260930006"))

        Dim alic = Archivo("REGINFO_CV_COMPRAS_ALICUOTAS_09-2026.txt")
        Assert.All(alic, Sub(l) Assert.Equal(84, l.Length))
        ' One per rate of the A vouchers: 60001 has 21% and 10.5%, 60002 21%.
        Assert.Equal(2, alic.Count(Function(l) l.StartsWith("0010000300000000000000001234")))
        Assert.Equal(1, alic.Count(Function(l) l.StartsWith("0010000200000000000000000077")))
    End Sub

    <Fact>
    Public Sub RegInfCompVtas_CamposImportesYFechas()
        Dim cls As New ClsDisRegInfCompVtas
        cls.CargarCompras(#9/1/2026#, 1)
        Dim grilla As New DataGridView With {.BindingContext = New BindingContext, .DataSource = cls.lstAfipCompra}
        cls.GenerarArchivoCompras("09-2026", grilla)
        cls.GenerarArchivoAlicuotaCompras("09-2026")

        ' 60001: A, supplier 1, 100 x 121 at 21% + 10 x 110.50 at 10.5%, IIBB perception 250.
        Dim l = Archivo("REGINFO_CV_COMPRAS_CBTE_09-2026.txt").Single(Function(x) x.Substring(16, 20) = "00000000000000001234")
        Assert.Equal("20260905", l.Substring(0, 8))
        Assert.Equal("001", l.Substring(8, 3))
        Assert.Equal("00003", l.Substring(11, 5))
        Assert.Equal("80", l.Substring(52, 2))
        Assert.Equal("00000000030711111118", l.Substring(54, 20))
        Assert.Equal("000000001345500", l.Substring(104, 15))   ' total 13455.00
        Assert.Equal("000000000025000", l.Substring(179, 15))   ' IIBB perception
        Assert.Equal("PES0001000000", l.Substring(224, 13))      ' currency and rate 1.000000
        Assert.Equal("20", l.Substring(237, 2))                  ' two rates, operation code 0
        Assert.Equal("000000000220500", l.Substring(239, 15))   ' VAT credit 2100 + 105

        Dim alic = Archivo("REGINFO_CV_COMPRAS_ALICUOTAS_09-2026.txt")
        ' type, point of sale, number, doc code, CUIT, net, rate code (5 = 21%, 4 = 10.5%), VAT
        Dim clave = "001" & "00003" & "00000000000000001234" & "80" & "00000000030711111118"
        Assert.Contains(clave & "000000001000000" & "0005" & "000000000210000", alic)
        Assert.Contains(clave & "000000000100000" & "0004" & "000000000010500", alic)

        ' B voucher 60005: no rate row; its VAT (210) is credit only when computed as a whole.
        Assert.DoesNotContain(alic, Function(x) x.StartsWith("006"))
        ' So the B voucher 0690 and the C voucher 0045 count no rate in the vouchers file.
        Dim cbte = Archivo("REGINFO_CV_COMPRAS_CBTE_09-2026.txt")
        Assert.All({"690", "45"}, Sub(n) Assert.Equal("0", cbte.Single(Function(x) x.Substring(16, 20) = n.PadLeft(20, "0"c)).Substring(237, 1)))
        Assert.Equal(0D, cls.lstAfipCompra.Single(Function(x) x.TipoComp = 6 AndAlso x.NroComp = 690).CredFisComp)
        cls.CargarCompras(#9/1/2026#, 0)
        Assert.Equal(210D, cls.lstAfipCompra.Single(Function(x) x.TipoComp = 6 AndAlso x.NroComp = 690).CredFisComp)

        ' C voucher 60003 of a monotributista: exempt operation.
        Dim c = cls.lstAfipCompra.Single(Function(x) x.TipoComp = 11 AndAlso x.NroComp = 45)
        Assert.Equal(5000D, c.ImpOperEx)
        Assert.Equal("E", c.CdgoOper)

        ' An empty period gives no record.
        cls.CargarCompras(#1/1/2025#, 1)
        Assert.Empty(cls.lstAfipCompra)
    End Sub

    <Fact>
    Public Sub RegInfCompVtas_ArchivosDeVentasDelPuntoDeVenta()
        Dim cls As New ClsDisRegInfCompVtas
        cls.CargarVenta(#9/1/2026#, New List(Of Integer) From {60001})
        cls.GenerarComprobantesVenta("09-2026")
        cls.GenerarAlicuotasVenta("09-2026")

        Dim l = Archivo("REGINFO_CV_VENTAS_CBTE_09-2026.txt").Single
        Assert.Equal(266, l.Length)
        Assert.Equal("20260915" & "001" & "00005" & "00000000000000000101" & "00000000000000000101" & "80" & "00000000030701234565", l.Substring(0, 78))
        Assert.Equal("000000006050000", l.Substring(108, 15))  ' total 60500.00
        ' type, point of sale, number, net 50000.00, rate code 5 (21%), VAT 10500.00
        Assert.Equal("001" & "00005" & "00000000000000000101" & "000000005000000" & "0005" & "000000001050000", Archivo("REGINFO_CV_VENTAS_ALICUOTAS_09-2026.txt").Single)

        cls.CargarVenta(#9/1/2026#, New List(Of Integer))
        Assert.Empty(cls.lstFacturaVenta)
    End Sub

    ' ---- FrmImportarComprobantesAfip (tests/data/afip/MisComprobantesRecibidos.csv: two invoices of suppliers 3 and 3846) ----

    Private Shared ReadOnly Property Muestra As String
        Get
            Return Path.Combine(BaseDatos.Raiz, "tests", "data", "afip", "MisComprobantesRecibidos.csv")
        End Get
    End Property

    ''' <summary>A copy of the sample with texts replaced (pairs: text, replacement).</summary>
    Private Shared Function Variante(ParamArray pares As String()) As String
        Dim ruta = Path.Combine(Path.GetTempPath(), "MisComprobantesRecibidos_" & Guid.NewGuid.ToString("N") & ".csv")
        Dim texto = File.ReadAllText(Muestra)
        For i = 0 To pares.Length - 1 Step 2
            texto = texto.Replace(pares(i), pares(i + 1))
        Next
        File.WriteAllText(ruta, texto)
        Return ruta
    End Function

    <Fact>
    Public Sub ImportarComprobantesAfip_RegistraLasDosFacturas()
        Dim cls As New ClsImportarComprobantesAfip
        cls.LeerArchivo(Muestra)
        cls.Validar()
        Assert.Equal(2, cls.lstComprobantes.Count)
        Dim transportes = cls.lstComprobantes.Single(Function(x) x.cuit_emisor = "30722222229")
        Dim costa = cls.lstComprobantes.Single(Function(x) x.cuit_emisor = "30766666663")
        ' Supplier 3846's last expense invoice (60002) suggests its expense type, cost centre and tax.
        Assert.Equal(2, costa.gasto_tipo_id)
        Assert.Equal(1101, costa.centro_costo_id)
        Assert.Equal(5, costa.impuesto_id)
        transportes.gasto_tipo_id = 1
        transportes.centro_costo_id = 1101
        Assert.Empty(cls.ControlarAntesDeRegistrar)

        Assert.Equal(2, cls.RegistrarFacturas)

        Dim f = Sql("SELECT f.entidad_id, f.tipo, f.tipo_factura, f.fecha, SUM(l.precio * l.cantidad) lineas, COUNT(*) n FROM factura f JOIN factura_linea l ON l.factura_id = f.id WHERE f.nro_factura IN ('0004-00060310','0002-00060081') GROUP BY f.id ORDER BY f.fecha")
        Assert.Equal(2, f.Rows.Count)
        Assert.Equal({1003, 4846}, {CInt(f.Rows(0)("entidad_id")), CInt(f.Rows(1)("entidad_id"))})
        Assert.Equal(#12/2/2026#, CDate(f.Rows(0)("fecha")))
        Assert.Equal(60500D, CDec(f.Rows(0)("lineas")))
        Assert.Equal(2, CInt(f.Rows(1)("n")))                  ' one line per VAT rate
        Assert.Equal(11890D, CDec(f.Rows(1)("lineas")))        ' + 300 of other taxes = 12190
        Assert.Equal(300D, CDec(Sql("SELECT fi.importe FROM factura_impuesto fi JOIN factura f ON f.id = fi.factura_id WHERE f.nro_factura = '0002-00060081' AND fi.impuesto_id = 5").Rows(0)(0)))

        ' Read again, both are already loaded.
        cls = New ClsImportarComprobantesAfip
        cls.LeerArchivo(Muestra)
        cls.Validar()
        Assert.All(cls.lstComprobantes, Sub(c) Assert.Equal("YA CARGADA", c.str_estado))
    End Sub

    <Theory>
    <InlineData("""12190,00""", """12.190,0x""", "No se pudo interpretar el importe ""12.190,0x"".")>
    <InlineData("""2026-12-05""", """05-12-2026""", "No se pudo interpretar la fecha ""05-12-2026"".")>
    <InlineData("""Número Desde""", """Nro""", "falta la columna ""Número Desde""")>
    Public Sub ImportarComprobantesAfip_ArchivoConLineaMala_DaElMensajeDelCodigo(de As String, por As String, mensaje As String)
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() Call New ClsImportarComprobantesAfip().LeerArchivo(Variante(de, por)))
        Assert.Contains(mensaje, ex.Message)
    End Sub

    <Fact>
    Public Sub ImportarComprobantesAfip_ImportesYControles()
        ' Five cents over the lines go into the largest line's net; an unknown CUIT is an error (a
        ' new number for the other invoice, so it is not already loaded). A total written with a
        ' dot for decimals reads the same.
        Dim cls As ClsImportarComprobantesAfip
        For Each total In {"""60500,05""", """60500.05"""}
            cls = New ClsImportarComprobantesAfip
            cls.LeerArchivo(Variante("""60500,00""", total))
            Dim t = cls.lstComprobantes.Single(Function(x) x.cuit_emisor = "30722222229")
            Assert.Equal(50000.05D, t.lineas.Single.neto)
            Assert.Equal(60500.05D, t.lineas.Single.total)
        Next

        cls = New ClsImportarComprobantesAfip
        cls.LeerArchivo(Variante("30722222229", "30799999997", """60081""", """60082"""))
        cls.Validar()
        Dim sinProv = cls.lstComprobantes.Single(Function(x) x.cuit_emisor = "30799999997")
        Assert.Equal("ERROR", sinProv.str_estado)
        Assert.Contains("No existe un proveedor con CUIT 30799999997", sinProv.str_error)

        ' A chosen voucher without expense type is refused before registering.
        Dim costa = cls.lstComprobantes.Single(Function(x) x.cuit_emisor = "30766666663")
        costa.gasto_tipo_id = 0
        Assert.Contains(cls.ControlarAntesDeRegistrar, Function(m) m.Contains("falta indicar el rubro de gasto"))
    End Sub

End Class
