' Another module's screen that modCompras only extends: a stand-in.
Public Class DlgCuotasCliente
    Inherits Form

End Class
