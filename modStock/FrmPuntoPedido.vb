' Another module's screen that modCompras extends: a stand-in.
Public Class FrmPuntoPedido
    Inherits Form

    Protected Overridable Sub btnGenerarOC_Click(sender As Object, e As EventArgs)
    End Sub

End Class
