''' <summary>
''' Plain record holding a sales voucher's date, type, point-of-sale and number.
''' </summary>
Public Class DicEegInfCompVtas
    Public Property FechaComprobante As Date
    Public Property TipoComprobante As Integer
    Public Property PtoVta As Integer
    Public Property Numero As Integer
End Class
