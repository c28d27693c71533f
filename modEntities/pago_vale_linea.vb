''' <summary>A line of a voucher payment.</summary>
Public Class pago_vale_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_vale_id As Integer
    Public Property sucursal_id As Integer
    Public Property importe As Decimal
    Public Property descripcion As String = ""

End Class
