''' <summary>An amount of a stock item's cost, in the material's currency.</summary>
Public Class costo_material
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_stk_id As Integer
    Public Property material_id As Integer
    Public Property cantidad As Decimal

    Private _Material As material
    Public Property Material As material
        Get
            ' Built on first read as a new material, loaded by material_id only when that id is
            ' above 0. With no material, the getter returns an empty object instead of Nothing.
            If _Material Is Nothing Then
                _Material = New material
                If material_id > 0 Then _Material.Cargar(material_id, Nothing)
            End If
            Return _Material
        End Get
        Set(value As material)
            _Material = value
        End Set
    End Property

End Class
