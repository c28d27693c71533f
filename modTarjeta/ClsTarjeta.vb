''' <summary>The card batch (lote) of a payment by card: saved once, shared by the payments of the same batch.</summary>
Public Class ClsLote
    Inherits ClsMain

    Public Property Lote As lote

    ''' <summary>
    ''' Saves the batch: an unsaved one takes the id of the stored batch with the same number and
    ''' posnet when there is one, otherwise it is inserted.
    ''' </summary>
    Public Sub PersistirLote(conn As MySqlConnection, trn As MySqlTransaction)
        If Lote Is Nothing Then Return
        If Lote.id = 0 Then
            Dim id = EntidadBase.Escalar("SELECT id FROM lote WHERE nro_lote = @n AND posnet_id = @p ORDER BY id DESC LIMIT 1",
                                         conn, trn, "@n", Lote.nro_lote, "@p", Lote.posnet_id)
            If id IsNot Nothing AndAlso Not IsDBNull(id) Then
                Lote.id = CInt(id)
                Return
            End If
        End If
        Lote.InsertUpdate(conn, trn)
    End Sub
End Class

''' <summary>The card calculations of the session: what the card company takes from a coupon.</summary>
Public Class ClsCalculos

    Private ReadOnly _sesion As ClsVariablesSesion

    Public Sub New(sesion As ClsVariablesSesion)
        _sesion = If(sesion, ClsVariablesSesion.Instancia)
    End Sub

    ''' <summary>
    ''' Fills the coupon's charges (lst_TarjetaCuponGastos): for each perception the card company
    ''' applies (tarjeta_percepcion with a rate), the coupon's amount by that rate. Returns a
    ''' message when the charges cannot be worked out, "" otherwise.
    ''' </summary>
    Public Function CalcularGastosCupon(pagoTarjeta As pago_tarjeta) As String
        If pagoTarjeta Is Nothing Then Return ""
        Dim conn = _sesion.getConn()
        Dim trn = _sesion.getTrn()
        Dim importe = EntidadBase.Escalar("SELECT importe FROM pago WHERE id = @id", conn, trn, "@id", pagoTarjeta.pago_id)
        If importe Is Nothing OrElse IsDBNull(importe) Then Return "No se encontró el pago del cupón (lote " & pagoTarjeta.lote & "): no se calcularon sus gastos."
        Dim percepciones = EntidadBase.ListarTrn(Of tarjeta_percepcion)("SELECT * FROM tarjeta_percepcion WHERE alicuota <> 0 ORDER BY id", conn, trn)
        Dim gastos As New List(Of tarjeta_cupon_gastos)
        For Each tp In percepciones
            gastos.Add(New tarjeta_cupon_gastos With {
                .pago_tarjeta_id = pagoTarjeta.id,
                .tarjeta_percepcion_id = tp.id,
                .Tarjeta_Percepcion = tp,
                .importe = Math.Round(CDec(importe) * tp.alicuota / 100D, 2)})
        Next
        pagoTarjeta.lst_TarjetaCuponGastos = gastos
        Return ""
    End Function
End Class
