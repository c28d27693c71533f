''' <summary>
''' A category tree is kept through rubro_padre_id, and nothing is cached. Each read of
''' v_lstIdRubroHijos loads every rubro row once and collects the descendants in memory. Each read
''' of DescripcionModif walks upward with one query per parent level.
''' </summary>
Public Class rubro
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    Public Property rubro_padre_id As Integer
    Public Property cuenta_id As Integer

    ''' <summary>
    ''' Ids of this rubro and every rubro below it, comma separated. Example: 4 with children 7
    ''' and 9, and 9 with child 12, gives "4,7,9,12".
    ''' </summary>
    Public ReadOnly Property v_lstIdRubroHijos As String
        Get
            Dim ids As New List(Of Integer) From {id}
            Dim dt = Consultar("SELECT id, rubro_padre_id FROM rubro", Nothing, Nothing)
            Dim i = 0
            ' ids is scanned while it grows, so each child that is added is searched for children
            ' in its turn, and Contains skips repeats, so a cycle ends. With 4 over 7 and 9, and 9
            ' over 12: i=0 adds 7 and 9, i=1 adds nothing, and i=2 adds 12.
            While i < ids.Count
                For Each r As DataRow In dt.Rows
                    Dim hijo = CInt(r("id"))
                    If Not IsDBNull(r("rubro_padre_id")) AndAlso CInt(r("rubro_padre_id")) = ids(i) AndAlso Not ids.Contains(hijo) Then ids.Add(hijo)
                Next
                i += 1
            End While
            Return String.Join(",", ids)
        End Get
    End Property

    ''' <summary>The description after those of its parents: "Ferreteria > Tornillos > Madera".</summary>
    Public ReadOnly Property DescripcionModif As String
        Get
            Dim partes As New List(Of String) From {descripcion}
            Dim vistos As New List(Of Integer) From {id}
            Dim padre = rubro_padre_id
            ' vistos stops a parent loop. A parent id of 0 or less, or a missing row, ends the
            ' chain, and a null description counts as empty.
            While padre > 0 AndAlso Not vistos.Contains(padre)
                vistos.Add(padre)
                Dim dt = Consultar("SELECT descripcion, rubro_padre_id FROM rubro WHERE id = @id", Nothing, Nothing, "@id", padre)
                If dt.Rows.Count = 0 Then Exit While
                partes.Insert(0, CStr(If(IsDBNull(dt.Rows(0)(0)), "", dt.Rows(0)(0))))
                padre = If(IsDBNull(dt.Rows(0)(1)), 0, CInt(dt.Rows(0)(1)))
            End While
            Return String.Join(" > ", partes)
        End Get
    End Property

    Public Function FillByrubro(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
