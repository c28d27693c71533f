''' <summary>Links an invoice line to the line of the credit/debit note made against it.</summary>
Public Class cred_deb
    Inherits EntidadBase

    Public Property id As Integer
    Public Property factura_linea_id As Integer
    Public Property cred_deb_linea_id As Integer
    Public Property observaciones As String = ""

    ''' <summary>
    ''' Both links point to factura_linea rows, each resolved by Adic.Relacion from its own cached
    ''' field and id column.
    ''' </summary>
    Private _Factura_linea As factura_linea
    Public Property Factura_linea As factura_linea
        Get
            Return Adic.Relacion(_Factura_linea, factura_linea_id)
        End Get
        Set(value As factura_linea)
            _Factura_linea = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from _Factura_linea so that the invoice line and the note's line, both
    ''' factura_linea, are cached separately. Assigning one never changes the other.
    ''' </summary>
    Private _Cred_Deb_Linea As factura_linea
    ''' <summary>The note's line.</summary>
    Public Property Cred_Deb_Linea As factura_linea
        Get
            Return Adic.Relacion(_Cred_Deb_Linea, cred_deb_linea_id)
        End Get
        Set(value As factura_linea)
            _Cred_Deb_Linea = value
        End Set
    End Property

End Class
