''' <summary>A work order (service): materials and jobs done for a client.</summary>
Public Class orden
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nro_orden As String
    Public Property fecha As Date
    Public Property entidad_id As Integer
    Public Property sucursal_id As Integer
    Public Property estado As String
    Public Property observaciones As String

    ''' <summary>The descriptions of the order's materials, joined.</summary>
    Public ReadOnly Property v_Productos As String
        Get
            Dim dt = Consultar("SELECT m.descripcion FROM orden_material om JOIN material m ON m.id = om.material_id WHERE om.orden_id = @id ORDER BY om.id",
                               Nothing, Nothing, "@id", id)
            Return String.Join(", ", dt.Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "", CStr(r(0)))))
        End Get
    End Property

End Class
