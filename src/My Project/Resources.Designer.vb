Option Strict On
Option Explicit On

' The images that the forms name: blank placeholders.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private Function Imagen() As Global.System.Drawing.Bitmap
            Return New Global.System.Drawing.Bitmap(16, 16)
        End Function

        Friend ReadOnly Property ERROR_GUARDAR() As String
            Get
                Return "Error al guardar."
            End Get
        End Property

        Friend ReadOnly Property EXITO_GUARDAR() As String
            Get
                Return "Se guardó correctamente."
            End Get
        End Property

        Friend ReadOnly Property actualizar() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property add() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property add_caja2() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property borrar() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property buscar() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property cross() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property disk() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property down() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property up() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property lock() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property modif() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property predeterminado() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property

        Friend ReadOnly Property print() As Global.System.Drawing.Bitmap
            Get
                Return Imagen()
            End Get
        End Property
    End Module
End Namespace
