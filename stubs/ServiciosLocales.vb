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
        Private Shared ReadOnly rxFechaEmision As New Regex("Fecha(?:\s+de\s+Emisi[oó]n)?:?\s*(\d{1,2}[/.-]\d{1,2}[/.-]\d{4})", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxVencimiento As New Regex("(?:Vto|Venc\w*)[^\d\n]{0,40}(\d{1,2}[/.-]\d{1,2}[/.-]\d{4})", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxLetra As New Regex("(?:FACTURA|NOTA\s+DE\s+CR[EÉ]DITO|NOTA\s+DE\s+D[EÉ]BITO)\s+([ABCEM])\b|^\s*([ABCEM])\s*$|C[oó]d(?:igo)?\.?\s*0?(\d{1,3})\b", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        Private Shared ReadOnly rxTotal As New Regex("(?:Importe\s+)?Total(?:\s+a\s+pagar)?\s*:?\s*\$?\s*" & Num, RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxLinea As New Regex("^\s*(\S+)\s+(.+?)\s+" & Num & "\s+\$?\s*" & Num & "(?:\s+" & Num & "\s*%)?\s+\$?\s*" & Num & "\s*$")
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

            m = rxFechaEmision.Match(t)
            Dim fecha As Date? = If(m.Success, AFecha(m.Groups(1).Value), Nothing)
            If Not fecha.HasValue Then
                m = rxFecha.Match(t)
                If m.Success Then fecha = AFecha(m.Value)
            End If
            r("fecha") = If(fecha.HasValue, fecha.Value.ToString("yyyy-MM-dd"), "")
            m = rxVencimiento.Match(t)
            Dim venc As Date? = If(m.Success, AFecha(m.Groups(1).Value), Nothing)
            r("vencimiento") = If(venc.HasValue, venc.Value.ToString("yyyy-MM-dd"), "")

            r("tipo") = Letra(t, tipos)

            Dim total As Decimal = 0D
            For Each mt As Match In rxTotal.Matches(t)
                total = ANumero(mt.Groups(1).Value)
            Next
            r("total") = total.ToString(CultureInfo.InvariantCulture)

            ' The VAT rate of the lines: the allowed rate written most often as "nn %" in the text.
            Dim ivaDoc As Decimal = 21D
            Dim conteo = rxPorcIva.Matches(t).Cast(Of Match)().Select(Function(x) ANumero(x.Groups(1).Value)) _
                .Where(Function(x) tiposIva.Count = 0 OrElse tiposIva.Contains(x)).GroupBy(Function(x) x).OrderByDescending(Function(g) g.Count()).FirstOrDefault()
            If conteo IsNot Nothing Then
                ivaDoc = conteo.Key
            ElseIf tiposIva.Count > 0 Then
                ivaDoc = tiposIva.Max()
            End If

            Dim lineas As New List(Of Dictionary(Of String, Object))
            For Each renglon In t.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim ml = rxLinea.Match(renglon)
                If Not ml.Success Then Continue For
                Dim cant = ANumero(ml.Groups(3).Value)
                Dim precio = ANumero(ml.Groups(4).Value)
                Dim bonif = If(ml.Groups(5).Success, ANumero(ml.Groups(5).Value), 0D)
                Dim subtotal = ANumero(ml.Groups(6).Value)
                If cant <= 0 OrElse precio <= 0 Then Continue For
                ' A line is one whose quantity by price, less the discount, gives its amount (1% margin).
                Dim calculado = cant * precio * (1D - bonif / 100D)
                If Math.Abs(calculado - subtotal) > Math.Max(0.02D, Math.Abs(subtotal) * 0.01D) Then Continue For
                lineas.Add(New Dictionary(Of String, Object) From {
                    {"codigo", ml.Groups(1).Value},
                    {"descripcion", ml.Groups(2).Value.Trim()},
                    {"cantidad", cant.ToString(CultureInfo.InvariantCulture)},
                    {"importe", precio.ToString(CultureInfo.InvariantCulture)},
                    {"bonificacion", bonif.ToString(CultureInfo.InvariantCulture)},
                    {"tipo_bonificacion", "Porcentaje"},
                    {"iva", ivaDoc.ToString(CultureInfo.InvariantCulture)},
                    {"subtotal", subtotal.ToString(CultureInfo.InvariantCulture)}})
            Next
            r("lineas") = lineas

            Dim advertencias As New List(Of String)
            If lineas.Count = 0 Then advertencias.Add("No se encontraron líneas de detalle en el documento.")
            If total > 0 AndAlso lineas.Count > 0 Then
                Dim suma As Decimal = lineas.Sum(Function(l) ANumero(CStr(l("subtotal"))))
                Dim conIva As Decimal = Math.Round(suma * (1D + ivaDoc / 100D), 2)
                If Math.Abs(suma - total) > 0.05D AndAlso Math.Abs(conIva - total) > 0.05D Then
                    advertencias.Add(String.Format(CultureInfo.InvariantCulture, "La suma de las líneas ({0:0.00}; con IVA {1:0.00}) no coincide con el total del documento ({2:0.00}).", suma, conIva, total))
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
                ElseIf m.Groups(2).Success Then
                    l = m.Groups(2).Value.ToUpper()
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
