' Replaces Telerik.WinControls.UI (not served by any registry): the called members only, each
' doing its work on the WinForms control it resembles.
Namespace Telerik.WinControls.UI

    Public Class RadDropDownList
        Inherits System.Windows.Forms.ComboBox
    End Class

    Public Class RadCheckedDropDownList
        Inherits System.Windows.Forms.ComboBox

        Public Event ItemCheckedChanged As EventHandler(Of RadCheckedListDataItemEventArgs)
    End Class

    Public Class RadCheckedListDataItemEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace Telerik.WinControls.UI.Data

    Public Class PositionChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace Telerik.ReportViewer.WinForms

    ' A report renderer is not rebuilt: a plain stand-in that lets the calling code run.
    Public Class ReportViewer
        Inherits System.Windows.Forms.Control
    End Class

End Namespace
