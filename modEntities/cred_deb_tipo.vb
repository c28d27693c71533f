Public Class cred_deb_tipo
    Inherits EntidadBase

End Class
