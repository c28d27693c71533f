''' <summary>
''' This is a sector of a branch with a lazily loaded Sucursal. The first read creates a sucursal
''' and loads it only when sucursal_id is positive, and otherwise returns it empty rather than
''' Nothing.
''' </summary>
Public Class sector
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>What the sector is for: "VENTA", "DEPOSITO", ...</summary>
    Public Property tipo As String = ""
    Public Property sucursal_id As Integer

    Private _Sucursal As sucursal
    Public Property Sucursal As sucursal
        Get
            ' The cached object stays until Sucursal is set, even if sucursal_id changes later.
            If _Sucursal Is Nothing Then
                _Sucursal = New sucursal
                If sucursal_id > 0 Then _Sucursal.Cargar(sucursal_id, Nothing)
            End If
            Return _Sucursal
        End Get
        Set(value As sucursal)
            _Sucursal = value
        End Set
    End Property

End Class
