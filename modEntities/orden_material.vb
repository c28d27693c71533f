''' <summary>A material used in a work order.</summary>
Public Class orden_material
    Inherits EntidadBase

    Public Property id As Integer
    Public Property orden_id As Integer
    Public Property material_id As Integer
    Public Property cantidad As Decimal
    Public Property costo As Decimal

    Private _Material As material
    Public Property Material As material
        Get
            ' Resolved through Adic.Relacion from the cached field and material_id; assigning
            ' Material sets only the field and leaves material_id unchanged.
            Return Adic.Relacion(_Material, material_id)
        End Get
        Set(value As material)
            _Material = value
        End Set
    End Property

End Class
