''' <summary>Settings of a screen (nombre_form), kept as named values in adicionales.</summary>
Public Class formulario_configuracion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre_form As String
    Public Property adicionales As String

    Public Function getAdicional(clave As String) As String
        Return Adic.Leer(adicionales, clave)
    End Function

    Public Sub setAdicional(clave As String, valor As Object)
        adicionales = Adic.Escribir(adicionales, clave, valor)
    End Sub

End Class
