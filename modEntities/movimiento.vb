''' <summary>A stock movement of an item (producto_stk) in a warehouse: its state, when, by whom and by which voucher.</summary>
Public Class movimiento
    Inherits EntidadBase

    Public Property id As Integer
    Public Property fechahora As Date
    Public Property estado As String
    Public Property movimiento_estado_id As Integer
    Public Property producto_stk_id As Integer
    Public Property deposito_id As Integer
    Public Property usuario_id As Integer
    Public Property sucursal_id As Integer
    Public Property factura_id As Integer
    Public Property remito_id As Integer
    Public Property observaciones As String

    Private _Producto_stk As producto_stk
    Public Property Producto_stk As producto_stk
        Get
            Return Adic.Relacion(_Producto_stk, producto_stk_id)
        End Get
        Set(value As producto_stk)
            _Producto_stk = value
        End Set
    End Property

    Private _Movimiento_estado As movimiento_estado
    Public Property Movimiento_estado As movimiento_estado
        Get
            Return Adic.Relacion(_Movimiento_estado, movimiento_estado_id)
        End Get
        Set(value As movimiento_estado)
            _Movimiento_estado = value
        End Set
    End Property

    ''' <summary>The effect of the movement's state (INGRESO, EGRESO, NEUTRO).</summary>
    Public ReadOnly Property v_EstadoEfecto As String
        Get
            Return If(Movimiento_estado.efecto, "")
        End Get
    End Property

    ''' <summary>
    ''' Moves fechahora on one second at a time while the item already has a movement at that time,
    ''' so that its movements keep a strict order.
    ''' </summary>
    Public Sub IncrementarSegundos(conn As MySqlConnection, trn As MySqlTransaction)
        If fechahora = Date.MinValue Then fechahora = ClsMain.FechaHora
        Do While Escalar("SELECT 1 FROM movimiento WHERE producto_stk_id = @p AND fechahora = @f AND id <> @id LIMIT 1", conn, trn,
                         "@p", producto_stk_id, "@f", fechahora, "@id", id) IsNot Nothing
            fechahora = fechahora.AddSeconds(1)
        Loop
    End Sub

    ''' <summary>The movements of the delivery notes given.</summary>
    Public Shared Function FillListByRremitoIds(ids As List(Of Integer)) As List(Of movimiento)
        Dim pars As New List(Of Object)
        Return Listar(Of movimiento)("SELECT * FROM movimiento WHERE remito_id " & EnIds(ids, pars) & " ORDER BY fechahora, id", Nothing, pars.ToArray)
    End Function

End Class
