' Stand-in: another module's screen (modStock) that modCompras only opens. A picker: it lists the rows it picks from and returns the chosen one in Tag.
Public Class DlgRubro
    Inherits FrmSustituto

    Public Sub New(sesion As ClsVariablesSesion, lstRubro As List(Of rubro), filtro As String, soloHojas As Boolean)
        esSelector = True
        MostrarDatos("Rubros", "Rubros", lstRubro, "Filtro", filtro, "Solo hojas", soloHojas)
        MostrarFilas(If(filtro = "", lstRubro, lstRubro.FindAll(Function(r) (r.descripcion & "").ToUpper.Contains(filtro.ToUpper))), "descripcion", "id")
    End Sub

End Class
