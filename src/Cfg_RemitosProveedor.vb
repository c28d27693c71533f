''' <summary>
''' Clase que simboliza la configuración de remitos
''' </summary>
Public Class Cfg_RemitosProveedor


    ''' <summary>
    ''' Especifica los tipos de producto que se pueden reemplazar en los remitos
    ''' </summary>
    Public Enum cfg_tipoDeProducto
        PRODUCTO_STK
		PRODUCTO_CANTIDAD
		PRODUCTO_STK_Y_CANTIDAD
	End Enum
	Private _tipoDeProducto As cfg_tipoDeProducto
	Public Property tipoDeProducto() As cfg_tipoDeProducto
		Get
			Return _tipoDeProducto
		End Get
		Set(ByVal Value As cfg_tipoDeProducto)
			_tipoDeProducto = Value
		End Set
	End Property


    ''' <summary>
    ''' Especifica los proyectos especiales que son diferentes al proyecto general.
    ''' </summary>
    Public Enum cfg_proyecto
        ''' <summary>
        ''' POR_DEFECTO has the underlying value 0, so a field that has never been assigned also
        ''' reads as POR_DEFECTO.
        ''' </summary>
        POR_DEFECTO
        CERAMICA_RUTA_12
        EL_NONO
        DISTRIBUIDORA_BELVITIX
        NORTARIO
        SR_JALRAVIO
        LOCOS_POR_EL_POLLO
        SIMPLE_CLIMA
        BRIVILIX
        EMERGENCIAS_INFORMATICAS
        ZALRITIX
    End Enum
    Private _proyecto As cfg_proyecto
    Public Property proyecto() As cfg_proyecto
        Get
            Return _proyecto
        End Get
        Set(ByVal Value As cfg_proyecto)
            _proyecto = Value
        End Set
    End Property

    Public Enum cfg_generarFacturaAPartirDeRemito
        SI
        NO
        ''' <summary>
        ''' Permitir is an alias with the same value as SI. A value set to Permitir is
        ''' indistinguishable from SI, and comparisons against either name match both.
        ''' </summary>
        Permitir = SI
    End Enum
    Private _generarFacturaAPartirDeRemito As cfg_generarFacturaAPartirDeRemito
    Public Property generarFacturaAPartirDeRemito() As cfg_generarFacturaAPartirDeRemito
        Get
            Return _generarFacturaAPartirDeRemito
        End Get
        Set(ByVal Value As cfg_generarFacturaAPartirDeRemito)
            _generarFacturaAPartirDeRemito = Value
        End Set
    End Property

    ''' <summary>
    ''' SI is 0, so the bare field default would be SI. Both constructors assign this value
    ''' explicitly, so that default is not what callers see.
    ''' </summary>
    Public Enum cfg_utilizaRemitosValorizados
        SI
        NO
    End Enum
    Private _utilizaRemitosValorizados As cfg_utilizaRemitosValorizados
    Public Property utilizaRemitosValorizados() As cfg_utilizaRemitosValorizados
        Get
            Return _utilizaRemitosValorizados
        End Get
        Set(ByVal Value As cfg_utilizaRemitosValorizados)
            _utilizaRemitosValorizados = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults are stock-tracked products, the general project, invoices allowed from delivery
    ''' notes and non-valued delivery notes.
    ''' </summary>
    Public Sub New()

        tipoDeProducto = cfg_tipoDeProducto.PRODUCTO_STK
		proyecto = cfg_proyecto.POR_DEFECTO
		generarFacturaAPartirDeRemito = cfg_generarFacturaAPartirDeRemito.SI
		utilizaRemitosValorizados = cfg_utilizaRemitosValorizados.NO
	End Sub

	''' <summary>
	''' Each argument goes through its property setter. The last parameter's name lacks the final
	''' "s", so the unqualified name on the left resolves to the property, not the parameter, and
	''' the assignment needs no Me.
	''' </summary>
	Public Sub New(tipoDeProducto As cfg_tipoDeProducto, proyecto As cfg_proyecto, generarFacturaAPartirDeRemito As cfg_generarFacturaAPartirDeRemito, utilizaRemitosValorizado As cfg_utilizaRemitosValorizados)
		Me.tipoDeProducto = tipoDeProducto
		Me.proyecto = proyecto
		Me.generarFacturaAPartirDeRemito = generarFacturaAPartirDeRemito
		utilizaRemitosValorizados = utilizaRemitosValorizado
	End Sub
End Class
