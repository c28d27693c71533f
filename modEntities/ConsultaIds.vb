''' <summary>
''' Helpers of the named queries: the id list of an IN clause.
''' </summary>
Friend Module ConsultaIds

    ''' <summary>"IN (@p0, @p1, ...)" for a list of ids, with its parameters appended to <paramref name="pars"/>.</summary>
    Friend Function EnIds(ids As IEnumerable(Of Integer), pars As List(Of Object), Optional prefijo As String = "@i") As String
        Dim nombres As New List(Of String)
        Dim n = 0
        For Each i In ids
            nombres.Add(prefijo & n)
            pars.Add(prefijo & n) : pars.Add(i)
            n += 1
        Next
        If nombres.Count = 0 Then Return "IN (NULL)"
        Return "IN (" & String.Join(", ", nombres) & ")"
    End Function

End Module
