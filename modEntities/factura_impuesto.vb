''' <summary>A tax (perception, stamp...) charged on an invoice, in pesos.</summary>
Public Class factura_impuesto
    Inherits EntidadBase

    Public Property id As Integer
    Public Property factura_id As Integer
    Public Property impuesto_id As Integer
    Public Property importe As Decimal

    Private _Factura As factura
    Public Property Factura As factura
        Get
            ' The getter passes the cached _Factura and factura_id to Adic.Relacion, and the
            ' setter only replaces the cached object without changing factura_id.
            Return Adic.Relacion(_Factura, factura_id)
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property

    Private _Impuesto As impuesto
    Public Property Impuesto As impuesto
        Get
            Return Adic.Relacion(_Impuesto, impuesto_id)
        End Get
        Set(value As impuesto)
            _Impuesto = value
        End Set
    End Property

    ''' <summary>The amount with its sign: a DEBITO tax subtracts.</summary>
    Public ReadOnly Property v_ImpuestoImporte As Decimal
        Get
            ' Only an exact "DEBITO" match flips the sign, so importe 50 gives -50 for a DEBITO
            ' tax and 50 for any other tipo.
            Return If(Impuesto.tipo = "DEBITO", -importe, importe)
        End Get
    End Property

End Class
