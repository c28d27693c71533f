''' <summary>A movement of a cheque (received, paid out, deposited...), with what it was part of.</summary>
Public Class cheque_movimiento
    Inherits EntidadBase

    Public Property id As Integer
    Public Property cheque_id As Integer
    ''' <summary>
    ''' Its state's tipo decides cheque.vEnCartera: the cheque counts as held only when the latest
    ''' movement's state is INGRESO.
    ''' </summary>
    Public Property movimiento_estado_id As Integer
    ''' <summary>
    ''' Together with id, this orders the movements for cheque.vUltimoMovimiento and for the branch
    ''' filter of cheque.FillListByNro: the latest fechahora wins, and id breaks ties between
    ''' movements at the same instant.
    ''' </summary>
    Public Property fechahora As Date
    ''' <summary>
    ''' The branch that cheque.FillListByNro compares when it filters on where the latest movement
    ''' happened.
    ''' </summary>
    Public Property sucursal_id As Integer
    Public Property entidad_id As Integer
    Public Property pago_prov_id As Integer
    Public Property pago_id As Integer
    Public Property libro_diario_id As Integer
    Public Property factura_linea_id As Integer
    Public Property caja_operacion_id As Integer

    Private _Cheque As cheque
    Private _Cheque_k As Integer
    ''' <summary>
    ''' Each navigation property here passes its cache, its key field and its id to Navegacion.Uno.
    ''' Assigning one stores the object and sets the key field to -1.
    ''' </summary>
    Public Property Cheque As cheque
        Get
            Return Navegacion.Uno(_Cheque, _Cheque_k, cheque_id)
        End Get
        Set(value As cheque)
            _Cheque = value : _Cheque_k = -1
        End Set
    End Property

    Private _LibroDiario As libro_diario
    Private _LibroDiario_k As Integer
    Public Property LibroDiario As libro_diario
        Get
            Return Navegacion.Uno(_LibroDiario, _LibroDiario_k, libro_diario_id)
        End Get
        Set(value As libro_diario)
            ' A Nothing value only clears the cached entry and sets no back-link.
            _LibroDiario = value : _LibroDiario_k = -1
            ' The entry posted for this movement knows its movement too.
            If value IsNot Nothing Then value.ChequeMovimiento = Me
        End Set
    End Property

    Private _Movimiento_estado As movimiento_estado
    Private _Movimiento_estado_k As Integer
    Public Property Movimiento_estado As movimiento_estado
        Get
            Return Navegacion.Uno(_Movimiento_estado, _Movimiento_estado_k, movimiento_estado_id)
        End Get
        Set(value As movimiento_estado)
            _Movimiento_estado = value : _Movimiento_estado_k = -1
        End Set
    End Property

    Private _Factura_linea As factura_linea
    Private _Factura_linea_k As Integer
    Public Property Factura_linea As factura_linea
        Get
            Return Navegacion.Uno(_Factura_linea, _Factura_linea_k, factura_linea_id)
        End Get
        Set(value As factura_linea)
            _Factura_linea = value : _Factura_linea_k = -1
        End Set
    End Property

End Class
