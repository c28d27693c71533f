' FrmRegistracionProv_2015: the colour panels, the adaptation to a conciliated/test voucher,
' filling the controls from the invoice, accept and cancel.
Imports modEntities

Partial Public Class FrmRegistracionProv_2015

    ''' <summary>
    ''' Green = conciliated voucher, red = test voucher, blue = conciliated voucher that posts no
    ''' real accounting (azul). The chosen panel is framed and the header takes its colour.
    ''' </summary>
    Private Sub pnlColor_Click(sender As Object, e As EventArgs) Handles pnlAzul.Click, pnlRojo.Click, pnlVerde.Click
        Dim pnl As Panel = CType(sender, Panel)
        If Not pnl.Enabled Then Return
        azul = pnl Is pnlAzul
        Cls.Factura.conciliado = pnl IsNot pnlRojo
        Cls.Factura.v_real = Not azul
        For Each p In {pnlVerde, pnlAzul, pnlRojo}
            p.BorderStyle = If(p Is pnl, BorderStyle.Fixed3D, BorderStyle.None)
        Next
        gbxComprobante.BackColor = pnl.BackColor
        If azul Then chkSinDeuda.Checked = True
        AdecuarFacturaConciliado()
    End Sub

    ''' <summary>
    ''' A conciliated voucher picks its type from the AFIP voucher list for the supplier and the
    ''' company and carries VAT; a test voucher uses the test types and no VAT.
    ''' </summary>
    Private Sub AdecuarFacturaConciliado()
        Dim tipoActual = Cls.Factura.tipo
        If Cls.Factura.conciliado Then
            Dim lstTipo = factura.getTipoDeFactura(Cls.Proveedor.condicioniva, ClsVariablesSesion.Instancia.Empresa.condicion_iva, False, False, False, True, False)
            With cbxTipo
                .DataSource = afip_tablas.GetListaComprobantesCompra(Cls.Factura.tipo_factura, lstTipo)
                .ValueMember = "codigo"
                .DisplayMember = "descripcion"
            End With
            If tipoActual <> "" Then cbxTipo.SelectedItem = afip_tablas.GetComprobanteCompra(Cls.Factura)
        Else
            cbxTipo.DataSource = ClsEnumerados.Instancia.lst_FacturaTipoCompraPrueba
            If tipoActual <> "" Then cbxTipo.Text = tipoActual
        End If
        cbxIva.Enabled = Cls.Factura.conciliado
        cbxIvaConcepto.Enabled = Cls.Factura.conciliado
        cbxIvaGasto.Enabled = Cls.Factura.conciliado
        chkExcluirIva.Enabled = Cls.Factura.conciliado
    End Sub

    ''' <summary>Header, lines, extras and taxes of Cls.Factura into the controls.</summary>
    Private Sub CargarFactura()
        With Cls.Factura
            gbxComprobante.Text = .v_TipoComprobante
            If .nro_factura.Contains("-") Then
                txtComprobante1.Text = .nro_factura.Split("-"c)(0)
                txtComprobante2.Text = .nro_factura.Split("-"c)(1)
            End If
            If .id > 0 OrElse .fecha <> Date.MinValue Then
                If .fecha >= dtpFecha.MinDate Then dtpFecha.Value = .fecha
            End If
            chkVencimiento.Checked = .vencimiento <> CDate("1900-01-01 00:00:00")
            If chkVencimiento.Checked AndAlso .vencimiento >= dtpVencimiento.MinDate Then dtpVencimiento.Value = .vencimiento
            dtpVencimiento.Enabled = chkVencimiento.Checked
            txtObservaciones.Text = .observacion
            bgsLineas.DataSource = Cls.FacturaLineasSource(dgvLineas)
            Cls.AgragarFilaTotales(dgvLineas)
            dgvLineas_DataBindingComplete(dgvLineas, Nothing) ' Mono raises none when the source's list changes
            bgsFacturaExtra.DataSource = .lst_FacturaExtra.FindAll(Function(x) x.EstadoFila <> "D")
            bgsFacturaImpueso.DataSource = .lst_FacturaImpuesto.FindAll(Function(x) x.EstadoFila <> "D")
        End With
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ErrorProvider1.Clear()
        If Not ValidateChildren() Then Return
        With Cls.Factura
            .nro_factura = txtComprobante1.Text.Trim & "-" & txtComprobante2.Text.Trim
            .fecha = dtpFecha.Value.Date
            .vencimiento = If(chkVencimiento.Checked, dtpVencimiento.Value.Date, CDate("1900-01-01 00:00:00"))
            .observacion = txtObservaciones.Text
            If .conciliado AndAlso TypeOf cbxTipo.SelectedItem Is afip_tablas Then
                .tipo = CType(cbxTipo.SelectedItem, afip_tablas).getAdicional("TIPO")
            Else
                .tipo = cbxTipo.Text
            End If
        End With
        If txtComprobante1.Text.Trim = "" OrElse txtComprobante2.Text.Trim = "" Then
            ErrorProvider1.SetError(txtComprobante2, "Ingrese el número de comprobante")
            Return
        End If
        If Not Cls.Factura.lst_FacturaLinea.Exists(Function(fl) fl.EstadoFila <> "D") Then
            ErrorProvider1.SetError(dgvLineas, "Ingrese al menos una línea")
            Return
        End If
        If Not Cls.NroFacturaValido() Then
            ErrorProvider1.SetError(txtComprobante2, "El comprobante ya está registrado para este proveedor")
            Return
        End If
        ' Without persistir the caller saves the voucher it handed over.
        If Not guardar Then
            DialogResult = DialogResult.OK
            Close()
            Return
        End If
        ' A credit note stores its amounts negative, as PersistirNotaCredDeb does with its extras
        ' and taxes.
        If Cls.Factura.tipo_factura = "NC COMPRA" Then
            For Each fl In Cls.Factura.lst_FacturaLinea.FindAll(Function(x) x.EstadoFila <> "D")
                If fl.precio > 0 Then fl.precio = -fl.precio
                For Each flp In fl.lst_Factura_Linea_Precio
                    If flp.importe > 0 Then flp.importe = -flp.importe
                Next
            Next
        End If
        ' Lines entered with only a price entry take their price and currency from it.
        Cls.AdecuarPreciosDeLineas()
        Cls.IniciarTrn()
        Try
            If Cls.Factura.tipo_factura = "NC COMPRA" OrElse Cls.Factura.tipo_factura = "ND COMPRA" Then
                Cls.PersistirNotaCredDeb(azul, chkExcluirIva.Checked)
            Else
                Cls.PersistirFacturaCompra(azul, If(gbxFormaPago.Visible, CType(cbxFormaPago.SelectedItem, forma_pago), Nothing), chkExcluirIva.Checked)
            End If
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("No se pudo registrar el comprobante: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>F10 accepts, Escape cancels.</summary>
    Private Sub FrmRegistracionProv_2015_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 Then
            btnAceptar_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            btnCancelar_Click(Nothing, Nothing)
        End If
    End Sub

End Class
