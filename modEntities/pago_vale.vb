''' <summary>An invoice payment with vouchers; its lines are the vouchers.</summary>
Public Class pago_vale
    Inherits EntidadBase

    ''' <summary>
    ''' Holds a voucher payment's row and gets its voucher lines through Navegacion.Hijos, matching
    ''' their pago_vale_id column to this id.
    ''' </summary>
    Public Property id As Integer
    Public Property pago_id As Integer

    Private _lstPagoValeLinea As List(Of pago_vale_linea)
    Public Property lstPagoValeLinea As List(Of pago_vale_linea)
        Get
            Return Navegacion.Hijos(_lstPagoValeLinea, "pago_vale_id", id)
        End Get
        Set(value As List(Of pago_vale_linea))
            _lstPagoValeLinea = value
        End Set
    End Property

End Class
