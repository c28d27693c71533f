Public Class GridFinder

End Class
