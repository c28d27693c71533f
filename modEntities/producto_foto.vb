''' <summary>A file (picture or other) attached to a product.</summary>
Public Class producto_foto
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property archivo As String = ""
    Public Property foto As Byte()

    ''' <summary>True when the file is a picture, by its extension.</summary>
    Public ReadOnly Property vEsImagen As Boolean
        Get
            Dim ext = IO.Path.GetExtension(archivo & "").ToLower
            Return {".jpg", ".jpeg", ".png", ".gif", ".bmp", ".webp"}.Contains(ext)
        End Get
    End Property

End Class
