' Replaces the remote services that modWebServices calls (the AI invoice reading service and the
' Zalritix / SimpleCommerce web shop), which are not reachable from here. A small HTTP server on
' this machine does the work from its input:
'   POST <url>factura-compra : reads the text of the PDFs sent (base64) with PdfPig and finds the
'                              invoice number, dates, letter, total and the lines in it.
'   POST <url>productos      : the shop's catalogue: the products sent are added or replaced (by
'                              id) in a JSON file kept on this machine.
' modWebServices reaches it through its settings (url_api_ia, url_api_zalritix), which point here.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

Namespace ServiciosLocales

    Public Class ServidorLocal

        Private Shared ReadOnly _servidores As New Dictionary(Of String, HttpListener)
        Private Shared ReadOnly _bloqueo As New Object

        ''' <summary>File of the shop's catalogue (products received).</summary>
        Public Shared Property ArchivoCatalogo As String = Path.Combine(Path.GetTempPath(), "zalritix_catalogo.json")

        ''' <summary>
        ''' Starts the server on <paramref name="url"/> (e.g. http://127.0.0.1:8787/) in this process,
        ''' unless it already runs. Only addresses of this machine are served.
        ''' </summary>
        Public Shared Sub Asegurar(url As String)
            Dim u As New Uri(url)
            If Not (u.IsLoopback) Then Return
            Dim prefijo As String = u.GetLeftPart(UriPartial.Authority) & "/"
            SyncLock _bloqueo
                If _servidores.ContainsKey(prefijo) Then Return
                Dim l As New HttpListener
                l.Prefixes.Add(prefijo)
                Try
                    l.Start()
                Catch ex As HttpListenerException
                    ' Another process already serves this address.
                    Return
                End Try
                _servidores(prefijo) = l
                Dim hilo As New Threading.Thread(Sub() Atender(l)) With {.IsBackground = True, .Name = "ServidorLocal " & prefijo}
                hilo.Start()
            End SyncLock
        End Sub

        Private Shared Sub Atender(l As HttpListener)
            While l.IsListening
                Dim ctx As HttpListenerContext
                Try
                    ctx = l.GetContext()
                Catch ex As Exception
                    Return
                End Try
                Dim respuesta As String
                Dim estado As Integer = 200
                Try
                    Dim cuerpo As String
                    Using r As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                        cuerpo = r.ReadToEnd()
                    End Using
                    Dim ruta As String = ctx.Request.Url.AbsolutePath.TrimEnd("/"c).ToLower()
                    If ruta.EndsWith("/factura-compra") Then
                        respuesta = LeerFacturaCompra(cuerpo)
                    ElseIf ruta.EndsWith("/productos") Then
                        respuesta = GuardarProductos(cuerpo)
                    Else
                        estado = 404
                        respuesta = Json(New Dictionary(Of String, Object) From {{"error", "Ruta desconocida: " & ruta}})
                    End If
                Catch ex As Exception
                    estado = 400
                    respuesta = Json(New Dictionary(Of String, Object) From {{"error", ex.Message}})
                End Try
                Dim bytes = Encoding.UTF8.GetBytes(respuesta)
                ctx.Response.StatusCode = estado
                ctx.Response.ContentType = "application/json; charset=utf-8"
                ctx.Response.ContentLength64 = bytes.Length
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                ctx.Response.Close()
            End While
        End Sub

        Private Shared Function Json(o As Object) As String
            Return New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}.Serialize(o)
        End Function

        Private Shared Function DeJson(s As String) As Dictionary(Of String, Object)
            Return New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}.Deserialize(Of Dictionary(Of String, Object))(s)
        End Function

#Region "Lectura de facturas"

        Private Shared ReadOnly CulturaAR As CultureInfo = CultureInfo.GetCultureInfo("es-AR")
        Private Const Num As String = "(-?\d{1,3}(?:[.,]\d{3})*(?:[.,]\d{1,4})?|-?\d+(?:[.,]\d{1,4})?)"
        Private Shared ReadOnly rxNroAfip As New Regex("Punto\s+de\s+Venta:?\s*(\d{1,5})\s*Comp\.?\s*Nro:?\s*(\d{1,8})", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxNro As New Regex("\b(\d{4,5})\s*-\s*(\d{8})\b")
        Private Shared ReadOnly rxFecha As New Regex("\b(\d{1,2})[/.-](\d{1,2})[/.-](\d{4})\b")
        Private Shared ReadOnly rxFechaEmision As New Regex("Fecha[^\d\n]{0,30}?(\d{1,2}[/.-]\d{1,2}[/.-]\d{4})", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxVencimiento As New Regex("(?:Vto|Venc\w*)[^\d\n]{0,40}(\d{1,2}[/.-]\d{1,2}[/.-]\d{4})", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxLetra As New Regex("(?:FACTURA|NOTA\s+DE\s+CR[EÉ]DITO|NOTA\s+DE\s+D[EÉ]BITO)\s+([ABCEM])\b|^\s*([ABCEM])\s*$|C[oó]d(?:igo)?\.?\s*0?(\d{1,3})\b|\b([ABCEM])\s*-\s*\d{4,5}\s*-\s*\d{8}\b", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        ' A line whose label says Total (not Subtotal) and ends in an amount; the IVA/VAT amount lines.
        Private Shared ReadOnly rxTotal As New Regex("^[^\d\n]*\bTotal\b[^\d\n]*?\$?\s*" & Num & "\s*$", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        Private Shared ReadOnly rxIvaImporte As New Regex("^\s*(?:IVA|VAT)\b[^\n]*?\$?\s*" & Num & "\s*$", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        ' A detail line: a code, a description and the numbers that end the line ("$" before, "%" after).
        Private Shared ReadOnly rxLinea As New Regex("^\s*(\S+)\s+(.+?)((?:\s+\$?\s*-?\d[\d.,]*%?)+)\s*$")
        Private Shared ReadOnly rxValor As New Regex("(-?\d[\d.,]*)(%?)")
        Private Shared ReadOnly rxPorcIva As New Regex("(\d{1,2}(?:[.,]\d{1,2})?)\s*%")

        ''' <summary>
        ''' Request: {"archivos": [base64 of PDF, ...], "tipos_iva": "21; 10.5", "tipos": "A, B", "proveedor": "..."}.
        ''' Answer: the invoice (nro_factura, fecha, vencimiento, tipo, total, lineas) with numbers in
        ''' invariant format, and "advertencias" when the lines do not add up to the total.
        ''' </summary>
        Private Shared Function LeerFacturaCompra(cuerpo As String) As String
            Dim pedido = DeJson(cuerpo)
            Dim texto As New StringBuilder
            For Each b64 In CType(pedido("archivos"), IEnumerable)
                Dim bytes = Convert.FromBase64String(CStr(b64))
                Using doc = PdfDocument.Open(bytes)
                    For Each pagina In doc.GetPages()
                        texto.AppendLine(ContentOrderTextExtractor.GetText(pagina, True))
                    Next
                End Using
            Next
            Dim t As String = texto.ToString()
            If t.Trim() = "" Then Throw New Exception("El documento no tiene texto legible.")

            Dim tiposIva As List(Of Decimal) = CStr(If(pedido.ContainsKey("tipos_iva"), pedido("tipos_iva"), "")).Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries) _
                .Select(Function(x) ANumero(x.Trim())).Where(Function(x) x > 0).ToList()
            Dim tipos As List(Of String) = CStr(If(pedido.ContainsKey("tipos"), pedido("tipos"), "")).Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries) _
                .Select(Function(x) x.Trim().ToUpper()).ToList()

            Dim r As New Dictionary(Of String, Object)
            Dim m = rxNroAfip.Match(t)
            If Not m.Success Then m = rxNro.Match(t)
            r("nro_factura") = If(m.Success, CInt(m.Groups(1).Value).ToString("0000") & "-" & CLng(m.Groups(2).Value).ToString("00000000"), "")

            ' The issue date: the first date labelled Fecha (not a due date); the due date: the one
            ' labelled Vto/Venc, else a later date labelled Fecha.
            Dim fechas = rxFechaEmision.Matches(t).Cast(Of Match)().Where(Function(x) Not rxVencimiento.IsMatch(x.Value)) _
                .Select(Function(x) AFecha(x.Groups(1).Value)).Where(Function(x) x.HasValue).ToList()
            Dim fecha As Date? = fechas.FirstOrDefault()
            If Not fecha.HasValue Then
                m = rxFecha.Match(t)
                If m.Success Then fecha = AFecha(m.Value)
            End If
            r("fecha") = If(fecha.HasValue, fecha.Value.ToString("yyyy-MM-dd"), "")
            m = rxVencimiento.Match(t)
            Dim venc As Date? = If(m.Success, AFecha(m.Groups(1).Value), fechas.FirstOrDefault(Function(x) fecha.HasValue AndAlso x.Value > fecha.Value))
            r("vencimiento") = If(venc.HasValue, venc.Value.ToString("yyyy-MM-dd"), "")

            r("tipo") = Letra(t, tipos)

            ' The document's total: the largest amount on a Total line (the subtotal comes before the taxes).
            Dim total As Decimal = rxTotal.Matches(t).Cast(Of Match)().Select(Function(x) ANumero(x.Groups(1).Value)).DefaultIfEmpty(0D).Max()
            r("total") = total.ToString(CultureInfo.InvariantCulture)

            ' Whether the detail's header puts the quantity before the unit price (so when there is no header).
            Dim renglones = t.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim cab = renglones.Select(Function(x) x.ToLower()).FirstOrDefault(Function(x) x.Contains("cant") AndAlso (x.Contains("precio") OrElse x.Contains("unit")))
            Dim cantPrimero = cab Is Nothing OrElse cab.IndexOf("cant") < If(cab.Contains("precio"), cab.IndexOf("precio"), cab.IndexOf("unit"))

            Dim lineas As New List(Of Dictionary(Of String, Object))
            For Each renglon In renglones
                Dim ml = rxLinea.Match(renglon)
                If Not ml.Success Then Continue For
                Dim valores = rxValor.Matches(ml.Groups(3).Value).Cast(Of Match)().ToList()
                Dim sinPorcentaje = valores.Where(Function(x) x.Groups(2).Value = "").ToList()
                Dim numeros = sinPorcentaje.Select(Function(x) ANumero(x.Groups(1).Value)).ToList()
                Dim pcts = valores.Where(Function(x) x.Groups(2).Value = "%").Select(Function(x) ANumero(x.Groups(1).Value)).ToList()
                ' The line's amount is the last of its numbers that is quantity by unit price of two
                ' before it, less a discount written "n %" on the line (to a cent a unit).
                Dim calce = (From s In Enumerable.Range(0, numeros.Count).Reverse() From i In Enumerable.Range(0, s) From j In Enumerable.Range(i + 1, s - i - 1)
                         From d In {0D}.Concat(pcts)
                         Let cant = If(cantPrimero, numeros(i), numeros(j)), precio = If(cantPrimero, numeros(j), numeros(i))
                         Where cant > 0 AndAlso precio > 0 AndAlso Math.Abs(cant * precio * (1D - d / 100D) - numeros(s)) <= Math.Max(0.02D, cant * 0.01D)
                         Select New With {cant, precio, d, .subtotal = numeros(s), .desde = sinPorcentaje(i).Index}).FirstOrDefault()
                If calce Is Nothing Then Continue For
                ' A "n %" on the line that is an allowed VAT rate is the line's VAT.
                Dim ivaLinea = pcts.FirstOrDefault(Function(x) x <> calce.d AndAlso tiposIva.Contains(x))
                lineas.Add(New Dictionary(Of String, Object) From {
                    {"codigo", ml.Groups(1).Value},
                    {"descripcion", (ml.Groups(2).Value & ml.Groups(3).Value.Substring(0, calce.desde)).Trim().TrimEnd("$"c).Trim()},
                    {"cantidad", calce.cant.ToString(CultureInfo.InvariantCulture)},
                    {"importe", calce.precio.ToString(CultureInfo.InvariantCulture)},
                    {"bonificacion", Math.Round(calce.cant * calce.precio * calce.d / 100D, 2).ToString(CultureInfo.InvariantCulture)},
                    {"tipo_bonificacion", "Importe"},
                    {"iva", If(ivaLinea > 0, ivaLinea.ToString(CultureInfo.InvariantCulture), Nothing)},
                    {"subtotal", calce.subtotal.ToString(CultureInfo.InvariantCulture)}})
            Next
            r("lineas") = lineas

            ' The VAT rate of the other lines: the VAT amounts written in the text over the lines' sum,
            ' as the nearest allowed rate; else the allowed rate written most often as "nn %".
            Dim ivaDoc As Decimal = 21D
            Dim sumaLineas As Decimal = lineas.Sum(Function(l) ANumero(CStr(l("subtotal"))))
            Dim ivaImporte As Decimal = rxIvaImporte.Matches(t).Cast(Of Match)().Sum(Function(x) ANumero(x.Groups(1).Value))
            Dim conteo = rxPorcIva.Matches(t).Cast(Of Match)().Select(Function(x) ANumero(x.Groups(1).Value)) _
                .Where(Function(x) tiposIva.Count = 0 OrElse tiposIva.Contains(x)).GroupBy(Function(x) x).OrderByDescending(Function(g) g.Count()).FirstOrDefault()
            If ivaImporte > 0 AndAlso sumaLineas > 0 Then
                Dim tasa = ivaImporte * 100D / sumaLineas
                ivaDoc = If(tiposIva.Count > 0, tiposIva.OrderBy(Function(x) Math.Abs(x - tasa)).First(), Math.Round(tasa, 2))
            ElseIf conteo IsNot Nothing Then
                ivaDoc = conteo.Key
            ElseIf tiposIva.Count > 0 Then
                ivaDoc = tiposIva.Max()
            End If
            For Each l In lineas.Where(Function(x) x("iva") Is Nothing)
                l("iva") = ivaDoc.ToString(CultureInfo.InvariantCulture)
            Next

            Dim advertencias As New List(Of String)
            If lineas.Count = 0 Then advertencias.Add("No se encontraron líneas de detalle en el documento.")
            If total > 0 AndAlso lineas.Count > 0 Then
                Dim conIva As Decimal = Math.Round(lineas.Sum(Function(l) ANumero(CStr(l("subtotal"))) * (1D + ANumero(CStr(l("iva"))) / 100D)), 2)
                If Math.Abs(sumaLineas - total) > 0.05D AndAlso Math.Abs(conIva - total) > 0.05D Then
                    advertencias.Add(String.Format(CultureInfo.InvariantCulture, "La suma de las líneas ({0:0.00}; con IVA {1:0.00}) no coincide con el total del documento ({2:0.00}).", sumaLineas, conIva, total))
                End If
            End If
            r("advertencias") = String.Join(" ", advertencias)
            Return Json(r)
        End Function

        Private Shared Function Letra(t As String, permitidas As List(Of String)) As String
            For Each m As Match In rxLetra.Matches(t)
                Dim l As String = ""
                If m.Groups(1).Success Then
                    l = m.Groups(1).Value.ToUpper()
                ElseIf m.Groups(2).Success OrElse m.Groups(4).Success Then
                    l = (m.Groups(2).Value & m.Groups(4).Value).ToUpper()
                ElseIf m.Groups(3).Success Then
                    ' AFIP document codes: 1-3 A, 6-8 B, 11-13 C, 51-53 M.
                    Select Case CInt(m.Groups(3).Value)
                        Case 1, 2, 3 : l = "A"
                        Case 6, 7, 8 : l = "B"
                        Case 11, 12, 13 : l = "C"
                        Case 51, 52, 53 : l = "M"
                    End Select
                End If
                If l <> "" AndAlso (permitidas.Count = 0 OrElse permitidas.Contains(l)) Then Return l
            Next
            Return If(permitidas.Count > 0, permitidas(0), "")
        End Function

        ''' <summary>A number as invoices write it: "1.234,56" (Argentina), "1,234.56" or "1234.56".</summary>
        Public Shared Function ANumero(s As String) As Decimal
            s = s.Trim().Replace("$", "").Replace(" ", "")
            Dim p = s.LastIndexOf("."c), c = s.LastIndexOf(","c)
            If c > p Then
                s = s.Replace(".", "").Replace(",", ".")
            ElseIf p > c AndAlso c >= 0 Then
                s = s.Replace(",", "")
            End If
            Dim d As Decimal
            Decimal.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, d)
            Return d
        End Function

        Private Shared Function AFecha(s As String) As Date?
            Dim d As Date
            If Date.TryParseExact(s.Replace("."c, "/"c).Replace("-"c, "/"c), {"d/M/yyyy", "dd/MM/yyyy"}, CulturaAR, DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function

#End Region

#Region "Catálogo de la tienda"

        ''' <summary>
        ''' Request: a JSON list of products (each with "id"). They are added to the catalogue, a
        ''' product already there (same id) replaced. Answer: {"recibidos": n, "catalogo": total}.
        ''' </summary>
        Private Shared Function GuardarProductos(cuerpo As String) As String
            Dim ser As New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}
            Dim recibidos = ser.Deserialize(Of List(Of Dictionary(Of String, Object)))(cuerpo)
            SyncLock _bloqueo
                Dim catalogo As New List(Of Dictionary(Of String, Object))
                If File.Exists(ArchivoCatalogo) Then catalogo = ser.Deserialize(Of List(Of Dictionary(Of String, Object)))(File.ReadAllText(ArchivoCatalogo))
                For Each p In recibidos
                    If Not p.ContainsKey("id") OrElse CInt(p("id")) <= 0 Then Throw New Exception("Producto sin id: " & If(p.ContainsKey("descripcion"), CStr(p("descripcion")), ""))
                    catalogo.RemoveAll(Function(x) CInt(x("id")) = CInt(p("id")))
                    catalogo.Add(p)
                Next
                File.WriteAllText(ArchivoCatalogo, ser.Serialize(catalogo), Encoding.UTF8)
                Return ser.Serialize(New Dictionary(Of String, Object) From {{"recibidos", recibidos.Count}, {"catalogo", catalogo.Count}})
            End SyncLock
        End Function

#End Region

    End Class

End Namespace
