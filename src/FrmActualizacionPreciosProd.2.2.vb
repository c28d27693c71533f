Imports modEntities
Imports modFunciones
Imports Telerik.WinControls.UI
Imports modEstilos
Imports Telerik.WinControls
Imports modCompras.ClsActualizacionesPrecios

Partial Public Class FrmActualizacionPreciosProd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These initializers run for every instance before the constructor body, so each form gets its
    ''' own ClsProducto, BindingSource and FrmEtiquetas, even when they are never used.
    ''' </summary>
    Private Cls As ClsProducto = New ClsProducto()
    Private bgsProducto As System.Windows.Forms.BindingSource = New System.Windows.Forms.BindingSource()
    Private frmE As FrmEtiquetas = New FrmEtiquetas()
    Private colorPrecioVtaMenor As Color = Color.OrangeRed
    ''' <summary>
    ''' These flags start as False on every new form. Only the constructor taking a producto can set
    ''' deshabilitarBusqueda at creation.
    ''' </summary>
    Private flag_calcular As Boolean = False
    Private deshabilitarBusqueda As Boolean = False
    Private ProgramarActualizacion As Boolean = False

    ''' <summary>
    ''' This constructor leaves ClsVariablesSesion.Instancia as it is, so it relies on the session
    ''' having been set elsewhere beforehand.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' This replaces the shared ClsVariablesSesion.Instancia for the whole program, not only for
    ''' this form. Any other code that reads the singleton afterwards sees clsVar.
    ''' </summary>
    Public Sub New(ByVal clsVar As ClsVariablesSesion)

        ' Llamada necesaria para diseñador.
        InitializeComponent()

        '================================
        'se asigna a la instancia singleton la variables de sesion
        ClsVariablesSesion.Instancia = clsVar
        '=================================
    End Sub

    ''' <summary>
    ''' Prod must not be Nothing, because its cod_bar is read to fill the search box. txtBuscar is
    ''' only filled after InitializeComponent, which is where the control is created.
    ''' </summary>
    Public Sub New(ByVal Prod As producto, Optional ByVal deshabilitarBusqueda As Boolean = False)
        ' Llamada necesaria para diseñador.
        InitializeComponent()

        '================================
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        txtBuscar.Text = Prod.cod_bar
        ' Me is required here because the parameter shares the field's name. Without it, the value
        ' would be assigned back to the parameter and the field would stay False.
        Me.deshabilitarBusqueda = deshabilitarBusqueda
        '================================
    End Sub

End Class
