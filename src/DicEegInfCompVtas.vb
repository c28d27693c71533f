''' <summary>
''' Holds four values that identify a voucher: its date, type, PtoVta and number. Each sits in a
''' private field behind a read/write property that stores the value unchanged, with no checks.
''' </summary>
Public Class DicEegInfCompVtas

    ''' <summary>
    ''' Until it is set, this field holds the Date default, Date.MinValue.
    ''' </summary>
    Private _FechaComprobante As Date

    ''' <summary>
    ''' The Integer fields start at zero, so an unset value looks the same as one set to 0.
    ''' </summary>
    Private _TipoComprobante As Integer

    Private _PtoVta As Integer

    Private _Numero As Integer

    Public Property FechaComprobante As Date
        Get
            Return _FechaComprobante
        End Get
        Set(value As Date)
            _FechaComprobante = value
        End Set
    End Property

    Public Property TipoComprobante As Integer
        Get
            Return _TipoComprobante
        End Get
        Set(value As Integer)
            _TipoComprobante = value
        End Set
    End Property


    Public Property PtoVta As Integer
        Get
            Return _PtoVta
        End Get
        Set(value As Integer)
            _PtoVta = value
        End Set
    End Property


    Public Property Numero As Integer
        Get
            Return _Numero
        End Get
        Set(value As Integer)
            _Numero = value
        End Set
    End Property


End Class
