''' <summary>The services job of a screen: the supplier whose services it works on.</summary>
Public Class ClsServicios
    Inherits ClsMain

    Public Property Proveedor As proveedor
End Class
