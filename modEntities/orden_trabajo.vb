''' <summary>A job (priced by trabajo_precio) done in a work order.</summary>
Public Class orden_trabajo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property orden_id As Integer
    Public Property trabajo_precio_id As Integer
    Public Property cantidad As Decimal
    Public Property costo As Decimal

    Private _Trabajo_precio As trabajo_precio
    Public Property Trabajo_precio As trabajo_precio
        Get
            Return Adic.Relacion(_Trabajo_precio, trabajo_precio_id)
        End Get
        Set(value As trabajo_precio)
            _Trabajo_precio = value
        End Set
    End Property

    ''' <summary>Cost of the job: quantity by unit cost.</summary>
    Public ReadOnly Property vCosto As Decimal
        Get
            Return cantidad * costo
        End Get
    End Property

End Class
