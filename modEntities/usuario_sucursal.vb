''' <summary>A user assigned to a branch.</summary>
Public Class usuario_sucursal
    Inherits EntidadBase

    Public Property id As Integer
    Public Property usuario_id As Integer
    Public Property sucursal_id As Integer

    Private _Usuario As usuario
    Public Property Usuario As usuario
        Get
            ' Both navigation properties resolve through Adic.Relacion from their cached field and
            ' foreign key. Each setter replaces only the cached object and leaves usuario_id or
            ' sucursal_id as they are.
            Return Adic.Relacion(_Usuario, usuario_id)
        End Get
        Set(value As usuario)
            _Usuario = value
        End Set
    End Property

    Private _Sucursal As sucursal
    Public Property Sucursal As sucursal
        Get
            Return Adic.Relacion(_Sucursal, sucursal_id)
        End Get
        Set(value As sucursal)
            _Sucursal = value
        End Set
    End Property

End Class
