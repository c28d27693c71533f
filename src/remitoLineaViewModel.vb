Public Class remitoLineaViewModel

End Class
