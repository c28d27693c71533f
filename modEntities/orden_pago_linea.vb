''' <summary>A line of a payment order: a debt (journal entry) it cancels, with the amount taken.</summary>
Public Class orden_pago_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property orden_pago_id As Integer
    Public Property descripcion As String = ""
    Public Property importe As Decimal
    Public Property factura_id As Integer
    Public Property libro_diario_id As Integer

    Private _adicionales As New AdicionalesFila
    ''' <summary>The extra values set with setAdicional (data of the entry it cancels), as stored in the row.</summary>
    Public Property adicional As String
        Get
            Return _adicionales.Texto
        End Get
        Set(value As String)
            _adicionales = AdicionalesFila.Leer(value)
        End Set
    End Property

    Public Sub setAdicional(nombre As String, valor As Object)
        _adicionales.Poner(nombre, valor)
    End Sub

    ''' <summary>The currency of the entry the line cancels.</summary>
    Public ReadOnly Property vMonedaId As Integer
        Get
            Return _adicionales.Entero("moneda_id")
        End Get
    End Property

    Private _Orden_pago As orden_pago
    Public Property Orden_pago As orden_pago
        Get
            If _Orden_pago Is Nothing Then
                _Orden_pago = New orden_pago
                If orden_pago_id > 0 Then _Orden_pago.FillByorden_pago(orden_pago_id, Nothing)
            End If
            Return _Orden_pago
        End Get
        Set(value As orden_pago)
            _Orden_pago = value
        End Set
    End Property

    Private _libro_diario As modEntities.libro_diario
    Private _libro_diario_k As Integer
    Public Property libro_diario As modEntities.libro_diario
        Get
            Return Navegacion.Uno(_libro_diario, _libro_diario_k, libro_diario_id)
        End Get
        Set(value As modEntities.libro_diario)
            _libro_diario = value : _libro_diario_k = -1
        End Set
    End Property

    ''' <summary>
    ''' The journal entry the line cancels, rebuilt from the line: its data kept as extra values,
    ''' the line's amount as haber (also the amount taken) and the line's id; a new entry (id 0).
    ''' </summary>
    Public Function crearLibroDiario() As modEntities.libro_diario
        Dim ld As New modEntities.libro_diario(_adicionales.Entero("cuenta_id"), 0, importe, _adicionales.Logico("conciliado"), _adicionales.Fecha("vencimiento"),
                                               _adicionales.Entero("proceso_id"), 0, _adicionales.Entero("moneda_id"), True, _adicionales.Valor("comprobante"),
                                               _adicionales.Entero("cuota"), _adicionales.Entero("cuotas"))
        ld.sucursal_id = _adicionales.Entero("sucursal_id")
        If _adicionales.Entero(modEntities.libro_diario.vNombreAdicPagoProvID) <> 0 Then ld.setAdicional(modEntities.libro_diario.vNombreAdicPagoProvID, _adicionales.Entero(modEntities.libro_diario.vNombreAdicPagoProvID))
        ld.lineaid = id
        ld.vImporteModificado = importe
        ld.vComprobante = descripcion
        Return ld
    End Function

    Public Shared Function FillListByOrden_pago(orden_pago_id As Integer, conn As MySqlConnection) As List(Of orden_pago_linea)
        Return Listar(Of orden_pago_linea)("SELECT * FROM orden_pago_linea WHERE orden_pago_id = @op ORDER BY id", conn, "@op", orden_pago_id)
    End Function

    Public Shared Function FillListByOrdenPagoIds(orden_pago_ids As List(Of Integer), conn As MySqlConnection) As List(Of orden_pago_linea)
        If orden_pago_ids Is Nothing OrElse orden_pago_ids.Count = 0 Then Return New List(Of orden_pago_linea)
        Dim pars As New List(Of Object)
        Return Listar(Of orden_pago_linea)("SELECT * FROM orden_pago_linea WHERE orden_pago_id IN (" & modEntities.libro_diario.ListaParametros("@p", orden_pago_ids, pars) & ") ORDER BY id", conn, pars.ToArray)
    End Function

End Class
