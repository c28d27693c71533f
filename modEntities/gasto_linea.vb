''' <summary>A line of an expense: its kind and amount.</summary>
Public Class gasto_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property gasto_id As Integer
    Public Property gasto_tipo_id As Integer
    Public Property descripcion As String
    Public Property importe As Decimal
    ''' <summary>
    ''' iva is kept beside importe, but gasto.v_Total sums only importe.
    ''' </summary>
    Public Property iva As Decimal

    Private _Gasto_tipo As gasto_tipo
    Public Property Gasto_tipo As gasto_tipo
        Get
            ' Looked up through Adic.Relacion from the cached field and gasto_tipo_id. The setter
            ' leaves gasto_tipo_id unchanged.
            Return Adic.Relacion(_Gasto_tipo, gasto_tipo_id)
        End Get
        Set(value As gasto_tipo)
            _Gasto_tipo = value
        End Set
    End Property

End Class
