' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmProducto
    Inherits FrmSustituto

    Public Sub New(sesion As ClsVariablesSesion, producto As producto, esNuevo As Boolean, modificar As Boolean, verPrecios As Boolean, codigo As String, proveedor As proveedor, soloLectura As Boolean)
        MostrarDatos("Producto", "Producto", producto, "Nuevo", esNuevo, "Modificar", modificar, "Ver precios", verPrecios, "Código", codigo, "Proveedor", proveedor, "Solo lectura", soloLectura)
        If producto IsNot Nothing Then MostrarFilas(producto.lstProductoCalculo)
    End Sub

End Class
