''' <summary>The amount, in one currency, of a goods-entry line's voucher.</summary>
Public Class mesa_entrada_moneda
    Inherits EntidadBase

    Public Property id As Integer
    Public Property mesa_entrada_linea_id As Integer
    Public Property moneda_id As Integer
    ''' <summary>
    ''' The amount is in the currency of moneda_id; moneda.Cotizar turns such an amount into pesos.
    ''' </summary>
    Public Property importe As Decimal

    Private _Moneda As moneda
    Public Property Moneda As moneda
        Get
            Return Adic.Relacion(_Moneda, moneda_id)
        End Get
        Set(value As moneda)
            _Moneda = value
        End Set
    End Property

    Private _Mesa_entrada_linea As mesa_entrada_linea
    Public Property Mesa_entrada_linea As mesa_entrada_linea
        Get
            ' The owning line's lst_MesaEntradaMoneda getter puts itself in the cached field; this
            ' getter passes that field and mesa_entrada_linea_id to Adic.Relacion.
            Return Adic.Relacion(_Mesa_entrada_linea, mesa_entrada_linea_id)
        End Get
        Set(value As mesa_entrada_linea)
            _Mesa_entrada_linea = value
        End Set
    End Property

End Class
