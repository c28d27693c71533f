' Stand-in: another module's screen (modStock) that modCompras only opens. A picker: it lists the rows it picks from and returns the chosen one in Tag.
' It returns the chosen products as a List(Of producto).
Public Class dlgProductoLista
    Inherits FrmSustituto

    Public Sub New()
        esSelector = True
        seleccionMultiple = True
        Dim lst = producto.FillListByFilter(ClsVariablesSesion.Instancia.getConn, "", "", "", 0, "", Nothing, "", 0, 0, False, 0, False, False, Nothing, Date.MinValue, False, Nothing, Date.MinValue, "", 0, "", False, Nothing, Nothing, 0)
        MostrarDatos("Productos", "Productos", lst)
        MostrarFilas(lst, "cod_bar", "descripcion", "id")
    End Sub

    Protected Overrides Function Elegido(elegidos As List(Of Object)) As Object
        Return elegidos.Cast(Of producto).ToList
    End Function

End Class
