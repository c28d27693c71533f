Imports System.IO
Imports System.Text
Imports modEntities

''' <summary>
''' AFIP's purchase/sales information regime (RG 3685) for one month: loads the conciliated
''' purchase and sales vouchers with their VAT rates, and the IIBB perceptions and withholdings of
''' the company as collection agent, and writes the fixed-width files that AFIP (and ARBA, for
''' IIBB) import. Voucher and VAT rows are inf_comp_vent_afip / reg_impo_alic_cte_comp.
''' </summary>
Public Class ClsDisRegInfCompVtas
    Inherits ClsMain

    ''' <summary>
    ''' Purchase vouchers and their VAT-rate rows, filled by CargarCompras; both start as empty
    ''' lists, and each load replaces them rather than adding to them.
    ''' </summary>
    Public Property lstAfipCompra As New List(Of inf_comp_vent_afip)
    Public Property lstAfipAlicuotaCompra As New List(Of reg_impo_alic_cte_comp)
    ''' <summary>
    ''' Sales vouchers and their per-rate rows. CargarVenta fills them, and CargarPercepcionesIIBB
    ''' reloads them through CargarVenta, so the last of the two calls decides what the sales files
    ''' contain.
    ''' </summary>
    Public Property lstFacturaVenta As New List(Of factura)
    Public Property lstAlicuotaVenta As New List(Of AlicuotaVenta)
    ''' <summary>
    ''' Rows for the ARBA files, each list replaced by its own load method.
    ''' </summary>
    Public Property lstPercepcionesIIBB As New List(Of PercepcionIIBB)
    Public Property lstRetencionesIIBB As New List(Of RetencionIIBB)

    ''' <summary>One VAT rate of a sales voucher.</summary>
    Public Class AlicuotaVenta
        ''' <summary>
        ''' One row per sales voucher and VAT rate, zero rate included; amounts are stored positive,
        ''' so credit notes carry no minus here.
        ''' </summary>
        Public Property factura_id As Integer
        Public Property v_PrefijoTipoNro As String = ""
        Public Property TipoComp As Integer
        Public Property PtoVta As Integer
        Public Property NroComp As Long
        Public Property importeNeto As Decimal
        Public Property iva As Decimal
        Public Property alicuota As Decimal
    End Class

    ''' <summary>An IIBB perception charged on a sales voucher.</summary>
    Public Class PercepcionIIBB
        ''' <summary>
        ''' Amounts keep the sign of the voucher's lines and taxes; Monto writes a leading minus
        ''' when they are negative.
        ''' </summary>
        Public Property factura_id As Integer
        Public Property fecha As Date
        Public Property comprobante As String = ""
        Public Property letra As String = ""
        Public Property tipoComprobante As String = ""
        Public Property cuit As String = ""
        Public Property clienteAyN As String = ""
        Public Property importeOperacion As Decimal
        Public Property importePercepcion As Decimal
        Public Property alicuota As Decimal
        Public Property comprobante_asociado As String = ""
        Public Property observaciones As String = ""
    End Class

    ''' <summary>An IIBB withholding made on a payment order to a supplier.</summary>
    Public Class RetencionIIBB
        ''' <summary>
        ''' importeOperacion is the sum of the payment order's lines, importeRetenido the amount of
        ''' one withholding row.
        ''' </summary>
        Public Property orden_pago_id As Integer
        Public Property fecha As Date
        Public Property comprobante As String = ""
        Public Property cuit As String = ""
        Public Property clienteAyN As String = ""
        Public Property importeOperacion As Decimal
        Public Property importeRetenido As Decimal
        Public Property alicuota As Decimal
        Public Property comprobante_asociado As String = ""
        Public Property observaciones As String = ""
    End Class

#Region "Carga"

    ''' <summary>
    ''' Drops day and time: any date of a month, such as 15 March 10:30, gives 1 March, the start of
    ''' the half-open range from desde to desde plus one month that every load uses.
    ''' </summary>
    Private Shared Function PrimerDia(periodo As Date) As Date
        Return New Date(periodo.Year, periodo.Month, 1)
    End Function

    ''' <summary>
    ''' The conciliated, not cancelled purchase vouchers (invoices, credit and debit notes) of the
    ''' month. credFisComp is the index of the "CredFisComp" choice: 0 = the whole VAT is computed
    ''' as credit, 1 = detailed per voucher (VAT of A and M vouchers only).
    ''' </summary>
    Public Sub CargarCompras(periodo As Date, credFisComp As Integer)
        ' Reset first, so a second load for another month does not keep the previous rows.
        lstAfipCompra = New List(Of inf_comp_vent_afip)
        lstAfipAlicuotaCompra = New List(Of reg_impo_alic_cte_comp)
        Dim desde = PrimerDia(periodo)
        ' The bound fecha < first of next month takes in the whole last day, times included.
        Dim lst = EntidadBase.Listar(Of factura)("SELECT * FROM factura WHERE tipo_factura IN ('COMPRA','NC COMPRA','ND COMPRA') AND conciliado = 1 AND anulado = 0 AND fecha >= @desde AND fecha < @hasta ORDER BY fecha, id",
                                                getConn, "@desde", desde, "@hasta", desde.AddMonths(1))
        For Each f In lst
            ' Point of sale and number from the voucher's text number (see PartesNumero).
            Dim nro = PartesNumero(f.nro_factura)
            ' AFIP's table code when it is numeric, otherwise derived from letter and type.
            Dim codigo = CodigoCompra(f)
            Dim ent = f.Entidad
            ' The CUIT when present, otherwise the CUIL, reduced to its digits.
            Dim cuit = SoloDigitos(If(String.IsNullOrEmpty(ent.cuit), ent.cuil, ent.cuit))
            Dim alicuotas = AlicuotasDe(f)
            ' Rates other than zero; the zero-rate group is counted as exempt further down.
            Dim conIva = alicuotas.Where(Function(a) a.Key <> 0).ToList
            Dim c As New inf_comp_vent_afip
            With c
                .FecComp = f.fecha
                .TipoComp = codigo
                .PtoVta = nro.Item1
                .NroComp = nro.Item2
                .NroDespImp = ""
                ' Eleven digits count as a CUIT (code 80); anything else is sent as 96.
                .CdgoDocVend = If(cuit.Length = 11, 80, 96)
                ' An empty document gives 0 instead of reaching CLng with "".
                .NroIdVend = If(cuit = "", 0, CLng(cuit))
                .ApeyNomVend = ent.ApeyNom
                ' Absolute value, so credit notes report positive totals like every other amount
                ' of this row.
                .ImpTotOper = Math.Abs(TotalDe(f))
                ' Rows marked "D" are left out here and in every other sum of lines or taxes in
                ' this class. Each tax goes to the first bucket whose word appears in "grupo
                ' nombre": a tax named with both IIBB and IVA counts as IIBB because that test
                ' comes first, and anything unmatched ends in OtrTrib.
                For Each fi In f.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
                    Dim nombre = (fi.Impuesto.grupo & " " & fi.Impuesto.nombre).ToUpper
                    Dim imp = Math.Abs(fi.importe)
                    If nombre.Contains("IIBB") OrElse nombre.Contains("INGRESOS BRUTOS") Then
                        .ImpPerIngBru += imp
                    ElseIf nombre.Contains("MUNICIPAL") Then
                        .ImpPerImpMun += imp
                    ElseIf nombre.Contains("INTERNO") Then
                        .ImpImpInt += imp
                    ElseIf nombre.Contains("IVA") Then
                        .ImpPagCueValAg += imp
                    ElseIf nombre.Contains("GANANCIA") OrElse nombre.Contains("NACIONAL") Then
                        .ImpPagCueOtrImpNac += imp
                    Else
                        .OtrTrib += imp
                    End If
                Next
                ' Lines without VAT are exempt operations.
                .ImpOperEx = alicuotas.Where(Function(a) a.Key = 0).Sum(Function(a) Math.Abs(a.Value.Item1))
                .CdgoMon = "PES"
                .TipoCamb = 1D
                ' Only A and M vouchers declare their rate count: an A invoice with 21% and 10.5%
                ' lines gives 2, a B invoice gives 0.
                .CantAliIVA = If(f.tipo = "A" OrElse f.tipo = "M", conIva.Count, 0)
                ' "E" when the voucher has no line with VAT, such as one with only zero-rate
                ' lines.
                .CdgoOper = If(conIva.Count = 0, "E", "0")
                Dim ivaTotal = conIva.Sum(Function(a) Math.Abs(a.Value.Item2))
                ' Choice 0 credits the VAT of every voucher; choice 1 credits it only on A and M
                ' vouchers, the others get 0.
                .CredFisComp = If(credFisComp = 0 OrElse f.tipo = "A" OrElse f.tipo = "M", ivaTotal, 0)
                ' The emitter, its name and the commission VAT are set to zero or blank for every
                ' purchase voucher.
                .CuitEmi = 0
                .DenomEmi = ""
                .IVACom = 0
            End With
            lstAfipCompra.Add(c)
            ' B and C vouchers carry no discriminated VAT: they give no rate row.
            If f.tipo = "A" OrElse f.tipo = "M" Then
                For Each a In conIva
                    ' One row per non-zero rate, keyed by the same code, number and vendor
                    ' document as the voucher row, so the two files match.
                    lstAfipAlicuotaCompra.Add(New reg_impo_alic_cte_comp(codigo, nro.Item1, nro.Item2, c.CdgoDocVend, c.NroIdVend, Math.Abs(a.Value.Item1), CodigoAlicuota(a.Key), Math.Abs(a.Value.Item2)))
                Next
            End If
        Next
    End Sub

    ''' <summary>The conciliated sales vouchers of the month issued at the chosen points of sale.</summary>
    Public Sub CargarVenta(periodo As Date, ptosVta As List(Of Integer))
        lstFacturaVenta = New List(Of factura)
        lstAlicuotaVenta = New List(Of AlicuotaVenta)
        ' With no point of sale chosen the lists stay empty and nothing is queried.
        If ptosVta Is Nothing OrElse ptosVta.Count = 0 Then Return
        Dim desde = PrimerDia(periodo)
        ' The points are joined as "1,3,7" for FIND_IN_SET; purchases and tax payments are
        ' excluded by tipo_factura, so every other conciliated type counts as a sale.
        lstFacturaVenta = EntidadBase.Listar(Of factura)("SELECT * FROM factura WHERE tipo_factura NOT LIKE '%COMPRA%' AND tipo_factura <> 'PAGO IMPUESTO' AND conciliado = 1 AND anulado = 0 AND fecha >= @desde AND fecha < @hasta AND FIND_IN_SET(pto_vta_id, @ptos) ORDER BY fecha, nro_factura",
                                                         getConn, "@desde", desde, "@hasta", desde.AddMonths(1), "@ptos", String.Join(",", ptosVta))
        For Each f In lstFacturaVenta
            Dim nro = PartesNumero(f.nro_factura)
            For Each a In AlicuotasDe(f)
                ' Zero-rate groups are kept here; GenerarAlicuotasVenta drops them when writing.
                lstAlicuotaVenta.Add(New AlicuotaVenta With {.factura_id = f.id, .v_PrefijoTipoNro = f.v_PrefijoTipoNro, .TipoComp = CodigoVenta(f), .PtoVta = nro.Item1, .NroComp = nro.Item2,
                                     .alicuota = a.Key, .importeNeto = Math.Abs(a.Value.Item1), .iva = Math.Abs(a.Value.Item2)})
            Next
        Next
    End Sub

    ''' <summary>IIBB perceptions (the chosen ones, matched by tax name) charged on the month's sales vouchers.</summary>
    Public Sub CargarPercepcionesIIBB(periodo As Date, ptosVta As List(Of Integer), percepciones As List(Of percepcion))
        lstPercepcionesIIBB = New List(Of PercepcionIIBB)
        ' Reloads the month's sales with the same points of sale, replacing lstFacturaVenta and
        ' lstAlicuotaVenta, and scans those vouchers.
        CargarVenta(periodo, ptosVta)
        ' Matching is by tax name, case-insensitive; nothing else of the chosen perceptions is
        ' used.
        Dim nombres = percepciones.Select(Function(p) p.nombre.ToUpper).ToList
        For Each f In lstFacturaVenta
            For Each fi In f.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D" AndAlso nombres.Contains(x.Impuesto.nombre.ToUpper))
                ' The taxable base is the signed sum of the voucher's nets over all its rates,
                ' recomputed for each matching tax.
                Dim neto = AlicuotasDe(f).Sum(Function(a) a.Value.Item1)
                ' tipoComprobante is C for credit, D for debit, F otherwise; a net of 1000 with a
                ' perception of 30 gives an alicuota of 3.00, and a zero net gives 0 instead of
                ' dividing.
                Dim p As New PercepcionIIBB With {
                    .factura_id = f.id, .fecha = f.fecha, .comprobante = f.nro_factura, .letra = f.tipo,
                    .tipoComprobante = If(f.tipo_factura.Contains("CREDITO"), "C", If(f.tipo_factura.Contains("DEBITO"), "D", "F")),
                    .cuit = If(String.IsNullOrEmpty(f.Entidad.cuit), f.Entidad.cuil, f.Entidad.cuit), .clienteAyN = f.Entidad.ApeyNom,
                    .importeOperacion = neto, .importePercepcion = fi.importe,
                    .alicuota = If(neto = 0, 0, Math.Round(fi.importe * 100 / neto, 2)),
                    .comprobante_asociado = If(f.factura_id > 0, "Asociado a comprobante id " & f.factura_id, "")}
                ' A row whose CUIT does not have 11 digits is still listed, only flagged in
                ' observaciones.
                If SoloDigitos(p.cuit).Length <> 11 Then p.observaciones = "CUIT inválido"
                lstPercepcionesIIBB.Add(p)
            Next
        Next
    End Sub

    ''' <summary>IIBB withholdings (the chosen ones) made on the month's payment orders of the chosen points of sale.</summary>
    Public Sub CargarRetencionesIIBB(periodo As Date, ptosVta As List(Of Integer), retenciones As List(Of retencion))
        lstRetencionesIIBB = New List(Of RetencionIIBB)
        ' No withholding chosen means no rows; unlike sales, an empty point-of-sale list below
        ' means all points of sale.
        If retenciones Is Nothing OrElse retenciones.Count = 0 Then Return
        Dim desde = PrimerDia(periodo)
        Dim lst = EntidadBase.Listar(Of orden_pago_retencion)("SELECT r.* FROM orden_pago_retencion r JOIN orden_pago o ON o.id = r.orden_pago_id WHERE o.anulado = 0 AND r.fecha >= @desde AND r.fecha < @hasta AND FIND_IN_SET(r.retencion_id, @ret) AND (@todos = 1 OR FIND_IN_SET(o.pto_vta_id, @ptos)) ORDER BY r.fecha, r.id",
                                                               getConn, "@desde", desde, "@hasta", desde.AddMonths(1), "@ret", String.Join(",", retenciones.Select(Function(x) x.id)),
                                                               "@todos", If(ptosVta Is Nothing OrElse ptosVta.Count = 0, 1, 0), "@ptos", If(ptosVta Is Nothing, "", String.Join(",", ptosVta)))
        For Each r In lst
            Dim op As New orden_pago
            ' Each row loads its whole payment order, one load per withholding, to reach the
            ' supplier, the lines and the order number.
            op.Cargar(r.orden_pago_id, getConn)
            Dim ent = op.Proveedor.Entidad
            ' The base is the sum of the order's lines: 10000 with 250 withheld gives an alicuota
            ' of 2.50.
            Dim base = op.lst_OrdenPagoLinea.Sum(Function(l) l.importe)
            Dim ret As New RetencionIIBB With {
                .orden_pago_id = r.orden_pago_id, .fecha = r.fecha, .comprobante = r.v_RetencionComprobante,
                .cuit = If(String.IsNullOrEmpty(ent.cuit), ent.cuil, ent.cuit), .clienteAyN = ent.ApeyNom,
                .importeOperacion = base, .importeRetenido = r.importe_retenido,
                .alicuota = If(base = 0, 0, Math.Round(r.importe_retenido * 100 / base, 2)),
                .comprobante_asociado = "Orden de pago " & op.nro_orden}
            ' Same CUIT check as for perceptions: flagged, still written.
            If SoloDigitos(ret.cuit).Length <> 11 Then ret.observaciones = "CUIT inválido"
            lstRetencionesIIBB.Add(ret)
        Next
    End Sub

#End Region

#Region "Archivos"

    Private Shared Function Carpeta() As String
        ' The AFIP folder under the user's Documents; CreateDirectory does nothing when it already
        ' exists.
        Dim dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "AFIP")
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Private Shared Sub Escribir(nombre As String, lineas As IEnumerable(Of String))
        ' Overwrites any file of the same name, encoded in code page 1252, one line per row.
        File.WriteAllLines(Path.Combine(Carpeta(), nombre), lineas, Encoding.GetEncoding(1252))
    End Sub

    ''' <summary>REGINFO_CV_COMPRAS_CBTE: 325 characters per voucher. Only the rows left in the grid are written.</summary>
    Public Sub GenerarArchivoCompras(periodo As String, grilla As DataGridView)
        ' Rows come from the grid's bound items, so vouchers taken out of the grid are not written
        ' and rows bound to Nothing are skipped.
        Dim filas = grilla.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, inf_comp_vent_afip)).Where(Function(x) x IsNot Nothing)
        ' Fields are concatenated with no separator; widths come from Num, Alfa and Imp, and the
        ' exchange rate uses 10 digits with 6 decimals, so 1 becomes 0001000000.
        Escribir("REGINFO_CV_COMPRAS_CBTE_" & periodo & ".txt", filas.Select(Function(c) _
            c.FecComp.ToString("yyyyMMdd") & Num(c.TipoComp, 3) & Num(c.PtoVta, 5) & Num(c.NroComp, 20) & Alfa(c.NroDespImp, 16) &
            Num(c.CdgoDocVend, 2) & Num(c.NroIdVend, 20) & Alfa(c.ApeyNomVend, 30) & Imp(c.ImpTotOper) & Imp(c.ImpTotConQNIntPNG) &
            Imp(c.ImpOperEx) & Imp(c.ImpPagCueValAg) & Imp(c.ImpPagCueOtrImpNac) & Imp(c.ImpPerIngBru) & Imp(c.ImpPerImpMun) &
            Imp(c.ImpImpInt) & Alfa(c.CdgoMon, 3) & Imp(c.TipoCamb, 10, 6) & Num(c.CantAliIVA, 1) & Alfa(c.CdgoOper, 1) &
            Imp(c.CredFisComp) & Imp(c.OtrTrib) & Num(c.CuitEmi, 11) & Alfa(c.DenomEmi, 30) & Imp(c.IVACom)))
    End Sub

    ''' <summary>REGINFO_CV_COMPRAS_ALICUOTAS: 84 characters per VAT rate.</summary>
    Public Sub GenerarArchivoAlicuotaCompras(periodo As String)
        ' Written straight from lstAfipAlicuotaCompra as loaded, independent of the voucher grid.
        Escribir("REGINFO_CV_COMPRAS_ALICUOTAS_" & periodo & ".txt", lstAfipAlicuotaCompra.Select(Function(a) _
            Num(a.TipoComp, 3) & Num(a.PtoVta, 5) & Num(a.NroComp, 20) & Num(a.CdgoDocVend, 2) & Num(a.NroIdVend, 20) &
            Imp(a.ImpNetGra) & Num(a.AliIva, 4) & Imp(a.ImpLiq)))
    End Sub

    ''' <summary>REGINFO_CV_VENTAS_CBTE: 266 characters per voucher.</summary>
    Public Sub GenerarComprobantesVenta(periodo As String)
        ' Each line is rebuilt from the factura: number, buyer document and rate groups are
        ' recomputed rather than taken from lstAlicuotaVenta.
        Escribir("REGINFO_CV_VENTAS_CBTE_" & periodo & ".txt", lstFacturaVenta.Select(Function(f)
                                                                                            Dim nro = PartesNumero(f.nro_factura)
                                                                                            Dim doc = SoloDigitos(If(String.IsNullOrEmpty(f.Entidad.cuit), f.Entidad.cuil, f.Entidad.cuit))
                                                                                            Dim alic = AlicuotasDe(f)
                                                                                            Dim exento = alic.Where(Function(a) a.Key = 0).Sum(Function(a) Math.Abs(a.Value.Item1))
                                                                                            ' The count is at least 1: a voucher with only
                                                                                            ' exempt lines still declares one rate.
                                                                                            Dim cant = Math.Max(1, alic.Where(Function(a) a.Key <> 0).Count)
                                                                                            ' The voucher number fills both 20-digit number
                                                                                            ' fields; document code 80 for 11 digits, 99 when
                                                                                            ' empty, 96 otherwise, with the digits right-aligned
                                                                                            ' in zeros. "E" when every rate group is zero, which
                                                                                            ' also holds for a voucher with no lines.
                                                                                            Return f.fecha.ToString("yyyyMMdd") & Num(CodigoVenta(f), 3) & Num(nro.Item1, 5) & Num(nro.Item2, 20) & Num(nro.Item2, 20) &
                                                                                                Num(If(doc.Length = 11, 80, If(doc = "", 99, 96)), 2) & Alfa(doc, 20, "0"c, True) & Alfa(f.Entidad.ApeyNom, 30) &
                                                                                                Imp(Math.Abs(TotalDe(f))) & Imp(0) & Imp(0) & Imp(exento) & Imp(0) & Imp(0) & Imp(0) & Imp(0) &
                                                                                                "PES" & Imp(1D, 10, 6) & Num(cant, 1) & If(alic.All(Function(a) a.Key = 0), "E", "0") & Imp(0) & "00000000"
                                                                                        End Function))
    End Sub

    ''' <summary>REGINFO_CV_VENTAS_ALICUOTAS: 62 characters per VAT rate.</summary>
    Public Sub GenerarAlicuotasVenta(periodo As String)
        ' Zero-rate groups are dropped, so an exempt-only voucher has a voucher row but no rate
        ' row.
        Escribir("REGINFO_CV_VENTAS_ALICUOTAS_" & periodo & ".txt", lstAlicuotaVenta.Where(Function(a) a.alicuota <> 0).Select(Function(a) _
            Num(a.TipoComp, 3) & Num(a.PtoVta, 5) & Num(a.NroComp, 20) & Imp(a.importeNeto) & Num(CodigoAlicuota(a.alicuota), 4) & Imp(a.iva)))
    End Sub

    ''' <summary>
    ''' ARBA perceptions: CUIT (13, with dashes), date dd/mm/yyyy, voucher type (F/C/D), letter,
    ''' branch (4), number (8), taxable amount (12) and perception (11), with sign, and "A".
    ''' </summary>
    Public Sub GenerarArchivoPercepcionesIIBB(periodo As String)
        ' No separators; the voucher number is split into a 4-digit branch and an 8-digit number.
        Escribir("PERCEPCIONES_IIBB_" & periodo & ".txt", lstPercepcionesIIBB.Select(Function(p)
                                                                                        Dim nro = PartesNumero(p.comprobante)
                                                                                        ' A 12-wide taxable amount of 1234.5 becomes
                                                                                        ' 000001234.50.
                                                                                        Return CuitConGuiones(p.cuit) & p.fecha.ToString("dd/MM/yyyy") & Alfa(p.tipoComprobante, 1) & Alfa(p.letra, 1) &
                                                                                            Num(nro.Item1, 4) & Num(nro.Item2, 8) & Monto(p.importeOperacion, 12) & Monto(p.importePercepcion, 11) & "A"
                                                                                    End Function))
    End Sub

    ''' <summary>ARBA withholdings: CUIT (13, with dashes), date dd/mm/yyyy, branch (4), number (8), amount (11) and "A".</summary>
    Public Sub GenerarArchivoRetencionesIIBB(periodo As String)
        Escribir("RETENCIONES_IIBB_" & periodo & ".txt", lstRetencionesIIBB.Select(Function(r)
                                                                                      Dim nro = PartesNumero(r.comprobante)
                                                                                      ' Same layout rules as the perceptions, without
                                                                                      ' voucher type and letter.
                                                                                      Return CuitConGuiones(r.cuit) & r.fecha.ToString("dd/MM/yyyy") & Num(nro.Item1, 4) & Num(nro.Item2, 8) & Monto(r.importeRetenido, 11) & "A"
                                                                                  End Function))
    End Sub

#End Region

#Region "Auxiliares"

    ''' <summary>"0001-00001234" gives (1, 1234); a number without a dash is all number.</summary>
    Private Shared Function PartesNumero(nro As String) As Tuple(Of Integer, Long)
        ' An empty number gives (0, 0).
        If String.IsNullOrEmpty(nro) Then Return Tuple.Create(0, 0L)
        Dim partes = nro.Split("-"c)
        ' Only the first two dash parts count, with non-digits removed: "A 0003-00000456" gives
        ' (3, 456).
        If partes.Length >= 2 Then Return Tuple.Create(CInt(Val(SoloDigitos(partes(0)))), CLng(Val(SoloDigitos(partes(1)))))
        ' Without a dash the digits are the number and the point of sale is 0: "1234" gives (0,
        ' 1234).
        Return Tuple.Create(0, CLng(Val(SoloDigitos(nro))))
    End Function

    Private Shared Function SoloDigitos(s As String) As String
        If s Is Nothing Then Return ""
        ' Keeps only digit characters: "30-12345678-1" gives 30123456781, and Nothing gives an
        ' empty text.
        Return New String(s.Where(Function(ch) Char.IsDigit(ch)).ToArray)
    End Function

    ''' <summary>Per VAT rate: net and VAT of the lines. Line prices are VAT-inclusive, discounts included.</summary>
    Private Shared Function AlicuotasDe(f As factura) As Dictionary(Of Decimal, Tuple(Of Decimal, Decimal))
        Dim res As New Dictionary(Of Decimal, Tuple(Of Decimal, Decimal))
        For Each fl In f.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
            ' bonificacion is an amount taken off the line total, not a percentage.
            Dim total As Decimal = fl.precio * fl.cantidad - fl.bonificacion
            ' Prices include VAT: a 21% line of 121 gives a net of 100.00; VAT is the remainder,
            ' so net plus VAT always equals the line total.
            Dim neto As Decimal = Math.Round(total / (1 + fl.iva / 100), 2)
            Dim prev = If(res.ContainsKey(fl.iva), res(fl.iva), Tuple.Create(0D, 0D))
            ' Lines with the same rate add up: 121 and 60.5 at 21% give (150, 31.5).
            res(fl.iva) = Tuple.Create(prev.Item1 + neto, prev.Item2 + (total - neto))
        Next
        Return res
    End Function

    Private Shared Function TotalDe(f As factura) As Decimal
        ' Gross lines plus every tax row of the voucher, signed; callers take the absolute value.
        Return f.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(fl) CDec(fl.precio * fl.cantidad - fl.bonificacion)) +
               f.lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D").Sum(Function(fi) fi.importe)
    End Function

    ''' <summary>AFIP's VAT rate codes: 0% 3, 10.5% 4, 21% 5, 27% 6, 5% 8, 2.5% 9.</summary>
    Private Shared Function CodigoAlicuota(porc As Decimal) As Integer
        ' Rounded to two decimals before matching, so 21.004 counts as 21.
        Select Case Math.Round(porc, 2)
            Case 0 : Return 3
            Case 10.5D : Return 4
            Case 21 : Return 5
            Case 27 : Return 6
            Case 5 : Return 8
            Case 2.5D : Return 9
        End Select
        ' Any rate outside the table is reported with code 5, the one for 21%.
        Return 5
    End Function

    Private Shared Function CodigoCompra(f As factura) As Integer
        Dim cod = afip_tablas.GetCodigoComprobante(f)
        ' IsNumeric guards CInt: a non-numeric table code falls back to the letter.
        If IsNumeric(cod) Then Return CInt(cod)
        Return CodigoPorLetra(f.tipo_factura, f.tipo)
    End Function

    Private Shared Function CodigoVenta(f As factura) As Integer
        Return CodigoPorLetra(f.tipo_factura, f.tipo)
    End Function

    ''' <summary>AFIP voucher codes by letter: invoice A 1 / B 6 / C 11 / M 51, debit note +1, credit note +2.</summary>
    Private Shared Function CodigoPorLetra(tipoFactura As String, letra As String) As Integer
        Dim baseCod = 1
        ' Any letter other than B, C or M, A included, uses base 1.
        Select Case letra
            Case "B" : baseCod = 6
            Case "C" : baseCod = 11
            Case "M" : baseCod = 51
        End Select
        Dim t = tipoFactura.ToUpper
        ' Debit is tested before credit: "NC COMPRA" with letter B gives 8, "ND COMPRA" with
        ' letter A gives 2.
        If t.StartsWith("ND") OrElse t.Contains("DEBITO") Then Return baseCod + 1
        If t.StartsWith("NC") OrElse t.Contains("CREDITO") Then Return baseCod + 2
        Return baseCod
    End Function

    Private Shared Function Num(valor As Long, largo As Integer) As String
        ' Sign dropped and zero-padded: 1234 at width 8 gives 00001234; a longer value keeps only
        ' its leftmost digits, 123456 at width 4 giving 1234.
        Return Math.Abs(valor).ToString.PadLeft(largo, "0"c).Substring(0, largo)
    End Function

    Private Shared Function Alfa(valor As String, largo As Integer, Optional relleno As Char = " "c, Optional aLaIzquierda As Boolean = False) As String
        Dim s = If(valor, "")
        ' Nothing counts as empty; longer text is cut to the width, shorter text padded on the
        ' right, or on the left when aLaIzquierda.
        If s.Length > largo Then s = s.Substring(0, largo)
        Return If(aLaIzquierda, s.PadLeft(largo, relleno), s.PadRight(largo, relleno))
    End Function

    ''' <summary>An amount without separator: 15 digits with 2 decimals unless told otherwise.</summary>
    Private Shared Function Imp(valor As Decimal, Optional largo As Integer = 15, Optional decimales As Integer = 2) As String
        ' Scales to an integer: 1234.5 with 2 decimals gives 123450, padded to 000000000123450.
        Dim entero = CLng(Math.Round(Math.Abs(valor) * CDec(10 ^ decimales), 0))
        Dim s = entero.ToString.PadLeft(largo, "0"c)
        ' The minus replaces the first padding digit so the width stays: -1234.5 gives
        ' -00000000123450.
        If valor < 0 Then s = "-" & s.Substring(1)
        Return s
    End Function

    ''' <summary>An amount with a decimal point and sign, zero-padded: -0001234.50.</summary>
    Private Shared Function Monto(valor As Decimal, largo As Integer) As String
        ' Absolute value with two decimals and a point whatever the culture; the minus takes one
        ' padded position, -1234.5 at width 11 giving -0001234.50.
        Dim s = Math.Abs(Math.Round(valor, 2)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        Return If(valor < 0, "-" & s.PadLeft(largo - 1, "0"c), s.PadLeft(largo, "0"c))
    End Function

    Private Shared Function CuitConGuiones(cuit As String) As String
        ' Digits padded to 11 and split 2-8-1: 30123456781 gives 30-12345678-1; dashes in the
        ' input are ignored.
        Dim d = SoloDigitos(cuit).PadLeft(11, "0"c)
        Return d.Substring(0, 2) & "-" & d.Substring(2, 8) & "-" & d.Substring(10, 1)
    End Function

#End Region

End Class
