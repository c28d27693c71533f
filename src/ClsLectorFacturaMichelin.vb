' Reads a supplier's invoice-detail PDF and turns it into a purchase-invoice object. ExtraerTexto
' collects the text of every page with Spire.Pdf, and Parsear pulls header fields and item lines
' from that text with the shared regular expressions. Leer chains the two, and EsDetalleMichelin
' can test the same text first. Parsear records problems in the result's error list instead of
' throwing, and cross-checks the line sum and VAT against the partial total. ToFcCompraJson then
' maps a parsed result to the web-service type, merging lines that share code, net price and
' discount.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Spire.Pdf

Public Class ClsLectorFacturaMichelin

    Public Const IVA_MICHELIN As Decimal = 21D

    ''' <summary>
    ''' Every amount uses a dot for thousands and a comma for decimals, so "1.234,56" parses to
    ''' 1234.56.
    ''' </summary>
    Private Shared ReadOnly CulturaAR As CultureInfo = CultureInfo.GetCultureInfo("es-AR")

    ''' <summary>
    ''' The pattern is anchored at both ends, so only a whole text line matches. Its groups are a
    ''' six-digit code, a lazy description, the net price, an optional discount percent, an integer
    ''' quantity and the line total, e.g. "123456 ITEM $ 900,00 10,00% 2 $ 1.800,00".
    ''' </summary>
    Private Shared ReadOnly rxLinea As New Regex(
        "^\s*(\d{6})\s+(.*?)\s+\$\s*([\d\.]+,\d{2})\s+(?:([\d\.]+,\d{2})%\s+)?(\d+)\s+\$\s*([\d\.]+,\d{2})\s*$")
    ''' <summary>
    ''' The dot after "n" matches any character. The groups are the letter, a 4–5 digit point of
    ''' sale and an 8-digit number.
    ''' </summary>
    Private Shared ReadOnly rxDocumento As New Regex(
        "Documento n.\s+([A-Z])-(\d{4,5})-(\d{8})")
    Private Shared ReadOnly rxFechaDoc As New Regex(
        "Fecha del\s+(\d{2}/\d{2}/\d{4})")
    ''' <summary>
    ''' "Fecha del" does not match here, because "l" is not whitespace.
    ''' </summary>
    Private Shared ReadOnly rxVencimiento As New Regex(
        "Fecha de\s+(\d{2}/\d{2}/\d{4})")
    Private Shared ReadOnly rxTotalParcial As New Regex(
        "Total parcial\s+\$\s*([\d\.]+,\d{2})")
    Private Shared ReadOnly rxIva As New Regex(
        "VAT\s+\$\s*([\d\.]+,\d{2})")
    Private Shared ReadOnly rxTotalConIva As New Regex(
        "Total incl.\s*IVA\s+\$\s*([\d\.]+,\d{2})")

    Public Class LineaMichelin
        Public Property codigo As String
        Public Property descripcion As String
        Public Property precioNeto As Decimal
        Public Property descuento As Decimal
        Public Property cantidad As Decimal
        Public Property total As Decimal
    End Class

    Public Class ResultadoMichelin
        Public Property nro_factura As String = ""
        Public Property fecha As Date
        Public Property vencimiento As Date
        Public Property totalParcial As Decimal
        Public Property iva As Decimal
        Public Property totalConIva As Decimal
        Public Property lineas As New List(Of LineaMichelin)
        Public Property errores As New List(Of String)

        Public ReadOnly Property vSumaLineas As Decimal
            Get
                Return lineas.Sum(Function(x) x.total)
            End Get
        End Property

        ''' <summary>
        ''' A result is valid only with no errors and at least one item line.
        ''' </summary>
        Public ReadOnly Property vEsValido As Boolean
            Get
                Return errores.Count = 0 AndAlso lineas.Count > 0
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each page ends with a line break, so page boundaries become line splits for Parsear.
    ''' </summary>
    Public Shared Function ExtraerTexto(rutaPdf As String) As String
        Dim sb As New StringBuilder()
        Using doc As New PdfDocument()
            doc.LoadFromFile(rutaPdf)
            For i As Integer = 0 To doc.Pages.Count - 1
                sb.AppendLine(doc.Pages(i).ExtractText())
            Next
        End Using
        Return sb.ToString()
    End Function

    Public Shared Function EsDetalleMichelin(texto As String) As Boolean
        Return texto.Contains("DETALLE DE LA") AndAlso
               rxDocumento.IsMatch(texto) AndAlso
               texto.Contains("Total parcial")
    End Function

    Public Shared Function Leer(rutaPdf As String) As ResultadoMichelin
        Return Parsear(ExtraerTexto(rutaPdf))
    End Function

    ''' <summary>
    ''' A missing document number, date, partial total or item list adds an error. A missing due
    ''' date, VAT or total with VAT leaves the default value with no error.
    ''' </summary>
    Public Shared Function Parsear(texto As String) As ResultadoMichelin
        Dim r As New ResultadoMichelin()
        Dim m As Match

        m = rxDocumento.Match(texto)
        If m.Success Then
            ' The letter is dropped, and the point of sale is padded to four digits through CInt.
            ' For example, "A-00012-00001234" becomes "0012-00001234".
            r.nro_factura = $"{CInt(m.Groups(2).Value):0000}-{m.Groups(3).Value}"
        Else
            r.errores.Add("No se encontró el número de documento.")
        End If

        m = rxFechaDoc.Match(texto)
        If m.Success Then
            r.fecha = Date.ParseExact(m.Groups(1).Value, "dd/MM/yyyy", CulturaAR)
        Else
            r.errores.Add("No se encontró la fecha del documento.")
        End If

        Dim mv As MatchCollection = rxVencimiento.Matches(texto)
        If mv.Count > 0 Then
            ' The last due-date match in the text is used.
            r.vencimiento = Date.ParseExact(mv(mv.Count - 1).Groups(1).Value, "dd/MM/yyyy", CulturaAR)
        End If

        m = rxTotalParcial.Match(texto)
        If m.Success Then
            r.totalParcial = Importe(m.Groups(1).Value)
        Else
            r.errores.Add("No se encontró el Total parcial.")
        End If

        m = rxIva.Match(texto)
        If m.Success Then r.iva = Importe(m.Groups(1).Value)

        m = rxTotalConIva.Match(texto)
        If m.Success Then r.totalConIva = Importe(m.Groups(1).Value)

        ' Holds the latest item, so lines that follow it and match nothing are treated as a
        ' wrapped description.
        Dim actual As LineaMichelin = Nothing
        For Each linea As String In texto.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            Dim ml As Match = rxLinea.Match(linea)
            If ml.Success Then
                actual = New LineaMichelin() With {
                    .codigo = ml.Groups(1).Value,
                    .descripcion = ml.Groups(2).Value.Trim(),
                    .precioNeto = Importe(ml.Groups(3).Value),
                    .descuento = If(ml.Groups(4).Success, Importe(ml.Groups(4).Value), 0D),
                    .cantidad = CDec(ml.Groups(5).Value),
                    .total = Importe(ml.Groups(6).Value)
                }
                r.lineas.Add(actual)

            ElseIf actual IsNot Nothing Then
                Dim s As String = linea.Trim()
                ' Skips blank lines, lines starting with "Evaluation Warning" or "N." and lines
                ' containing "$". A "Total parcial" line ends the item section, so later text is
                ' no longer appended.
                If s = "" OrElse s.StartsWith("Evaluation Warning") OrElse s.StartsWith("N.") OrElse s.Contains("$") Then
                    If s.StartsWith("Total parcial") Then actual = Nothing
                Else
                    ' The pieces are joined with a space, or with nothing when the description
                    ' ends in a hyphen.
                    actual.descripcion &= If(actual.descripcion.EndsWith("-"), "", " ") & s
                End If
            End If
        Next

        If r.lineas.Count = 0 Then
            r.errores.Add("No se encontraron líneas de artículos.")
        ElseIf r.totalParcial <> 0 AndAlso r.vSumaLineas <> r.totalParcial Then
            r.errores.Add($"La suma de las líneas ({r.vSumaLineas:C2}) no coincide con el Total parcial del PDF ({r.totalParcial:C2}).")
        End If

        ' The allowed gap is 0.05. For a partial total of 1000,00 the expected VAT is 210,00, so
        ' 210,04 passes and 210,06 is reported.
        If r.iva <> 0 AndAlso Math.Abs(Math.Round(r.totalParcial * IVA_MICHELIN / 100, 2) - r.iva) > 0.05D Then
            r.errores.Add($"El IVA del PDF ({r.iva:C2}) no es el {IVA_MICHELIN}% del Total parcial.")
        End If

        Return r
    End Function

    ''' <summary>
    ''' Dates are written as yyyy-MM-dd, and the due date only when it was parsed. Amounts are
    ''' written as strings in the current culture.
    ''' </summary>
    Public Shared Function ToFcCompraJson(r As ResultadoMichelin) As modWebServices.fc_compra_json
        Dim fc As New modWebServices.fc_compra_json()
        With fc
            .nro_factura = r.nro_factura
            .fecha = r.fecha.ToString("yyyy-MM-dd")
            If r.vencimiento <> Nothing Then .vencimiento = r.vencimiento.ToString("yyyy-MM-dd")
            .tipo = "A"
            .total = r.totalParcial.ToString(CultureInfo.CurrentCulture)
            .lineas = New List(Of modWebServices.fc_compra_json.ln_fc_compra)()
        End With

        ' Key fields give the anonymous type value equality, so identical code, price and discount
        ' fall into one group.
        For Each g In r.lineas.GroupBy(Function(x) New With {Key x.codigo, Key x.precioNeto, Key x.descuento})
            Dim cantTotal As Decimal = g.Sum(Function(x) x.cantidad)
            Dim totalTotal As Decimal = g.Sum(Function(x) x.total)
            ' The net price is taken as already discounted, so the gross price is rebuilt: 900,00
            ' at 10% gives 900 / 0.9 = 1000,00.
            Dim importeNeto As Decimal = If(g.Key.descuento > 0D,
                Math.Round(g.Key.precioNeto / (1D - g.Key.descuento / 100D), 2, MidpointRounding.AwayFromZero),
                g.Key.precioNeto)
            ' The discount amount is the gross price times the quantity minus the billed total,
            ' e.g. 1000 × 2 − 1800 = 200. A negative result from rounding is clamped to zero.
            Dim bonifImporte As Decimal = Math.Round(importeNeto * cantTotal - totalTotal, 2)
            If bonifImporte < 0D Then bonifImporte = 0D
            Dim ln As New modWebServices.fc_compra_json.ln_fc_compra()
            With ln
                .codigo = g.Key.codigo
                ' The description is taken from the first line of the group.
                .descripcion = g.First.descripcion
                .cantidad = cantTotal.ToString(CultureInfo.CurrentCulture)
                .importe = importeNeto.ToString(CultureInfo.CurrentCulture)
                .bonificacion = bonifImporte.ToString(CultureInfo.CurrentCulture)
                .tipo_bonificacion = "Importe"
                .iva = 21D.ToString(CultureInfo.CurrentCulture)
                .subtotal = totalTotal.ToString(CultureInfo.CurrentCulture)
            End With
            fc.lineas.Add(ln)
        Next

        Return fc
    End Function

    ''' <summary>
    ''' The regex groups already guarantee the "#.###,##" shape that this culture parses.
    ''' </summary>
    Private Shared Function Importe(s As String) As Decimal
        Return Decimal.Parse(s.Trim(), NumberStyles.Number, CulturaAR)
    End Function

End Class
