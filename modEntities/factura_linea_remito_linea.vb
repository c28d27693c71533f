''' <summary>The quantity of an invoice line received with a remito line.</summary>
Public Class factura_linea_remito_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property factura_linea_id As Integer
    Public Property remito_linea_id As Integer
    Public Property cantidad As Decimal

    Private _Remito_linea As remito_linea
    Public Property Remito_linea As remito_linea
        Get
            ' Resolved through Adic.Relacion from the cached field and remito_linea_id. Setting
            ' the property does not change remito_linea_id.
            Return Adic.Relacion(_Remito_linea, remito_linea_id)
        End Get
        Set(value As remito_linea)
            _Remito_linea = value
        End Set
    End Property

End Class
