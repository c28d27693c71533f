Imports Telerik.WinControls.UI
Imports modEntities
Imports modStock

Partial Public Class FrmOrdenCompra
    Inherits System.Windows.Forms.Form

    Sub New(ByVal Prov As proveedor)
        Me.New(Prov, "COMPRA")
    End Sub

    Sub New(ByVal Prov As proveedor, ByVal tipo_orden As String)
        InitializeComponent()
        Cls.Ordencompra.Proveedor = Prov
        ' 'N' marks the order as new, in contrast to the 'U' set when an existing order is opened.
        Cls.Ordencompra.EstadoFila = "N"c
        Cls.Ordencompra.tipo_orden = tipo_orden
    End Sub
    ''' <summary>
    ''' The session argument is ignored, so the order type is "COMPRA" and
    ''' ClsVariablesSesion.Instancia is not reassigned.
    ''' </summary>
    <Obsolete("Utilizar New(Proveedor)")>
    Sub New(ByVal Prov As proveedor, ByVal ClsVarSession As ClsVariablesSesion)
        Me.New(Prov)
    End Sub

    Sub New(ByVal Prov As proveedor, ByVal ClsVarSession As ClsVariablesSesion, Optional ByVal modoGastos As Boolean = False, Optional ByVal tipo_orden As String = "COMPRA", Optional lstPuntoPedido As List(Of ClsPuntoPedido.punto_de_pedido) = Nothing)
        ' Runs first so that InitializeComponent and the order's supplier, state and type are set
        ' before the display flags and the prefill below.
        Me.New(Prov, tipo_orden)
        ' Default mode shows both expense and merchandise entry. Expense mode shows expenses only
        ' and hides merchandise.
        If Not modoGastos Then
            mostrarGastos = True
            mostrarMerc = True
        Else
            mostrarGastos = modoGastos
            mostrarMerc = Not modoGastos
        End If
        ' A Nothing or empty list skips the prefill, and the order type is only forced to "BIENES
        ' DE CAMBIO" when reorder lines were loaded.
        If lstPuntoPedido IsNot Nothing AndAlso lstPuntoPedido.Any Then
            CargarPuntoPedidoEnOC(lstPuntoPedido)
            seleccTipoOrdenCompra = "BIENES DE CAMBIO"
        End If
    End Sub

    Sub New(ByVal OrdenCompra As ordencompra, ByVal ClsVarSession As ClsVariablesSesion)

        ' Inicializar variables de Sesion, **antes que nada.**
        ClsVariablesSesion.Instancia = ClsVarSession

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Cls.Ordencompra = OrdenCompra
        ' 'U' marks the loaded order for update rather than insertion.
        Cls.Ordencompra.EstadoFila = "U"c
    End Sub
End Class
