' Replaces Spire.Pdf (not served by any registry): only the PDF text reading that the callers
' use, handed on to the NuGet package PdfPig.
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

Namespace Spire.Pdf

    Public Class PdfDocument
        Implements IDisposable

        Private _doc As UglyToad.PdfPig.PdfDocument
        Private ReadOnly _pages As New PdfPageCollection

        Public Sub LoadFromFile(fileName As String)
            If _doc IsNot Nothing Then _doc.Dispose()
            _doc = UglyToad.PdfPig.PdfDocument.Open(fileName)
            _pages.Clear()
            For n As Integer = 1 To _doc.NumberOfPages
                _pages.Add(New PdfPageBase(_doc, n))
            Next
        End Sub

        Public ReadOnly Property Pages As PdfPageCollection
            Get
                Return _pages
            End Get
        End Property

        Public Sub Close()
            Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _doc IsNot Nothing Then _doc.Dispose()
            _doc = Nothing
        End Sub
    End Class

    Public Class PdfPageCollection
        Inherits List(Of PdfPageBase)
    End Class

    Public Class PdfPageBase
        Private ReadOnly _doc As UglyToad.PdfPig.PdfDocument
        Private ReadOnly _numero As Integer

        Friend Sub New(doc As UglyToad.PdfPig.PdfDocument, numero As Integer)
            _doc = doc
            _numero = numero
        End Sub

        ''' <summary>The page's text in reading order, one line of the page per line.</summary>
        Public Function ExtractText() As String
            Return ContentOrderTextExtractor.GetText(_doc.GetPage(_numero), False)
        End Function
    End Class

End Namespace
