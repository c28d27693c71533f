''' <summary>A price component as it was before an update.</summary>
Public Class producto_calculo_historico
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property tipo_producto_calculo_id As Integer
    Public Property lista_precio_id As Integer
    Public Property empresa_id As Integer
    Public Property moneda_id As Integer
    Public Property proveedor_id As Integer
    Public Property usuario_id As Integer
    Public Property importe As Decimal
    Public Property texto As String = ""
    Public Property define_precio As Boolean
    Public Property adicionales As String = ""
    ''' <summary>When the component was saved to the history.</summary>
    Public Property fechahora As Date

End Class
