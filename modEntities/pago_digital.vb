''' <summary>An invoice payment through a digital account (CUENTA DIGITAL, PAGOTIC).</summary>
Public Class pago_digital
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_id As Integer
    Public Property nro_operacion As String = ""

End Class
