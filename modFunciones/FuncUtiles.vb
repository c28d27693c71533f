Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Xml.Linq

''' <summary>Text, number, combo, grid and spreadsheet helpers shared by the screens.</summary>
Public Module FuncUtiles

    ''' <summary>A pair id / text for combos: ValueMember "id", DisplayMember "valor".</summary>
    Public Class datoCadena
        Public Property id As String
        Public Property valor As String

        Public Sub New(id As String, valor As String)
            Me.id = id
            Me.valor = valor
        End Sub

        Public Overrides Function ToString() As String
            Return valor
        End Function
    End Class

#Region "Texto"

    Private Const ConAcento As String = "áéíóúàèìòùäëïöüâêîôûÁÉÍÓÚÀÈÌÒÙÄËÏÖÜÂÊÎÔÛ"
    Private Const SinAcento As String = "aeiouaeiouaeiouaeiouAEIOUAEIOUAEIOUAEIOU"

    ''' <summary>The text with its accented vowels replaced by the plain ones (ñ stays).</summary>
    Public Function Sin_Acentos(texto As String) As String
        If texto Is Nothing Then Return Nothing
        Dim sb As New StringBuilder(texto.Length)
        For Each c As Char In texto
            Dim i As Integer = ConAcento.IndexOf(c)
            sb.Append(If(i >= 0, SinAcento(i), c))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' True when every word of <paramref name="buscado"/> appears in <paramref name="texto"/>, in
    ''' any order, ignoring case and accents. An empty search matches everything.
    ''' </summary>
    Public Function ContienePalabras(texto As String, buscado As String) As Boolean
        If String.IsNullOrWhiteSpace(buscado) Then Return True
        If texto Is Nothing Then Return False
        Dim donde As String = Sin_Acentos(texto).ToLower()
        For Each palabra In Sin_Acentos(buscado).ToLower().Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If Not donde.Contains(palabra) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' The value padded on the left with <paramref name="caracter"/> up to <paramref name="largo"/>
    ''' characters. With <paramref name="recortar"/>, a longer value keeps its last
    ''' <paramref name="largo"/> characters, so the result always has that length.
    ''' </summary>
    Public Function CerosAIzq(valor As Object, largo As Integer, Optional caracter As String = "0", Optional recortar As Boolean = False) As String
        Dim texto As String = If(valor Is Nothing OrElse IsDBNull(valor), "", CStr(valor)).Trim()
        Dim relleno As Char = If(String.IsNullOrEmpty(caracter), "0"c, caracter(0))
        texto = texto.PadLeft(largo, relleno)
        If recortar AndAlso texto.Length > largo Then texto = texto.Substring(texto.Length - largo)
        Return texto
    End Function

#End Region

#Region "Teclado"

    ''' <summary>
    ''' Filters a key pressed in a numeric text box (sender, keyvalue, solo positivo, cantidad de
    ''' decimales): digits and control keys pass; one decimal separator (point or comma, written as
    ''' the culture's separator) when decimals are allowed, and no more than
    ''' <paramref name="decimales"/> digits after it; a leading minus sign unless
    ''' <paramref name="soloPositivo"/>. Any other key returns Chr(0), which cancels it.
    ''' </summary>
    Public Function contDecimal(sender As Object, tecla As Char, Optional soloPositivo As Boolean = False, Optional decimales As Integer = 2) As Char
        If Char.IsControl(tecla) Then Return tecla

        Dim txt As TextBoxBase = TryCast(sender, TextBoxBase)
        Dim texto As String = ""
        Dim inicio As Integer = 0
        Dim seleccion As Integer = 0
        If txt IsNot Nothing Then
            texto = txt.Text
            inicio = txt.SelectionStart
            seleccion = txt.SelectionLength
        ElseIf TypeOf sender Is Control Then
            texto = CType(sender, Control).Text
            inicio = texto.Length
        End If
        ' What stays of the text once the key replaces the selection.
        Dim resto As String = texto.Remove(inicio, Math.Min(seleccion, texto.Length - inicio))
        Dim sepCultura As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim posSep As Integer = resto.IndexOfAny({"."c, ","c})

        If Char.IsDigit(tecla) Then
            If posSep >= 0 AndAlso inicio > posSep AndAlso resto.Length - posSep - 1 >= decimales Then Return ChrW(0)
            Return tecla
        End If

        If tecla = "."c OrElse tecla = ","c Then
            If decimales <= 0 OrElse posSep >= 0 Then Return ChrW(0)
            ' No more decimals than allowed behind the new separator.
            If resto.Length - inicio > decimales Then Return ChrW(0)
            Return sepCultura(0)
        End If

        If tecla = "-"c Then
            If soloPositivo OrElse inicio <> 0 OrElse resto.Contains("-") Then Return ChrW(0)
            Return tecla
        End If

        Return ChrW(0)
    End Function

#End Region

#Region "Combos"

    ''' <summary>Widens the drop-down list of the combo so that its longest item is shown whole.</summary>
    Public Sub cbxAjustaAncho(cbx As ComboBox)
        If cbx Is Nothing Then Return
        Dim ancho As Integer = cbx.Width
        For Each item In cbx.Items
            ancho = Math.Max(ancho, TextRenderer.MeasureText(cbx.GetItemText(item), cbx.Font).Width)
        Next
        If cbx.Items.Count > cbx.MaxDropDownItems Then ancho += SystemInformation.VerticalScrollBarWidth
        cbx.DropDownWidth = ancho + 4
    End Sub

    ''' <summary>Widens the drop-down of the checked list so that its longest item is shown whole.</summary>
    Public Sub cbxAjustaAnchoLista(cbx As Telerik.WinControls.UI.RadCheckedDropDownList)
        If cbx Is Nothing Then Return
        Dim ancho As Integer = cbx.Width
        For Each item In cbx.Items
            ' The check box of each row takes about one line height.
            ancho = Math.Max(ancho, TextRenderer.MeasureText(item.Text, cbx.Font).Width + cbx.Font.Height + 8)
        Next
        cbx.DropDownMinSize = New Size(ancho + SystemInformation.VerticalScrollBarWidth, cbx.DropDownMinSize.Height)
    End Sub

#End Region

#Region "Progreso"

    ''' <summary>
    ''' A small window holding the label (top) and the progress bar (bottom) the caller passes and
    ''' then drives; the caller shows and closes it.
    ''' </summary>
    Public Function FormularioProgreso(pb As ProgressBar, lbl As Label) As Form
        Dim frm As New Form With {
            .Text = "Procesando...",
            .FormBorderStyle = FormBorderStyle.FixedToolWindow,
            .StartPosition = FormStartPosition.CenterScreen,
            .ClientSize = New Size(420, 70),
            .ControlBox = False,
            .ShowInTaskbar = False,
            .TopMost = True
        }
        lbl.Dock = DockStyle.Top
        lbl.Height = 30
        lbl.TextAlign = ContentAlignment.MiddleLeft
        pb.Dock = DockStyle.Bottom
        pb.Height = 25
        frm.Controls.Add(pb)
        frm.Controls.Add(lbl)
        Return frm
    End Function

    ''' <summary>Shows at once a window with the message and a moving bar, for a job of unknown length.</summary>
    Public Function CargarBarraDeProgreso(mensaje As String) As Form
        Dim pb As New ProgressBar With {.Style = ProgressBarStyle.Marquee, .MarqueeAnimationSpeed = 30}
        Dim lbl As New Label With {.Text = mensaje}
        Dim frm As Form = FormularioProgreso(pb, lbl)
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Closes a window opened by CargarBarraDeProgreso, from whichever thread.</summary>
    Public Sub CerrarBarraDeProgreso(frm As Form)
        If frm Is Nothing OrElse frm.IsDisposed Then Return
        If frm.InvokeRequired Then
            frm.Invoke(New Action(Sub() frm.Close()))
        Else
            frm.Close()
        End If
    End Sub

#End Region

#Region "Imagenes"

    ''' <summary>An icon from the bytes stored in the database (an .ico, or any image); Nothing when there are none.</summary>
    Public Function Bytes2Icon(bytes As Byte()) As Icon
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return Nothing
        Try
            Using ms As New MemoryStream(bytes)
                Return New Icon(ms)
            End Using
        Catch ex As ArgumentException
            Using ms As New MemoryStream(bytes)
                Using bmp As New Bitmap(ms)
                    Return Icon.FromHandle(bmp.GetHicon())
                End Using
            End Using
        End Try
    End Function

#End Region

#Region "Excel / CSV"

    ''' <summary>
    ''' Writes the grid's visible columns (headers, then every row as shown) to a CSV file that Excel
    ''' opens. With an empty <paramref name="ruta"/> the user picks the file.
    ''' </summary>
    Public Sub ExportDataGridViewToCSV(dgv As DataGridView, ruta As String)
        If dgv Is Nothing Then Return
        If String.IsNullOrEmpty(ruta) Then
            Using dlg As New SaveFileDialog With {.Filter = "CSV (Excel)|*.csv", .FileName = If(dgv.Name, "datos") & ".csv"}
                If dlg.ShowDialog() <> DialogResult.OK Then Return
                ruta = dlg.FileName
            End Using
        End If
        Dim sep As String = CultureInfo.CurrentCulture.TextInfo.ListSeparator
        Dim cols = dgv.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        Dim sb As New StringBuilder()
        sb.AppendLine(String.Join(sep, cols.Select(Function(c) CampoCsv(c.HeaderText, sep))))
        For Each fila As DataGridViewRow In dgv.Rows
            If fila.IsNewRow Then Continue For
            sb.AppendLine(String.Join(sep, cols.Select(Function(c) CampoCsv(fila.Cells(c.Index).FormattedValue, sep))))
        Next
        File.WriteAllText(ruta, sb.ToString(), New UTF8Encoding(True))
    End Sub

    Private Function CampoCsv(valor As Object, sep As String) As String
        Dim s As String = If(valor Is Nothing OrElse IsDBNull(valor), "", valor.ToString())
        If s.Contains(sep) OrElse s.Contains("""") OrElse s.Contains(vbCr) OrElse s.Contains(vbLf) Then
            s = """" & s.Replace("""", """""") & """"
        End If
        Return s
    End Function

    ''' <summary>Exports the grid for Excel: the user picks where, the file is a CSV that Excel opens.</summary>
    Public Sub DataGridView2Excel(dgv As DataGridView)
        ExportDataGridViewToCSV(dgv, "")
    End Sub

    ''' <summary>
    ''' Lets the user pick a spreadsheet (.xlsx, or .csv / .txt) and returns its sheets as tables of
    ''' a DataSet, the first row giving the column names. Nothing when the user cancels or the file
    ''' cannot be read; then <paramref name="mensaje"/> says why.
    ''' </summary>
    Public Function Imports4Excel(ByRef mensaje As String) As DataSet
        Dim ruta As String
        Using dlg As New OpenFileDialog With {.Filter = "Planillas (*.xlsx;*.csv;*.txt)|*.xlsx;*.csv;*.txt|Todos los archivos|*.*", .Title = "Importar planilla"}
            If dlg.ShowDialog() <> DialogResult.OK Then
                mensaje = "No se seleccionó ningún archivo."
                Return Nothing
            End If
            ruta = dlg.FileName
        End Using
        Try
            Select Case Path.GetExtension(ruta).ToLower()
                Case ".xlsx"
                    Return LeerXlsx(ruta)
                Case ".csv", ".txt"
                    Return LeerCsv(ruta)
                Case Else
                    mensaje = "Formato de archivo no soportado: " & Path.GetExtension(ruta)
                    Return Nothing
            End Select
        Catch ex As Exception
            mensaje = ex.Message
            Return Nothing
        End Try
    End Function

    Private Function LeerCsv(ruta As String) As DataSet
        Dim lineas = File.ReadAllLines(ruta, Encoding.Default).Where(Function(l) l.Trim <> "").ToList()
        Dim ds As New DataSet
        Dim dt As New DataTable(Path.GetFileNameWithoutExtension(ruta))
        ds.Tables.Add(dt)
        If lineas.Count = 0 Then Return ds
        ' The separator is whichever of ; , or tab the header line holds most.
        Dim sep As Char = {";"c, ","c, ControlChars.Tab}.OrderByDescending(Function(c) lineas(0).Count(Function(x) x = c)).First()
        Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(New StringReader(String.Join(vbLf, lineas)))
            parser.SetDelimiters(sep.ToString())
            parser.HasFieldsEnclosedInQuotes = True
            Dim encabezado = parser.ReadFields()
            For Each nombre In encabezado
                dt.Columns.Add(NombreColumnaLibre(dt, nombre.Trim()))
            Next
            While Not parser.EndOfData
                Dim campos = parser.ReadFields()
                Dim fila = dt.NewRow()
                For i As Integer = 0 To Math.Min(campos.Length, dt.Columns.Count) - 1
                    fila(i) = campos(i)
                Next
                dt.Rows.Add(fila)
            End While
        End Using
        Return ds
    End Function

    Private Function NombreColumnaLibre(dt As DataTable, nombre As String) As String
        If nombre = "" Then nombre = "Columna" & (dt.Columns.Count + 1)
        Dim n As String = nombre
        Dim k As Integer = 2
        While dt.Columns.Contains(n)
            n = nombre & k
            k += 1
        End While
        Return n
    End Function

    ''' <summary>Reads every sheet of an .xlsx (Office Open XML): shared strings, numbers and inline strings.</summary>
    Private Function LeerXlsx(ruta As String) As DataSet
        Dim ns As XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Dim nsRel As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Dim nsPkg As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"
        Dim ds As New DataSet
        Using zip = ZipFile.OpenRead(ruta)
            Dim compartidos As New List(Of String)
            Dim entSS = zip.GetEntry("xl/sharedStrings.xml")
            If entSS IsNot Nothing Then
                Using s = entSS.Open()
                    For Each si In XDocument.Load(s).Root.Elements(ns + "si")
                        compartidos.Add(String.Concat(si.Descendants(ns + "t").Select(Function(t) t.Value)))
                    Next
                End Using
            End If
            Dim rels As New Dictionary(Of String, String)
            Using s = zip.GetEntry("xl/_rels/workbook.xml.rels").Open()
                For Each r In XDocument.Load(s).Root.Elements(nsPkg + "Relationship")
                    rels(r.Attribute("Id").Value) = r.Attribute("Target").Value
                Next
            End Using
            Dim libro As XDocument
            Using s = zip.GetEntry("xl/workbook.xml").Open()
                libro = XDocument.Load(s)
            End Using
            For Each hoja In libro.Root.Element(ns + "sheets").Elements(ns + "sheet")
                Dim destino As String = rels(hoja.Attribute(nsRel + "id").Value).TrimStart("/"c)
                If Not destino.StartsWith("xl/") Then destino = "xl/" & destino
                Dim dt As New DataTable(hoja.Attribute("name").Value)
                ds.Tables.Add(dt)
                Dim filas As New List(Of Dictionary(Of Integer, String))
                Using s = zip.GetEntry(destino).Open()
                    For Each row In XDocument.Load(s).Descendants(ns + "row")
                        Dim celdas As New Dictionary(Of Integer, String)
                        Dim siguiente As Integer = 0
                        For Each c In row.Elements(ns + "c")
                            Dim col As Integer = If(c.Attribute("r") Is Nothing, siguiente, IndiceColumna(c.Attribute("r").Value))
                            siguiente = col + 1
                            Dim tipo As String = If(c.Attribute("t") Is Nothing, "", c.Attribute("t").Value)
                            Dim v = c.Element(ns + "v")
                            Dim valor As String
                            Select Case tipo
                                Case "s"
                                    valor = compartidos(CInt(v.Value))
                                Case "inlineStr"
                                    valor = String.Concat(c.Descendants(ns + "t").Select(Function(t) t.Value))
                                Case Else
                                    valor = If(v Is Nothing, "", v.Value)
                                    ' Numbers are stored with a point: written back in the culture's format.
                                    Dim d As Double
                                    If tipo = "" AndAlso Double.TryParse(valor, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then valor = d.ToString(CultureInfo.CurrentCulture)
                            End Select
                            celdas(col) = valor
                        Next
                        filas.Add(celdas)
                    Next
                End Using
                If filas.Count = 0 Then Continue For
                Dim ultima As Integer = filas.Where(Function(f) f.Count > 0).Select(Function(f) f.Keys.Max()).DefaultIfEmpty(-1).Max()
                For i As Integer = 0 To ultima
                    dt.Columns.Add(NombreColumnaLibre(dt, If(filas(0).ContainsKey(i), filas(0)(i).Trim(), "")))
                Next
                For Each f In filas.Skip(1)
                    If f.Values.All(Function(x) x = "") Then Continue For
                    Dim fila = dt.NewRow()
                    For Each kv In f
                        fila(kv.Key) = kv.Value
                    Next
                    dt.Rows.Add(fila)
                Next
            Next
        End Using
        Return ds
    End Function

    ''' <summary>The zero-based column of a cell reference, e.g. "C7" gives 2.</summary>
    Private Function IndiceColumna(referencia As String) As Integer
        Dim n As Integer = 0
        For Each ch As Char In referencia
            If Not Char.IsLetter(ch) Then Exit For
            n = n * 26 + (AscW(Char.ToUpper(ch)) - AscW("A"c) + 1)
        Next
        Return n - 1
    End Function

#End Region

End Module
