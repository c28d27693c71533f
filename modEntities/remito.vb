Public Class remito
    Inherits EntidadBase

    Public Enum EnumTipoRemito
        INGRESO
        EGRESO
    End Enum

End Class
