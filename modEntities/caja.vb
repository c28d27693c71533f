''' <summary>A cash box of a branch.</summary>
Public Class caja
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    Public Property sucursal_id As Integer

    ''' <summary>Whether operations must belong to an open cash operation (parameter CONTROL DE CAJA = SI).</summary>
    Public Shared ReadOnly Property UsaControlDeCaja As Boolean
        Get
            Return Navegacion.ValorParametro("CONTROL DE CAJA", "NO", "Usa control de caja (SI/NO)").Trim.ToUpper = "SI"
        End Get
    End Property

End Class
