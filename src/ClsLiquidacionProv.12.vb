' Declares an empty partial piece of ClsLiquidacionProv and a settings class holding four enum
' options for supplier delivery notes, either defaulted by the parameterless constructor or all
' supplied by the second one.
Imports modEntities
Imports modFunciones

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

End Class

Public Class Cfg_RemitosProveedor
    Public Property tipoDeProducto As cfg_tipoDeProducto
    Public Property proyecto As cfg_proyecto
    Public Property generarFacturaAPartirDeRemito As cfg_generarFacturaAPartirDeRemito
    Public Property utilizaRemitosValorizados As cfg_utilizaRemitosValorizados
    ''' <summary>
    ''' Defaults to stock products, the default project, invoices generated from the delivery note,
    ''' and no valued delivery notes.
    ''' </summary>
    Public Sub New()
        Me.tipoDeProducto = cfg_tipoDeProducto.PRODUCTO_STK
        Me.proyecto = cfg_proyecto.POR_DEFECTO
        Me.generarFacturaAPartirDeRemito = cfg_generarFacturaAPartirDeRemito.SI
        Me.utilizaRemitosValorizados = cfg_utilizaRemitosValorizados.NO
    End Sub
    ''' <summary>
    ''' Stores every option as given without validation, so an integer cast to an undefined enum
    ''' value is kept as it is.
    ''' </summary>
    Public Sub New(tipoDeProducto As cfg_tipoDeProducto, proyecto As cfg_proyecto,
                        generarFacturaAPartirDeRemito As cfg_generarFacturaAPartirDeRemito, utilizaRemitosValorizado As cfg_utilizaRemitosValorizados)
        Me.tipoDeProducto = tipoDeProducto
        Me.proyecto = proyecto
        Me.generarFacturaAPartirDeRemito = generarFacturaAPartirDeRemito
        Me.utilizaRemitosValorizados = utilizaRemitosValorizado
    End Sub
    Public Enum cfg_tipoDeProducto
        PRODUCTO_STK
        PRODUCTO_CANTIDAD
        PRODUCTO_STK_Y_CANTIDAD
    End Enum
    Public Enum cfg_proyecto
        POR_DEFECTO
        RALBETO
        DALVORO
        QUALAVIK
        NORTARIO
        VALSARIA
        SYVIRA
        LANMENIA
        BRIVILIX
        ZENSARO
        ZALRITIX
    End Enum
    Public Enum cfg_generarFacturaAPartirDeRemito
        SI
        NO
    End Enum
    ''' <summary>
    ''' SI is 0, this enum's default value, so the explicit NO in the parameterless constructor is
    ''' what turns valued delivery notes off by default.
    ''' </summary>
    Public Enum cfg_utilizaRemitosValorizados
        SI
        NO
    End Enum
End Class
