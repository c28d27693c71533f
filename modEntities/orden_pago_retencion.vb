''' <summary>A withholding made on a payment order.</summary>
Public Class orden_pago_retencion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property orden_pago_id As Integer
    Public Property retencion_id As Integer
    Public Property proceso_id As Integer
    Public Property fecha As Date
    Public Property importe_retenido As Decimal

    ''' <summary>The certificate of the withholding: its own number.</summary>
    Public ReadOnly Property v_RetencionComprobante As String
        Get
            ' The certificate number is the id padded to eight digits: id 123 gives "RET
            ' 00000123", and an unsaved withholding (id 0) gives "RET 00000000".
            Return "RET " & id.ToString("00000000")
        End Get
    End Property

    Private _Retencion As retencion
    Private _Retencion_k As Integer
    Public Property Retencion As retencion
        Get
            Return Navegacion.Uno(_Retencion, _Retencion_k, retencion_id)
        End Get
        Set(value As retencion)
            ' Setting the withholding stores the object and puts -1 in the key field, which the
            ' getter hands to Navegacion.Uno together with retencion_id.
            _Retencion = value : _Retencion_k = -1
        End Set
    End Property

    Private _Proceso As proceso
    Private _Proceso_k As Integer
    Public Property Proceso As proceso
        Get
            Return Navegacion.Uno(_Proceso, _Proceso_k, proceso_id)
        End Get
        Set(value As proceso)
            _Proceso = value : _Proceso_k = -1
        End Set
    End Property

    Private _lst_PagoProvProceso As List(Of pago_prov_proceso)
    ''' <summary>The allocations of this withholding to the debts of its order.</summary>
    Public Property lst_PagoProvProceso As List(Of pago_prov_proceso)
        Get
            ' The list is read once and cached, so changing orden_pago_id or retencion_id later
            ' does not reload it until the property is set to Nothing.
            If _lst_PagoProvProceso Is Nothing Then
                If orden_pago_id > 0 AndAlso retencion_id > 0 Then
                    ' Only allocations with no pago_prov_id (NULL or 0) are kept, in id order. The
                    ' query is given no connection (Nothing).
                    _lst_PagoProvProceso = Listar(Of pago_prov_proceso)(
                        "SELECT * FROM pago_prov_proceso WHERE orden_pago_id = @op AND retencion_id = @ret AND IFNULL(pago_prov_id, 0) = 0 ORDER BY id",
                        Nothing, "@op", orden_pago_id, "@ret", retencion_id)
                Else
                    ' While either id is still 0, an empty list is cached, and it stays cached
                    ' even after the ids are filled in.
                    _lst_PagoProvProceso = New List(Of pago_prov_proceso)
                End If
            End If
            Return _lst_PagoProvProceso
        End Get
        Set(value As List(Of pago_prov_proceso))
            _lst_PagoProvProceso = value
        End Set
    End Property

    Public Shared Function FillListByOrden_pago(orden_pago_id As Integer, conn As MySqlConnection) As List(Of orden_pago_retencion)
        Return Listar(Of orden_pago_retencion)("SELECT * FROM orden_pago_retencion WHERE orden_pago_id = @op ORDER BY id", conn, "@op", orden_pago_id)
    End Function

End Class
