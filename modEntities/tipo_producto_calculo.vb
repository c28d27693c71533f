''' <summary>A kind of price component: COSTO BRUTO, BONIF, IVA, SUNTUARIO, FLETE, UTILIDAD, PRECIO VENTA, CODIGO...</summary>
Public Class tipo_producto_calculo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property descripcion As String = ""
    ''' <summary>What the component is: "COSTO BRUTO", "IVA", "UTILIDAD", "PRECIO VENTA", "CODIGO", ...</summary>
    Public Property tipo As String = ""
    ''' <summary>"Importe", "Porcentaje" or "Texto".</summary>
    Public Property formacalculo As String = ""
    Public Property orden As Integer

    ''' <summary>The type as callers tell it apart; a CODIGO type of the supplier is "CODIGO PROV".</summary>
    Public ReadOnly Property vIdentificador As String
        Get
            If (tipo & "").ToUpper = "CODIGO" AndAlso (descripcion & "").ToUpper.Contains("PROV") Then Return "CODIGO PROV"
            Return (tipo & "").ToUpper
        End Get
    End Property

    ''' <summary>Description with the sign of its form: "Utilidad %", "Flete $".</summary>
    Public ReadOnly Property vDescripcionCompleta As String
        Get
            Select Case (formacalculo & "").ToUpper
                Case "PORCENTAJE" : Return descripcion & " %"
                Case "IMPORTE" : Return descripcion & " $"
                Case Else : Return descripcion
            End Select
        End Get
    End Property

    ''' <summary>vDescripcionCompleta usable in a column name: letters and digits only, and the id.</summary>
    Public ReadOnly Property vDescripcionCompletaColumna As String
        Get
            Dim s As New System.Text.StringBuilder
            For Each c As Char In vDescripcionCompleta
                s.Append(If(Char.IsLetterOrDigit(c), c, "_"c))
            Next
            Return s.ToString & "_" & id
        End Get
    End Property

    Public Function FillBytipo_producto_calculo(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

End Class
