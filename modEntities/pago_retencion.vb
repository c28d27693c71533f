''' <summary>An invoice payment made by a withholding suffered.</summary>
Public Class pago_retencion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_id As Integer
    Public Property retencion_id As Integer
    Public Property nro_comprobante As String = ""

End Class
