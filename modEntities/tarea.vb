''' <summary>A task for a user (call a supplier, ...), with its schedule and state.</summary>
Public Class tarea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String
    Public Property prioridad As Integer
    Public Property fecha_hora As Date
    Public Property fecha_hora_tarea As Date
    Public Property fecha_hora_fin As Date
    Public Property entidad_id As Integer
    Public Property telefono_contacto As String
    Public Property observaciones As String
    Public Property estado As String
    Public Property comunicacion_linea_id As Integer
    Public Property usuario_id_registro As Integer
    Public Property usuario_id_responsable As Integer
    Public Property tarea_categoria_id As Integer

    Private _Entidad As entidad
    Public Property Entidad As entidad
        Get
            ' The related entity comes from Adic.Relacion, which is given the cached field and
            ' entidad_id.
            Return Adic.Relacion(_Entidad, entidad_id)
        End Get
        Set(value As entidad)
            ' The setter replaces only the cached object and leaves entidad_id unchanged, so the
            ' two can disagree until entidad_id is set as well.
            _Entidad = value
        End Set
    End Property

End Class
