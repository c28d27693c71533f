' Stand-in: another module's screen (modStock) that modCompras only opens. It shows what it was handed and lets the caller go on.
Public Class FrmModificarRemito
    Inherits FrmSustituto

    Public Sub New(sesion As ClsVariablesSesion, remito As remito)
        MostrarDatos("Modificar remito", "Usuario", sesion.Usuario, "Remito", remito)
        MostrarFilas(remito.lst_RemitoLinea)
    End Sub

End Class
