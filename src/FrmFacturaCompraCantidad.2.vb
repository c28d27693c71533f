' Holds the state of a purchase invoice form. The constructor fills the invoice held by Cls with
' its type, reconciled flag, new-row state, supplier and real flag, then calls Inicializar. The
' decimal-count fields all copy one configuration value and feed the currency format strings.
Imports modEntities
Imports modRecursos
Imports modFunciones
Imports modComunicacion
Imports modServicios

Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    Dim Cls As New ClsFacturaCompraCantidad
    Dim bgsLineas As New BindingSource
    Dim bgsFacturaImpuesto As New BindingSource(GetType(modEntities.factura_impuesto), "")
    Dim modificar As Boolean = False
    Dim CargarServiocCompraMercaderia As Boolean = False
    Dim soloGastos As Boolean = False
    Dim perteneceGasto As String = ""
    Dim buscaPorDesc As Boolean = False
    Dim tipoServicio As Object = "FACTURA"
    Private esParcial As Boolean = False


    Public Sub New(Prov As proveedor, Conciliado As Boolean, VariableSesion As ClsVariablesSesion, Optional esReal As Boolean = True, Optional soloGasto As Boolean = False, Optional pertenece As String = "")
        InitializeComponent()

        Cls.Factura.tipo_factura = "COMPRA"
        Cls.Factura.conciliado = Conciliado
        Cls.Factura.EstadoFila = "N"c
        Cls.Proveedor = Prov

        'si es una factura real setea el valor, si es una factura de interna para reclamos / cheques siempre se pone en False
        Cls.Factura.v_real = esReal

        ' Inicializar runs before soloGastos and perteneceGasto are assigned, so during it they
        ' still hold False and "".
        Inicializar()

        soloGastos = soloGasto
        perteneceGasto = pertenece
    End Sub

    ''' <summary>
    ''' Get creates an empty moneda when none is stored, so it never returns Nothing.
    ''' </summary>
    Private Property MonedaCarga As moneda
        Get
            If _MonedaCarga Is Nothing Then
                _MonedaCarga = New moneda
            End If
            Return _MonedaCarga
        End Get
        Set(value As moneda)
            _MonedaCarga = value
        End Set
    End Property

    Dim CantDecimalesAMostrar As Integer = cfg_Configuracion.Param_CANTIDAD_DECIMALES_A_MOSTRAR_EN_CALCULOS
    Dim decPrecio As Integer = CantDecimalesAMostrar
    Dim decBonif As Integer = CantDecimalesAMostrar
    Dim decIVA As Integer = CantDecimalesAMostrar
    Dim decImpuesto As Integer = CantDecimalesAMostrar

    ''' <summary>
    ''' With a configured count of 2, this becomes "{0:C2}", which formats a value as currency with
    ''' two decimals.
    ''' </summary>
    Dim strFormatDec As String = "{0:C" & decPrecio & "}"
    Dim strFormatDecImpuesto As String = "{0:C" & decImpuesto & "}"
    Dim strFormatDecIva As String = "{0:C" & decIVA & "}"

    Dim min As Integer = 26
    Dim max As Integer = 110


    Dim ClsV As New ClsVarios


End Class
