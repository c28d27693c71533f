''' <summary>
''' The "adicionales" column of factura, factura_linea, afip_tablas and pto_vta: named extra values
''' kept in one text, as CLAVE=valor pairs separated by "|" (for example "real=True|utilidad=30").
''' </summary>
Friend Module Adic

    Friend Function Leer(texto As String, clave As String) As String
        For Each par In If(texto, "").Split("|"c)
            Dim i = par.IndexOf("="c)
            If i > 0 AndAlso par.Substring(0, i).Trim.Equals(clave, StringComparison.OrdinalIgnoreCase) Then Return par.Substring(i + 1)
        Next
        Return ""
    End Function

    Friend Function Escribir(texto As String, clave As String, valor As Object) As String
        Dim v = If(valor Is Nothing, "", Convert.ToString(valor, Globalization.CultureInfo.InvariantCulture)).Replace("|", "/")
        Dim pares = If(texto, "").Split("|"c).Where(Function(p) p.Trim.Length > 0 AndAlso
            Not (p.IndexOf("="c) > 0 AndAlso p.Substring(0, p.IndexOf("="c)).Trim.Equals(clave, StringComparison.OrdinalIgnoreCase))).ToList
        If v.Length > 0 Then pares.Add(clave & "=" & v)
        Return String.Join("|", pares)
    End Function

    Friend Function Claves(texto As String) As List(Of String)
        Return If(texto, "").Split("|"c).Where(Function(p) p.IndexOf("="c) > 0).Select(Function(p) p.Substring(0, p.IndexOf("="c)).Trim).ToList
    End Function

    Friend Function LeerDecimal(texto As String, clave As String) As Decimal
        Dim d As Decimal
        Return If(Decimal.TryParse(Leer(texto, clave), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d), d, 0D)
    End Function

    Friend Function LeerBoolean(texto As String, clave As String, porDefecto As Boolean) As Boolean
        Dim s = Leer(texto, clave).ToUpper
        If s = "" Then Return porDefecto
        Return s = "TRUE" OrElse s = "1" OrElse s = "S" OrElse s = "SI"
    End Function

    ''' <summary>The related row of table T with the given id, loaded once into campo.</summary>
    Friend Function Relacion(Of T As {EntidadBase, New})(ByRef campo As T, id As Integer) As T
        If campo Is Nothing Then
            campo = New T
            If id > 0 Then campo.Cargar(id, Nothing)
        End If
        Return campo
    End Function

    ''' <summary>The rows of T whose columna equals id, loaded once into campo.</summary>
    Friend Function Hijos(Of T As {EntidadBase, New})(ByRef campo As List(Of T), columna As String, id As Integer) As List(Of T)
        If campo Is Nothing Then
            If id > 0 Then
                campo = EntidadBase.Listar(Of T)("SELECT * FROM " & GetType(T).Name & " WHERE " & columna & " = @id", Nothing, "@id", id)
            Else
                campo = New List(Of T)
            End If
        End If
        Return campo
    End Function

End Module
