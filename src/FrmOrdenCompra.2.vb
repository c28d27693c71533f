Imports modEntities
Imports modFunciones
Imports modEntidad
Imports modProveedor
Imports modFiscal
Imports modEmpresa
Imports modStock

Partial Public Class FrmOrdenCompra
    Inherits System.Windows.Forms.Form

    Private WithEvents cbxCentroCostos As Telerik.WinControls.UI.RadDropDownList
    Private WithEvents cbxGasto As Telerik.WinControls.UI.RadDropDownList

    Private Cls As New ClsOrdenCompra
    Private modificar = False
    Dim bgsOrdenCompraLinea As New BindingSource
    Dim mostrarGastos As Boolean = True
    Dim mostrarMerc As Boolean = True
    Dim buscaPorDesc As Boolean = False
    Dim seleccTipoOrdenCompra As String = "BIENES DE USO"
    ''' <summary>
    ''' The single-argument overload makes a "COMPRA" order, the same default that the
    ''' longer overload uses when no type is given.
    ''' </summary>
    Sub New(Prov As proveedor)
        Me.New(Prov, "COMPRA")
    End Sub
    Sub New(Prov As proveedor, tipo_orden As String)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Ordencompra.Proveedor = Prov
        ' Orders started from a supplier are marked "N"; the overload taking an existing order
        ' marks it "U" instead.
        Cls.Ordencompra.EstadoFila = "N"
        Cls.Ordencompra.tipo_orden = tipo_orden

    End Sub
    <Obsolete("Utilizar New(Proveedor)")>
    Sub New(Prov As proveedor, ClsVarSession As ClsVariablesSesion)
        ' Llamada necesaria para el diseñador.
        Me.New(Prov)

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub
    Sub New(Prov As proveedor, ClsVarSession As ClsVariablesSesion, Optional modoGastos As Boolean = False, Optional tipo_orden As String = "COMPRA", Optional lstPuntoPedido As List(Of ClsPuntoPedido.punto_de_pedido) = Nothing)
        ' Llamada necesaria para el diseñador.
        Me.New(Prov, tipo_orden)

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        If modoGastos = False Then
            mostrarGastos = True
            mostrarMerc = True
        Else
            mostrarGastos = modoGastos
            mostrarMerc = False
        End If
        ' An empty or missing reorder list leaves the order without preloaded lines and keeps
        ' "BIENES DE USO" as the type selection. This runs after the chained constructor, so the
        ' controls, supplier and order type are already set.
        If lstPuntoPedido IsNot Nothing AndAlso lstPuntoPedido.Any Then
            CargarPuntoPedidoEnOC(lstPuntoPedido)
            seleccTipoOrdenCompra = "BIENES DE CAMBIO"
        End If
    End Sub
    ''' <summary>
    ''' Replaces the shared session instance for everything that reads it afterwards, and does so
    ''' before the controls are built.
    ''' </summary>
    Sub New(OrdenCompra As ordencompra, ClsVarSession As ClsVariablesSesion)
        ' Llamada necesaria para el diseñador.
        ClsVariablesSesion.Instancia = ClsVarSession
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Ordencompra = OrdenCompra
        Cls.Ordencompra.EstadoFila = "U"
    End Sub
End Class
