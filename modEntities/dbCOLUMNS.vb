''' <summary>Facts about the database's columns: their defaults and numeric scale.</summary>
Public Class dbCOLUMNS

    ''' <summary>The value an empty column of the type holds: 1900-01-01 for dates, 0, False or "".</summary>
    Public Shared Function getDefaultValue(t As Type) As Object
        t = If(Nullable.GetUnderlyingType(t), t)
        If t Is GetType(Date) Then Return New Date(1900, 1, 1)
        If t Is GetType(String) Then Return ""
        If t Is GetType(Boolean) Then Return False
        If t.IsValueType Then Return Activator.CreateInstance(t)
        Return Nothing
    End Function

    ''' <summary>The number of decimals of a numeric column (0 when it is not found).</summary>
    Public Shared Function getNumericScale(tabla As String, columna As String) As Integer
        Dim v = EntidadBase.Escalar("SELECT NUMERIC_SCALE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @t AND COLUMN_NAME = @c",
                                    Nothing, Nothing, "@t", tabla, "@c", columna)
        Return If(v Is Nothing, 0, CInt(v))
    End Function

End Class
