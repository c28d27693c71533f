''' <summary>Remito jobs of the stock module that modCompras uses: annul a remito and print it.</summary>
Public Class ClsRemito
    Inherits ClsMain

    Private _Remito As remito
    Public Property Remito As remito
        Get
            If _Remito Is Nothing Then _Remito = New remito
            Return _Remito
        End Get
        Set(value As remito)
            _Remito = value
        End Set
    End Property

    ''' <summary>
    ''' Runs <paramref name="trabajo"/> on the session transaction. When <paramref name="persistir"/>
    ''' is True the job owns the transaction (starts and commits it, rolls back on error); when
    ''' False it runs inside the caller's transaction, which the caller commits.
    ''' </summary>
    Private Sub EnTransaccion(persistir As Boolean, trabajo As Action)
        If Not persistir Then
            trabajo()
            Return
        End If
        Dim trn = IniciarTrn()
        Try
            trabajo()
            trn.Commit()
        Catch
            trn.Rollback()
            Throw
        End Try
    End Sub

    Private Sub MarcarAnulado()
        Remito.anulado = True
        Remito.Update(getConn, getTrn)
    End Sub

    ''' <summary>Annuls the remito without moving any stock (a partial remito, whose goods never moved).</summary>
    Public Sub AnularRemitoSinMovimientos()
        EnTransaccion(False, AddressOf MarcarAnulado)
    End Sub

    ''' <summary>
    ''' Annuls a remito of stock items: each item that came into a deposit (deposito_destino_id)
    ''' goes out of it again, each item that left a deposit (deposito_origen_id) comes back to it.
    ''' </summary>
    Public Sub AnularRemitoStock(persistir As Boolean)
        EnTransaccion(persistir, Sub()
                                     For Each rl In Remito.lst_RemitoLinea.Where(Function(x) x.producto_stk_id > 0)
                                         MoverStockAnulacion(rl)
                                     Next
                                     MarcarAnulado()
                                 End Sub)
    End Sub

    ''' <summary>The stock movement that undoes one stock-item line of the remito.</summary>
    Friend Sub MoverStockAnulacion(rl As remito_linea)
        Dim m As New movimiento
        m.fechahora = FechaHora()
        m.producto_stk_id = rl.producto_stk_id
        m.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
        m.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
        m.remito_id = Remito.id
        If rl.deposito_destino_id > 0 Then
            m.estado = "EGRESO"
            m.movimiento_estado_id = movimiento_estado.getIdEstado("ANULADO", "EGRESO")
            m.deposito_id = rl.deposito_destino_id
        ElseIf rl.deposito_origen_id > 0 Then
            m.estado = "INGRESO"
            m.movimiento_estado_id = movimiento_estado.getIdEstado("RE-ANULADO", "INGRESO")
            m.deposito_id = rl.deposito_origen_id
        Else
            Return
        End If
        m.observaciones = "Anulación del remito " & Remito.num_remito
        m.IncrementarSegundos(getConn, getTrn)
        m.Insert(getConn, getTrn)
    End Sub

    ''' <summary>
    ''' Annuls a remito of products counted by quantity. When <paramref name="moverStock"/> is True
    ''' the quantities are given back: the destination deposit loses what it received and the
    ''' origin deposit gets back what it sent (producto_cantidad).
    ''' </summary>
    Public Sub AnularRemitoCantidad(persistir As Boolean, moverStock As Boolean)
        EnTransaccion(persistir, Sub()
                                     If moverStock Then
                                         For Each rl In Remito.lst_RemitoLinea.Where(Function(x) x.producto_stk_id = 0 AndAlso x.producto_id > 0)
                                             MoverCantidadAnulacion(rl)
                                         Next
                                     End If
                                     MarcarAnulado()
                                 End Sub)
    End Sub

    ''' <summary>Gives back one quantity line of the remito.</summary>
    Friend Sub MoverCantidadAnulacion(rl As remito_linea)
        If rl.deposito_destino_id > 0 Then SumarCantidad(rl.producto_id, rl.deposito_destino_id, -rl.cantidad)
        If rl.deposito_origen_id > 0 Then SumarCantidad(rl.producto_id, rl.deposito_origen_id, rl.cantidad)
    End Sub

    ''' <summary>Adds <paramref name="cantidad"/> (negative: takes it) to the product's quantity in the deposit.</summary>
    Private Sub SumarCantidad(productoId As Integer, depositoId As Integer, cantidad As Decimal)
        Dim pc As New producto_cantidad
        If pc.CargarDonde("producto_id = @p AND deposito_id = @d", getConn, getTrn, "@p", productoId, "@d", depositoId) Then
            pc.cantidad += cantidad
            pc.Update(getConn, getTrn)
        Else
            pc.producto_id = productoId
            pc.deposito_id = depositoId
            Dim suc = EntidadBase.Escalar("SELECT s.sucursal_id FROM deposito d JOIN sector s ON s.id = d.sector_id WHERE d.id = @d", getConn, getTrn, "@d", depositoId)
            pc.sucursal_id = If(suc Is Nothing, ClsVariablesSesion.Instancia.Sucursal.id, CInt(suc))
            pc.cantidad = cantidad
            pc.Insert(getConn, getTrn)
        End If
    End Sub

    ''' <summary>Prints the remito as <paramref name="tipo"/> (the printed form is the stock module's: a stand-in view).</summary>
    Public Sub ImprimirRemito(enviarPorMail As Boolean, tipo As String)
        Dim frm As New FrmImprimirRemito(Remito, tipo, enviarPorMail)
        frm.Show()
    End Sub

End Class
