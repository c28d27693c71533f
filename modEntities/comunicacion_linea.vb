''' <summary>One entry of a communication: who, why (motivo), when and what was said.</summary>
Public Class comunicacion_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property comunicacion_id As Integer
    Public Property entidad_id As Integer
    Public Property usuario_id As Integer
    Public Property motivo_id As Integer
    Public Property factura_id As Integer
    Public Property valoracion As Integer
    Public Property observaciones As String
    Public Property fechahora As Date

    Private _Comunicacion As comunicacion
    ''' <summary>
    ''' Resolved by Adic.Relacion from the cached field and comunicacion_id. Assigning stores the
    ''' object in that cache.
    ''' </summary>
    Public Property Comunicacion As comunicacion
        Get
            Return Adic.Relacion(_Comunicacion, comunicacion_id)
        End Get
        Set(value As comunicacion)
            _Comunicacion = value
        End Set
    End Property

    ''' <summary>
    ''' A shallow copy: value properties are duplicated, while the cached Comunicacion reference is
    ''' shared by both copies, so editing the copy's fields leaves this line unchanged.
    ''' </summary>
    Public Function Clone() As comunicacion_linea
        Return CType(MemberwiseClone(), comunicacion_linea)
    End Function

End Class
