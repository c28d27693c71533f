Imports Telerik.WinControls.UI

''' <summary>
''' The suggest helper that the Telerik drop-downs of the screens use: it matches by the text of
''' the items ignoring case and accents, so "credito" finds "Crédito".
''' </summary>
Public Class CustomAutoCompleteSuggestHelper
    Inherits AutoCompleteSuggestHelper

    Public Sub New(owner As RadDropDownListElement)
        MyBase.New(owner)
    End Sub

    Protected Overrides Function Coincide(textoItem As String, buscado As String) As Boolean
        Return MyBase.Coincide(FuncUtiles.Sin_Acentos(textoItem), FuncUtiles.Sin_Acentos(buscado))
    End Function
End Class
