' Builds the supplier payments for one payment order and hands them back to the caller in Tag as a
' List of pago_prov. The selected payment method decides the layout: a cheque group with a grid, a
' deposit or transfer group, and a cash-notes link. Cheque methods gather several records in
' Cls.lst_PagoProv through the add, modify, remove and search buttons. Other methods fill the
' single Cls.PagoProv and, on accept, replace the list with it. Load must run first: it fetches
' the order's payments and binds every combo, then loads the record being edited when its
' forma_pago_id is positive.
Imports System.ComponentModel
Imports modEntities
Imports modFunciones
Imports modTesoreria
Imports modReportes
Imports modEstilos
Imports modRecursos.My.Resources

Public Class DlgPagoProveedor
    ''' <summary>
    ''' State shared by every handler: the order, its supplier, the record currently being edited
    ''' (PagoProv) and the list returned in Tag (lst_PagoProv).
    ''' </summary>
    Private Cls As New ClsPagosProveedores
    Dim actualizar As Boolean = True
    ''' <summary>
    ''' Feeds the cheque grid. It points at lst_PagoProv itself, or, while an existing cheque
    ''' payment is edited, at a filtered copy that RefrescarGrilla rebuilds.
    ''' </summary>
    Dim bgsPagoProv As New BindingSource
    ''' <summary>
    ''' True from btnModificarCheque until the next add or cancel. It makes btnAgregarCheque update
    ''' the selected record and mark it "U" instead of appending a new one.
    ''' </summary>
    Dim modificandoCheque As Boolean = False
    ''' <summary>
    ''' Id of the cheque payment method of the record being edited. Zero means the grid shows the
    ''' whole list unfiltered.
    ''' </summary>
    Dim formaPagoEditada As Integer = 0

    ''' <summary>
    ''' Links the record to the order and copies the order's supplier, whose entity accounts Load
    ''' offers as transfer destinations.
    ''' </summary>
    Public Sub New(ordenPago As orden_pago, Optional pagoProv As pago_prov = Nothing)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.OrdenPago = ordenPago
        Cls.PagoProv = pagoProv
        Cls.PagoProv.Orden_pago = ordenPago
        Cls.Proveedor = ordenPago.Proveedor

    End Sub

    ''' <summary>
    ''' Same as the other constructor, but it first replaces the shared session instance, which Load
    ''' reads for the style, the branch users and the company.
    ''' </summary>
    Public Sub New(clsVarSes As ClsVariablesSesion, ordenPago As orden_pago, Optional pagoProv As pago_prov = Nothing)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ClsVariablesSesion.Instancia = clsVarSes
        Cls.OrdenPago = ordenPago
        Cls.PagoProv = pagoProv
        Cls.PagoProv.Orden_pago = ordenPago
        Cls.Proveedor = ordenPago.Proveedor
    End Sub
    Private Sub DlgPagoProveedor_Load(sender As Object, e As EventArgs) Handles Me.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        ' With auto-generation off, the grid shows only the designer's columns.
        dgvPagoProvCheques.AutoGenerateColumns = False

        ' Called before the binding below, so the grid starts with whatever getPagosOrden leaves
        ' in lst_PagoProv.
        Cls.getPagosOrden()
        ' The source gets its list before the grid gets the source: Mono binds the designer
        ' columns to the properties it sees when the grid's DataSource is set, and never again.
        bgsPagoProv.DataSource = Cls.lst_PagoProv
        dgvPagoProvCheques.DataSource = bgsPagoProv

        With cbxFormaPago
            .DisplayMember = "nombre"
            .ValueMember = "id"
            .DataSource = Cls.FormasdePagoProv()
        End With

        With cbxUsuario
            .DisplayMember = "AyN"
            .ValueMember = "id"
            ' Offers the users of the session's branch, shown by AyN and keyed by id.
            .DataSource = ClsVariablesSesion.Instancia.Sucursal.lst_UsuarioSucursal.Select(Function(us) us.Usuario).ToList
        End With

        With cbxCuenta
            .DisplayMember = "v_Descripcion"
            .ValueMember = "id"
            ' Starts with all of the company's accounts. The own-cheque methods later narrow this
            ' list to the method's currency.
            .DataSource = ClsEnumerados.Instancia.lst_banco_sucursal_cuenta.Where(Function(c) c.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
        End With

        With cbxCuentaOrigen
            .DisplayMember = "v_DescripcionLarga"
            .ValueMember = "id"
            ' Origin accounts are the company's accounts whose baja equals the fixed date literal.
            ' The list is used only when a transfer enables this combo.
            .DataSource = ClsEnumerados.Instancia.lst_banco_sucursal_cuenta.Where(Function(b) b.baja = Date.Parse("1900-01-01") And b.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
        End With

        With cbxCuentaDestino
            .DisplayMember = "v_banco_cbu"
            .ValueMember = "id"
            ' Destinations are the supplier entity's own accounts. Select(...).ToList gives the
            ' combo a separate list object.
            .DataSource = Cls.Proveedor.Entidad.lstEntidadCuenta.Select(Function(c) c).ToList
        End With

        ' Default timestamp for a new deposit or transfer. CargarPagoProv overwrites it with the
        ' stored value.
        dtpFechahoraProvCuenta.Value = FechaHora

        ' A forma_pago_id of 0 is treated as a new payment, so the controls keep their defaults.
        If Cls.PagoProv.forma_pago_id > 0 Then
            CargarPagoProv()
        End If

        actualizar = True
    End Sub
    ''' <summary>
    ''' Copies a saved record into the controls. Setting cbxFormaPago.SelectedValue first fires
    ''' SeleccionarFormaPago, which lays out the groups before the remaining fields are filled.
    ''' </summary>
    Private Sub CargarPagoProv()
        With Cls.PagoProv
            Me.cbxFormaPago.SelectedValue = .forma_pago_id
            Cls.Moneda = .ApagarMoneda
            Me.txtImporte.Text = .importe
            Me.chkDeposito.Checked = .deposito

            If .Forma_pago.tipo.Contains("CHEQUE") Then
                formaPagoEditada = .forma_pago_id
                ' FindAll returns a new list, so records added later go to lst_PagoProv.
                ' RefrescarGrilla then re-filters by formaPagoEditada to keep the grid in step.
                bgsPagoProv.DataSource = Cls.lst_PagoProv.FindAll(Function(x) x.forma_pago_id = formaPagoEditada)
                bgsPagoProv.ResetBindings(False)

                ' The panel holds the own-cheque entry fields. Its VisibleChanged handler moves
                ' the grid and toggles the modify and search buttons.
                If .Forma_pago.tipo = "CHEQUE PROPIO" OrElse .Forma_pago.tipo = "E-CHEQ CHEQUE PROPIO" Then
                    pnlChequePropio.Visible = True
                Else
                    pnlChequePropio.Visible = False
                End If
            End If


            ' A positive entidad_cuenta_id is taken as the record carrying deposit or transfer
            ' data. The origin combo is set only when a stored origin id is positive.
            If .Pago_prov_cuenta.entidad_cuenta_id > 0 Then
                Me.txtNroReferencia.Text = .Pago_prov_cuenta.nro_referencia
                Me.dtpFechahoraProvCuenta.Value = .Pago_prov_cuenta.fechahora
                Me.cbxUsuario.SelectedValue = .Pago_prov_cuenta.usuario_id
                If .Pago_prov_cuenta.banco_sucursal_cuenta_id > 0 Then Me.cbxCuentaOrigen.SelectedValue = .Pago_prov_cuenta.banco_sucursal_cuenta_id
                Me.cbxCuentaDestino.SelectedValue = .Pago_prov_cuenta.entidad_cuenta_id
            End If
        End With
    End Sub

    ''' <summary>
    ''' Shows the chosen groups and sizes the form from MinimumSize. With both groups shown, the
    ''' account group sits 10 px below the cheque group, and the height is MinimumSize plus both
    ''' heights plus 15. With exactly one group shown, the account group takes the cheque group's
    ''' Top, and the height adds only that group's height and top margin. With neither shown, the
    ''' form drops to MinimumSize.
    ''' </summary>
    Private Sub Activar(mostrarCheque As Boolean, mostrarProvCuenta As Boolean, mostrarCheckDeposito As Boolean)
        GBCheque.Visible = mostrarCheque
        GBProveedorCuenta.Visible = mostrarProvCuenta
        Me.chkDeposito.Visible = mostrarCheckDeposito
        If mostrarCheque And mostrarProvCuenta Then
            GBProveedorCuenta.Top = GBCheque.Top + GBCheque.Height + 10
            Me.Height = Me.MinimumSize.Height + GBCheque.Height + GBProveedorCuenta.Height + 15
        ElseIf mostrarCheque Xor mostrarProvCuenta Then
            Me.Height = Me.MinimumSize.Height + IIf(mostrarCheque, GBCheque.Height + GBCheque.Margin.Top, GBProveedorCuenta.Height + GBProveedorCuenta.Margin.Top)
            GBProveedorCuenta.Top = GBCheque.Top

        Else
            Me.Height = Me.MinimumSize.Height
        End If
    End Sub
    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporte.KeyPress
        e.KeyChar = contDecimal(sender, e.KeyChar, False, 2)
    End Sub

    ''' <summary>
    ''' The method combo drives the whole layout. The deposit labels and the disabled origin account
    ''' are reset first, and only the TRANSFERENCIA case changes them below.
    ''' </summary>
    Private Sub SeleccionarFormaPago(sender As Object, e As EventArgs) Handles cbxFormaPago.SelectedIndexChanged
        Dim fp As forma_pago = Me.cbxFormaPago.SelectedItem
        Cls.PagoProv.Forma_pago = Me.cbxFormaPago.SelectedItem
        ' The deposit box is offered only for EFECTIVO or for any tipo containing CHEQUE.
        Me.chkDeposito.Visible = fp.tipo.ToUpper = "EFECTIVO" Or fp.tipo.ToUpper.Contains("CHEQUE")
        Me.GBProveedorCuenta.Text = "Depósito"
        Me.cbxCuentaOrigen.Enabled = False
        Me.lblRealizadoPor.Text = "Realizado por:"

        Select Case fp.tipo.ToUpper
            Case "CHEQUE PROPIO"
                ' Own cheques are typed in the panel. The cheque group is always shown, and the
                ' deposit group follows the checkbox.
                Activar(True, Me.chkDeposito.Checked, True)

                Me.txtImporte.Enabled = True
                Me.btnBuscarCheques.Visible = False
                pnlChequePropio.Visible = True

                ' Narrows the accounts to the method's currency and the company. Replacing the
                ' DataSource fires cbxCuenta_SelectedIndexChanged, which suggests the next cheque
                ' number.
                Me.cbxCuenta.DataSource = (From cb In ClsEnumerados.Instancia.lst_CuentasBancarias
                                          Where cb.moneda_id = fp.moneda_id And cb.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
                Me.dtpEmision.Value = FechaHoy
                Me.dtpVencimiento.Value = FechaHoy
            ' Same layout as CHEQUE PROPIO. btnAgregarCheque tells the two apart through the
            ' e_cheq flag.
            Case "E-CHEQ CHEQUE PROPIO"
                Activar(True, Me.chkDeposito.Checked, True)

                Me.txtImporte.Enabled = True
                Me.btnBuscarCheques.Visible = False
                pnlChequePropio.Visible = True

                Me.cbxCuenta.DataSource = (From cb In ClsEnumerados.Instancia.lst_CuentasBancarias
                                          Where cb.moneda_id = fp.moneda_id And cb.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
                Me.dtpEmision.Value = FechaHoy
                Me.dtpVencimiento.Value = FechaHoy
            ' Third-party cheques are picked with btnBuscarCheques, and each cheque brings its own
            ' importe, so the amount box ends up disabled. Hiding the panel makes its handler show
            ' the search button.
            Case "CHEQUE TERCERO"
                Activar(True, Me.chkDeposito.Checked, True)

                Me.txtImporte.Enabled = True
                Me.pnlChequePropio.Visible = False

                Me.txtImporte.Enabled = False
            Case "E-CHEQ CHEQUE TERCERO"
                Activar(True, Me.chkDeposito.Checked, True)

                Me.txtImporte.Enabled = True
                Me.pnlChequePropio.Visible = False

                Me.txtImporte.Enabled = False
            ' A transfer has no cheque group and always shows the account group, relabelled for
            ' transfers. This is the only case that enables the origin account, so only here does
            ' AsociarDepositoAPago store it.
            Case "TRANSFERENCIA"
                Activar(False, True, False)

                Me.txtImporte.Enabled = True
                Me.GBProveedorCuenta.Text = "Transferencia"
                Me.cbxCuentaOrigen.Enabled = True
                Me.lblRealizadoPor.Text = "Realizada por:"
            Case Else
                ' Other methods, such as cash, show the account group only while the deposit box
                ' is both offered and checked.
                Activar(False, Me.chkDeposito.Visible And Me.chkDeposito.Checked, Me.chkDeposito.Visible)
                Me.txtImporte.Enabled = True
                lklBilletes.Visible = MostrarBilletes()
        End Select

    End Sub

    ''' <summary>
    ''' Toggling the deposit box shows or hides the account group. The cheque group stays up for any
    ''' cheque tipo, and the labels go back to the deposit wording.
    ''' </summary>
    Private Sub chkDeposito_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeposito.CheckedChanged

        With (CType(Me.cbxFormaPago.SelectedItem, forma_pago))
            Activar(.tipo.ToUpper.Contains("CHEQUE"), Me.chkDeposito.Checked, True)
            Me.GBProveedorCuenta.Text = "Depósito"
            Me.cbxCuentaOrigen.Enabled = False
            Me.lblRealizadoPor.Text = "Realizado por:"
        End With
    End Sub

    ''' <summary>
    ''' Stores the method and amount on the current record first, then opens FrmBilletes to break
    ''' the cash amount into notes.
    ''' </summary>
    Private Sub lklBilletes_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklBilletes.LinkClicked
        With Cls.PagoProv
            .Forma_pago = Me.cbxFormaPago.SelectedItem
            .forma_pago_id = Me.cbxFormaPago.SelectedValue 'moneda del pago
            .importe = Me.txtImporte.Text 'importe del pago
            Dim billetes As New FrmBilletes(CType(Me.cbxFormaPago.SelectedItem, forma_pago).Moneda, Me.txtImporte.Text, Cls.PagoProv.v_lst_Billete, True, ClsVariablesSesion.Instancia, False)

            ' Only on OK does the note list in the form's Tag replace v_lst_Billete, and the
            ' mismatch error that btnAceptar may have set is cleared.
            If billetes.ShowDialog = Windows.Forms.DialogResult.OK Then
                .v_lst_Billete = billetes.Tag
                erpError.SetError(lklBilletes, Nothing)
            End If
            billetes.Dispose()

        End With

    End Sub

    ''' <summary>
    ''' Keeps the notes link and the cheque caption in step with the amount. The currency symbol and
    ''' the typed text are joined with no space, for example "Cheque por " + symbol + "150".
    ''' </summary>
    Private Sub txtImporte_TextChanged(sender As Object, e As EventArgs) Handles txtImporte.TextChanged
        Me.lklBilletes.Visible = MostrarBilletes()
        If GBCheque.Visible Then
            GBCheque.Text = "Cheque por " + CType(Me.cbxFormaPago.SelectedItem, forma_pago).Moneda.simbolo + Me.txtImporte.Text
        End If
    End Sub

    ''' <summary>
    ''' True only for an EFECTIVO method whose moneda_id is not 1 and whose amount box holds text.
    ''' Here tipo is compared as stored, not upper-cased.
    ''' </summary>
    Private Function MostrarBilletes() As Boolean
        If Me.cbxFormaPago.SelectedItem IsNot Nothing Then
            With CType(Me.cbxFormaPago.SelectedItem, forma_pago)
                Return .tipo = "EFECTIVO" And .moneda_id <> 1 And Me.txtImporte.TextLength > 0
            End With
        End If
        Return False

    End Function

    ''' <summary>
    ''' One validator serves four combos. Hidden or disabled combos are skipped, so for example
    ''' cbxCuentaOrigen is checked only for transfers. A SelectedValue above 0 passes, and the
    ''' message depends on whether the combo's name contains "cuenta".
    ''' </summary>
    Private Sub cbxCombos_Validating(sender As Object, e As CancelEventArgs) Handles cbxUsuario.Validating, cbxCuentaDestino.Validating, cbxCuentaOrigen.Validating, cbxCuenta.Validating
        Dim cb As ComboBox = CType(sender, ComboBox)
        If cb.Visible And cb.Enabled Then
            If cb.SelectedValue > 0 Then
                erpError.SetError(sender, Nothing)
            Else
                erpError.SetError(sender, IIf(cb.Name.ToLower.Contains("cuenta"), "Seleccione una cuenta", "Seleccione un usuario"))
                e.Cancel = True
            End If
        End If
        cb = Nothing

    End Sub

    Private Sub txtNroCheque_Validating(sender As Object, e As CancelEventArgs) Handles txtNroCheque.Validating
        Dim tx As TextBox = CType(sender, TextBox)
        If tx.Visible And tx.Enabled Then

            ' NroChequeValido returns an error message. Empty or blank text means the number is
            ' accepted for the selected account.
            Dim valido As String = Cls.NroChequeValido(Me.txtNroCheque.Text, CType(Me.cbxCuenta.SelectedItem, banco_sucursal_cuenta))

            If valido.Trim.Length > 0 Then
                erpError.SetError(sender, valido)
                e.Cancel = True
            Else
                erpError.SetError(sender, Nothing)
            End If
        End If
        tx = Nothing
    End Sub

    Private Sub txtNroReferencia_Validating(sender As Object, e As CancelEventArgs) Handles txtNroReferencia.Validating
        Dim tx As TextBox = CType(sender, TextBox)
        If tx.Visible And tx.Enabled Then
            If tx.TextLength = 0 Then
                erpError.SetError(sender, "Indique el número de referencia")
                e.Cancel = True
            Else
                erpError.SetError(sender, Nothing)
            End If
        End If
        tx = Nothing

    End Sub

    ''' <summary>
    ''' Blank input becomes 0, which then fails the zero test, so empty and zero give the same
    ''' error. Unlike the other validators, this one runs even when the box is hidden.
    ''' </summary>
    Private Sub txtImporte_Validating(sender As Object, e As CancelEventArgs) Handles txtImporte.Validating
        If Me.txtImporte.Text.Trim = "" Then Me.txtImporte.Text = 0
        If IsNumeric(Me.txtImporte.Text) = False OrElse CDbl(Me.txtImporte.Text) = 0 Then
            erpError.SetError(Me.txtImporte, "Indique el importe")
            e.Cancel = True
        Else
            erpError.SetError(Me.txtImporte, Nothing)
        End If

    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' ValidateChildren runs every Validating handler in the form, including the grid's
        ' at-least-one-cheque check. Any cancel keeps the dialog open.
        If Me.ValidateChildren = True Then
            If CType(cbxFormaPago.SelectedItem, forma_pago).tipo.ToUpper.Contains("CHEQUE") Then
                ' Cheque payments are returned as the whole of lst_PagoProv, with no single PagoProv
                ' record added; only cheque payments take the deposit box's value.
                If Cls.lst_PagoProv.Count > 0 Then
                    ' The deposit flag is applied to every cheque record in the list, including
                    ' records loaded by getPagosOrden, not only those added in this session.
                    Cls.lst_PagoProv.FindAll(Function(pp) pp.Forma_pago.tipo.ToUpper.Contains("CHEQUE")).ForEach(Sub(pp) pp.deposito = Me.chkDeposito.Visible And Me.chkDeposito.Checked)
                    If GBProveedorCuenta.Visible Then
                        For Each pp In Cls.lst_PagoProv.FindAll(Function(x) x.Forma_pago.tipo.ToUpper.Contains("CHEQUE"))
                            ' Each cheque record gets its own copy of the same deposit data from
                            ' the controls.
                            AsociarDepositoAPago(pp)
                        Next
                    End If
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Tag = Cls.lst_PagoProv
                    Me.Close()
                End If

            Else
                ' Non-cheque path: the single current record is completed and becomes the whole
                ' result.
                With Cls.PagoProv
                    .Forma_pago = CType(Me.cbxFormaPago.SelectedItem, forma_pago)
                    .forma_pago_id = .Forma_pago.id
                    .EstadoFila = "N"c
                    ' The Validating handler has already required a non-zero number, so this guard
                    ' only protects the conversion.
                    If IsNumeric(Me.txtImporte.Text) Then .importe = Me.txtImporte.Text 'importe del pago
                    .fecha = FechaHoy
                    .deposito = Me.chkDeposito.Visible And Me.chkDeposito.Checked
                    ' For cash in a currency id other than 1, the notes' denominations must add up
                    ' to the amount. For example, an amount of 300 with notes of 100 and 100 sums
                    ' to 200, so the error appears and the dialog stays open.
                    If MostrarBilletes() AndAlso .importe <> .v_lst_Billete.Sum(Function(y) y.denominacion) Then
                        erpError.SetError(lklBilletes, "El total de billetes debe coincidir con el importe.")
                        Exit Sub
                    End If

                    If GBProveedorCuenta.Visible Then
                        AsociarDepositoAPago(Cls.PagoProv)
                    End If
                    ' Clearing first means any cheque records loaded earlier are dropped from the
                    ' returned list.
                    Cls.lst_PagoProv.Clear()
                    Cls.lst_PagoProv.Add(Cls.PagoProv)
                    Me.Tag = Cls.lst_PagoProv
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the deposit or transfer fields into the record's Pago_prov_cuenta. The origin account
    ''' is stored only while its combo is enabled, which happens only for transfers; otherwise it is
    ''' set to 0.
    ''' </summary>
    Private Sub AsociarDepositoAPago(ByRef pagoProv As pago_prov)
        With pagoProv
            .Pago_prov_cuenta.nro_referencia = Me.txtNroReferencia.Text
            .Pago_prov_cuenta.fechahora = Me.dtpFechahoraProvCuenta.Value
            .Pago_prov_cuenta.usuario_id = Me.cbxUsuario.SelectedValue
            If cbxCuentaOrigen.Enabled Then
                .Pago_prov_cuenta.banco_sucursal_cuenta_id = Me.cbxCuentaOrigen.SelectedValue
            Else
                .Pago_prov_cuenta.banco_sucursal_cuenta_id = 0
            End If
            .Pago_prov_cuenta.entidad_cuenta_id = Me.cbxCuentaDestino.SelectedValue
        End With
    End Sub

    ''' <summary>
    ''' Cancel leaves Tag unset, and the caller tells the outcome apart by DialogResult.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' All three validators share one args object, and they only ever set Cancel to True. So every
    ''' error icon is shown, and a single failure makes the result False.
    ''' </summary>
    Private Function ValidarNuevoCheque() As Boolean
        Dim ok As New CancelEventArgs

        txtNroCheque_Validating(txtNroCheque, ok)
        dtpVencimiento_Validating(dtpVencimiento, ok)
        txtImporte_Validating(txtImporte, ok)

        Return Not ok.Cancel
    End Function

    Private Sub btnAgregarCheque_Click(sender As Object, e As EventArgs) Handles btnAgregarCheque.Click
        If ValidarNuevoCheque() Then
            If Not modificandoCheque Then
                ' The next lines fill Cls.PagoProv straight after this assignment, and the list
                ' holds that same object. The fields set below therefore show up in lst_PagoProv.
                Cls.PagoProv = Nothing
                Cls.lst_PagoProv.Add(Cls.PagoProv)
            Else
                ' When editing, Cls.PagoProv is the grid row's own object, so the edits apply in
                ' place and the record is marked "U".
                Cls.PagoProv.EstadoFila = "U"c
            End If
            With Cls.PagoProv
                .Forma_pago = Me.cbxFormaPago.SelectedItem
                .forma_pago_id = .Forma_pago.id
                .importe = Me.txtImporte.Text
                With .ChequeMovimiento.Cheque
                    .pertenece = "PROPIO"
                    .nro_cheque = Me.txtNroCheque.Text
                    .fecha_emision = Me.dtpEmision.Value
                    .vencimiento = Me.dtpVencimiento.Value
                    .Banco_Sucursal_Cuenta = Me.cbxCuenta.SelectedItem
                    .banco_sucursal_cuenta_id = .Banco_Sucursal_Cuenta.id
                    .banco = .Banco_Sucursal_Cuenta.Banco_sucursal.Banco.nombre
                    .importe = Me.txtImporte.Text
                    ' Only the E-CHEQ own-cheque method sets e_cheq. The owner is always "PROPIO"
                    ' on this path.
                    .e_cheq = Cls.PagoProv.Forma_pago.tipo = "E-CHEQ CHEQUE PROPIO"
                End With

            End With

            ' Resets the entry fields and add mode through the cancel handler, then refreshes the
            ' grid so the new or changed row shows.
            btnCancelarCheque_Click(Nothing, Nothing)
            RefrescarGrilla()
        End If
    End Sub

    ''' <summary>
    ''' Returns the buttons to add mode and re-enables the grid. It then reloads the fields from a
    ''' fresh current record, so the next add cannot overwrite the one just saved.
    ''' </summary>
    Private Sub btnCancelarCheque_Click(sender As Object, e As EventArgs) Handles btnCancelarCheque.Click
        If Cls.PagoProv.importe <> 0 Then Me.txtImporte.Text = Cls.PagoProv.importe
        Me.btnAgregarCheque.Image = My.Resources.Resources.add
        ToolTip1.SetToolTip(btnAgregarCheque, "Agregar")
        ToolTip1.SetToolTip(btnCancelarCheque, "Cancelar")
        Me.dgvPagoProvCheques.Enabled = True
        modificandoCheque = False
        Cls.PagoProv = Nothing
        CargarCheque()

    End Sub

    ''' <summary>
    ''' Copies cheque fields into the controls but skips empty values: a zero account id, a blank
    ''' number, a zero amount, or the fixed date literal. Controls for skipped fields keep what they
    ''' already hold.
    ''' </summary>
    Private Sub CargarCheque()
        With Cls.PagoProv.ChequeMovimiento.Cheque
            If .banco_sucursal_cuenta_id > 0 Then
                Me.cbxCuenta.SelectedValue = .banco_sucursal_cuenta_id
            Else
                cbxCuenta_SelectedIndexChanged(Nothing, Nothing) 'Si no hay una cuenta seleccionada carga el último nro de cheque.
            End If

            If .nro_cheque.Trim.Length > 0 Then Me.txtNroCheque.Text = .nro_cheque

            If .importe <> 0 Then Me.txtImporte.Text = .importe

            If .fecha_emision <> CDate("1900-01-01 00:00:00") Then Me.dtpEmision.Value = .fecha_emision

            If .vencimiento <> CDate("1900-01-01 00:00:00") Then Me.dtpVencimiento.Value = .vencimiento
        End With
    End Sub

    ''' <summary>
    ''' Loads the grid's current row for editing. The grid is disabled until add or cancel, so the
    ''' selection cannot move to another row mid-edit.
    ''' </summary>
    Private Sub btnModificarCheque_Click(sender As Object, e As EventArgs) Handles btnModificarCheque.Click
        modificandoCheque = True
        Cls.PagoProv = CType(dgvPagoProvCheques.CurrentRow.DataBoundItem, pago_prov)
        CargarCheque()

        Me.btnAgregarCheque.Image = My.Resources.Resources.predeterminado
        ToolTip1.SetToolTip(btnAgregarCheque, "Confirmar cambios")
        ToolTip1.SetToolTip(btnCancelarCheque, "Descartar cambios")

        Me.dgvPagoProvCheques.Enabled = False
    End Sub

    Private Sub btnQuitarCheque_Click(sender As Object, e As EventArgs) Handles btnQuitarCheque.Click
        ' Each selected row's bound record is removed from lst_PagoProv by reference. The grid
        ' then refreshes from the list.
        For Each dgvr As DataGridViewRow In Me.dgvPagoProvCheques.SelectedRows
            Cls.PagoProv = CType(dgvr.DataBoundItem, pago_prov)
            Cls.lst_PagoProv.Remove(Cls.PagoProv)
        Next
        RefrescarGrilla()
    End Sub

    ''' <summary>
    ''' When editing, the grid shows a copy holding only the edited method's payments, so it is
    ''' taken again from lst_PagoProv after each change.
    ''' </summary>
    Private Sub RefrescarGrilla()
        ' When formaPagoEditada is 0, the source is lst_PagoProv itself, so ResetBindings alone
        ' shows the change.
        If formaPagoEditada > 0 Then bgsPagoProv.DataSource = Cls.lst_PagoProv.FindAll(Function(x) x.forma_pago_id = formaPagoEditada)
        bgsPagoProv.ResetBindings(False)
    End Sub

    Private Sub cbxCuenta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxCuenta.SelectedIndexChanged
        If cbxCuenta.SelectedItem IsNot Nothing Then
            ' Suggests the next number for the selected account through GetUltimoNroCheque. With
            ' no account selected, the box is cleared.
            Me.txtNroCheque.Text = Cls.GetUltimoNroCheque(CType(cbxCuenta.SelectedItem, banco_sucursal_cuenta))
        Else
            Me.txtNroCheque.Text = ""
        End If
    End Sub

    Private Sub dtpVencimiento_Validating(sender As Object, e As CancelEventArgs) Handles dtpVencimiento.Validating
        ' The due date may equal the issue date but not precede it. For example, issue on the 10th
        ' with a due date on the 9th is rejected.
        If Me.dtpVencimiento.Visible AndAlso Me.dtpVencimiento.Value < Me.dtpEmision.Value Then
            erpError.SetError(sender, "El pago no puede ser anterior a la emisión")
            e.Cancel = True
        Else
            erpError.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub btnBuscarCheques_Click(sender As Object, e As EventArgs) Handles btnBuscarCheques.Click
        ' DlgCheque receives the cheques already in lst_PagoProv. Its Tag returns either one
        ' cheque or a List(Of cheque), and the type check decides which.
        Dim DlgCheque As New DlgCheque(True, ClsVariablesSesion.Instancia, Cls.lst_PagoProv.Select(Function(x) x.ChequeMovimiento.Cheque).ToList, True, True)
        If DlgCheque.ShowDialog = Windows.Forms.DialogResult.OK Then
            If DlgCheque.Tag.GetType = GetType(cheque) Then
                Cls.PagoProv = Nothing
                With Cls.PagoProv
                    ' Each chosen cheque becomes a new record whose importe is taken from the
                    ' cheque and whose method is the current combo selection.
                    .ChequeMovimiento.Cheque = CType(DlgCheque.Tag, cheque)
                    .importe = .ChequeMovimiento.Cheque.importe
                    .Forma_pago = CType(Me.cbxFormaPago.SelectedItem, forma_pago)
                    .forma_pago_id = .Forma_pago.id
                    Cls.lst_PagoProv.Add(Cls.PagoProv)
                End With
            Else
                For Each che In CType(DlgCheque.Tag, List(Of cheque))
                    Cls.PagoProv = Nothing
                    With Cls.PagoProv
                        .ChequeMovimiento.Cheque = che
                        .importe = .ChequeMovimiento.Cheque.importe
                        .Forma_pago = CType(Me.cbxFormaPago.SelectedItem, forma_pago)
                        .forma_pago_id = .Forma_pago.id
                        Cls.lst_PagoProv.Add(Cls.PagoProv)
                    End With
                Next
            End If
            RefrescarGrilla()
        End If
        DlgCheque.Dispose()
    End Sub

    ''' <summary>
    ''' Puts the grid below the entry panel when the panel is shown, or below the add button when it
    ''' is hidden. The height fills the rest of the cheque group. Search is offered only when the
    ''' cheque group is visible and the panel is not.
    ''' </summary>
    Private Sub pnlChequePropio_VisibleChanged(sender As Object, e As EventArgs) Handles pnlChequePropio.VisibleChanged
        If pnlChequePropio.Visible Then
            Me.dgvPagoProvCheques.Top = Me.pnlChequePropio.Bottom + Me.dgvPagoProvCheques.Margin.Top
            Me.btnModificarCheque.Visible = True
        Else
            Me.btnModificarCheque.Visible = False
            Me.dgvPagoProvCheques.Top = Me.btnAgregarCheque.Bottom + Me.dgvPagoProvCheques.Margin.Top
        End If
        Me.btnBuscarCheques.Visible = GBCheque.Visible And Me.pnlChequePropio.Visible = False
        Me.dgvPagoProvCheques.Height = Me.GBCheque.Height - Me.dgvPagoProvCheques.Top - Me.dgvPagoProvCheques.Margin.Top
    End Sub

    Private Sub dgvPagoProvCheques_Validating(sender As Object, e As CancelEventArgs) Handles dgvPagoProvCheques.Validating
        ' Requires at least one record of a cheque type anywhere in the list. The error goes on
        ' the add button when it is visible, otherwise on the search button, and success clears
        ' both.
        If Me.dgvPagoProvCheques.Visible AndAlso Not Cls.lst_PagoProv.Exists(Function(x) x.Forma_pago.tipo.ToUpper.Contains("CHEQUE")) Then
            erpError.SetError(IIf(Me.btnAgregarCheque.Visible, Me.btnAgregarCheque, Me.btnBuscarCheques), "Cargue al menos un cheque")
            e.Cancel = True
        Else
            erpError.SetError(Me.btnAgregarCheque, Nothing)
            erpError.SetError(Me.btnBuscarCheques, Nothing)
        End If
    End Sub

    Private Sub cmsCheques_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsCheques.Opening
        ' The menu does not open without a selected row, and modify is enabled only when exactly
        ' one row is selected.
        If Me.dgvPagoProvCheques.SelectedRows.Count = 0 Then
            e.Cancel = True
        Else
            Me.btnModificarCheque.Enabled = Me.dgvPagoProvCheques.SelectedRows.Count = 1
        End If
    End Sub
End Class
