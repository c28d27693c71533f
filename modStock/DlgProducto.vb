' Stand-in: another module's screen (modStock) that modCompras only opens. A picker: it lists the rows it picks from and returns the chosen one in Tag.
Public Class DlgProducto
    Inherits FrmSustituto

    ''' <summary>Picks from the products already found.</summary>
    Public Sub New(sesion As ClsVariablesSesion, lstProducto As List(Of producto), multiple As Boolean, deposito As Object, rubro As rubro, codigo As String, soloConStock As Boolean, descripcion As String)
        esSelector = True
        seleccionMultiple = multiple
        MostrarDatos("Buscar producto", "Productos", lstProducto, "Selección múltiple", multiple, "Depósito", deposito, "Rubro", rubro, "Código", codigo, "Solo con stock", soloConStock, "Descripción", descripcion)
        MostrarFilas(lstProducto, "cod_bar", "descripcion", "id")
    End Sub

    ''' <summary>Picks from the products whose description and code contain the given texts (of the supplier, when one is given).</summary>
    Public Sub New(sesion As ClsVariablesSesion, descripcion As String, codigo As String, proveedor As proveedor, codProveedor As String, rubro As rubro)
        esSelector = True
        Dim provId = If(proveedor Is Nothing, 0, proveedor.id)
        Dim rubroId = If(rubro Is Nothing, 0, rubro.id)
        Dim lst = producto.FillListByFilter(sesion.getConn, descripcion, codigo, codProveedor, rubroId, "", Nothing, "", 0, 0, False, provId, False, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
        MostrarDatos("Buscar producto", "Descripción", descripcion, "Código", codigo, "Proveedor", proveedor, "Código de proveedor", codProveedor, "Rubro", rubro)
        MostrarFilas(lst, "cod_bar", "descripcion", "id")
    End Sub

    Protected Overrides Function Elegido(elegidos As List(Of Object)) As Object
        If seleccionMultiple Then Return elegidos.Cast(Of producto).ToList
        Return elegidos.First
    End Function

End Class
