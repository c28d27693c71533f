' Gathers how a supplier payment order is paid and hands the resulting payment rows back to the
' caller. The constructor stores the order, the payment being edited and the supplier in Cls, a
' ClsPagosProveedores. Load fills the combos and binds the cheque grid to Cls.lst_PagoProv through
' bgsPagoProv. Picking a payment method shows or hides the cheque and account boxes through
' Activar, and cheque methods build several rows: own cheques are typed in, third-party cheques
' are picked in DlgCheque. On accept, every Validating handler runs, and the list goes back in Tag
' with DialogResult.OK. Cls.PagoProv serves as the row currently being filled, and the handlers
' that change it must run in the order the buttons allow.
Imports System.ComponentModel
Imports modEntities
Imports modFunciones
Imports modTesoreria

Public Class DlgPagoProveedor
    ''' <summary>
    ''' Holds the order, the supplier, the payment currently being filled (PagoProv) and the list of
    ''' payment rows (lst_PagoProv) that every handler reads and writes.
    ''' </summary>
    Private Cls As New ClsPagosProveedores
    Private actualizar As Boolean = True

    'Puede ser una lista binding de lst_pagoProv del Cls 
    ' o una nueva lista binding para ver solamente los cheques asociados
    Private bgsPagoProv As BindingSource = New BindingSource
    ''' <summary>
    ''' True between btnModificarCheque and btnAgregarCheque or btnCancelarCheque; it decides
    ''' whether Agregar appends a new row or marks the current one as changed.
    ''' </summary>
    Private modificandoCheque As Boolean = False
    ''' <summary>
    ''' Zero means the grid is bound to lst_PagoProv itself; once CargarPagoProv sets it to a cheque
    ''' method id, the grid shows a filtered copy that RefrescarGrilla rebuilds.
    ''' </summary>
    Private formaPagoEditada As Integer = 0

    ''' <summary>
    ''' PagoProv is read back right after the optional argument is assigned, so these lines depend
    ''' on that property returning an object even when pagoProv is Nothing; ordenPago must not be
    ''' Nothing because its Proveedor is read.
    ''' </summary>
    Public Sub New(ByVal ordenPago As orden_pago,
                   Optional pagoProv As pago_prov = Nothing)
        InitializeComponent()

        Me.Cls.OrdenPago = ordenPago
        Me.Cls.PagoProv = pagoProv
        Me.Cls.PagoProv.Orden_pago = ordenPago
        Me.Cls.Proveedor = ordenPago.Proveedor

    End Sub
    ''' <summary>
    ''' Same as the other constructor, but it first installs the given session as
    ''' ClsVariablesSesion.Instancia, which Load reads for styles, users, company and branch.
    ''' </summary>
    Public Sub New(ByVal clsVarSes As ClsVariablesSesion,
                   ByVal ordenPago As orden_pago,
                   Optional pagoProv As pago_prov = Nothing)
        InitializeComponent()

        ClsVariablesSesion.Instancia = clsVarSes

        Me.Cls.OrdenPago = ordenPago
        Me.Cls.PagoProv = pagoProv
        Me.Cls.PagoProv.Orden_pago = ordenPago
        Me.Cls.Proveedor = ordenPago.Proveedor

    End Sub

    ''' <summary>
    ''' Order matters here: the payments are loaded before binding, the grid gets bgsPagoProv before
    ''' bgsPagoProv gets the list, and the combos are filled before CargarPagoProv selects values in
    ''' them.
    ''' </summary>
    Private Sub DlgPagoProveedor_Load(sender As Object, e As EventArgs) Handles Me.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        ' Only the designer-defined columns appear; properties of pago_prov do not become extra
        ' columns.
        Me.dgvPagoProvCheques.AutoGenerateColumns = False

        Me.Cls.getPagosOrden()

        Me.dgvPagoProvCheques.DataSource = Me.bgsPagoProv
        Me.bgsPagoProv.DataSource = Me.Cls.lst_PagoProv

        With Me.cbxFormaPago
            .DisplayMember = "nombre"
            .ValueMember = "id"
            ' Binding a non-empty list selects its first item and raises SelectedIndexChanged, so
            ' SeleccionarFormaPago lays out the panels for that method during Load.
            .DataSource = Me.Cls.FormasdePagoProv
        End With

        With Me.cbxUsuario
            .DisplayMember = "AyN"
            .ValueMember = "id"
            .DataSource = ClsVariablesSesion.Instancia.Sucursal.lst_UsuarioSucursal.Select(Function(us) us.Usuario).ToList
        End With

        With Me.cbxCuenta
            .DisplayMember = "v_Descripcion"
            .ValueMember = "id"
            .DataSource = ClsEnumerados.Instancia.lst_banco_sucursal_cuenta.Where(Function(c) c.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
        End With

        With Me.cbxCuentaOrigen
            .DisplayMember = "v_DescripcionLarga"
            .ValueMember = "id"
            ' Origin accounts are limited to the session company and to rows whose baja equals
            ' 1900-01-01, the same date CargarCheque treats as an empty date.
            .DataSource = ClsEnumerados.Instancia.lst_banco_sucursal_cuenta.Where(Function(b) b.baja = Date.Parse("1900-01-01") And
                                                                                                      b.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList
        End With

        With Me.cbxCuentaDestino
            .DisplayMember = "v_banco_cbu"
            .ValueMember = "id"
            ' Destination accounts come from the supplier's entity, copied into a new list for
            ' binding.
            .DataSource = Me.Cls.Proveedor.Entidad.lstEntidadCuenta.Select(Function(c) c).ToList
        End With
        Me.dtpFechahoraProvCuenta.Value = ClsMain.FechaHora

        ' Only an existing payment, one with a method id above zero, is loaded into the controls;
        ' a new payment keeps the defaults set above.
        If Me.Cls.PagoProv.forma_pago_id > 0 Then CargarPagoProv()


        Me.actualizar = True

    End Sub

    ''' <summary>
    ''' Selecting the method first raises SeleccionarFormaPago, which lays out the boxes; the lines
    ''' after it then overwrite the amount, the deposit flag and the account fields from the stored
    ''' payment.
    ''' </summary>
    Private Sub CargarPagoProv()
        With Me.Cls.PagoProv

            Me.cbxFormaPago.SelectedValue = .forma_pago_id
            Me.Cls.Moneda = .ApagarMoneda

            ' Assigning the text raises txtImporte_TextChanged, which refreshes the banknote link
            ' and the cheque box caption.
            Me.txtImporte.Text = .importe
            Me.chkDeposito.Checked = .deposito

            ' Matches all four cheque types, own and third-party, paper and E-CHEQ.
            If .Forma_pago.tipo.Contains("CHEQUE") Then

                ' From here the grid shows a filtered copy holding only the payments of this
                ' method, not lst_PagoProv itself, and RefrescarGrilla takes it again after each change.
                formaPagoEditada = .forma_pago_id
                Me.bgsPagoProv.DataSource = Me.Cls.lst_PagoProv.FindAll(Function(x) x.forma_pago_id = formaPagoEditada)
                Me.bgsPagoProv.ResetBindings(False)

                ' Changing pnlChequePropio.Visible raises pnlChequePropio_VisibleChanged, which
                ' moves the grid and decides between the modify and search buttons.
                If (.Forma_pago.tipo = "CHEQUE PROPIO") OrElse
                   (.Forma_pago.tipo = "E-CHEQ CHEQUE PROPIO") Then
                    Me.pnlChequePropio.Visible = True

                Else
                    Me.pnlChequePropio.Visible = False

                End If
            End If

            ' Account data is loaded only when a destination account was stored, which
            ' AsociarDepositoAPago does for every deposit or transfer.
            If .Pago_prov_cuenta.entidad_cuenta_id > 0 Then
                Me.txtNroReferencia.Text = .Pago_prov_cuenta.nro_referencia
                Me.dtpFechahoraProvCuenta.Value = .Pago_prov_cuenta.fechahora
                Me.cbxUsuario.SelectedValue = .Pago_prov_cuenta.usuario_id
                ' AsociarDepositoAPago stores 0 as the origin for deposits, so only transfers
                ' reselect an origin account.
                If .Pago_prov_cuenta.banco_sucursal_cuenta_id > 0 Then
                    Me.cbxCuentaOrigen.SelectedValue = .Pago_prov_cuenta.banco_sucursal_cuenta_id
                End If
                Me.cbxCuentaDestino.SelectedValue = .Pago_prov_cuenta.entidad_cuenta_id
            End If


        End With
    End Sub

    ''' <summary>
    ''' Stacks the two group boxes and resizes the form to fit. Example with MinimumSize.Height 200,
    ''' GBCheque 150 and GBProveedorCuenta 100: both shown gives 200+150+100+15 = 465. Only the
    ''' cheque box with a top margin of 3 gives 353, and the account box moves to the cheque box's
    ''' top so it takes that slot when shown alone.
    ''' </summary>
    Private Sub Activar(ByVal mostrarCheque As Boolean,
                      ByVal mostrarProvCuenta As Boolean,
                      ByVal mostrarCheckDeposito As Boolean)

        Me.GBCheque.Visible = mostrarCheque
        Me.GBProveedorCuenta.Visible = mostrarProvCuenta
        Me.chkDeposito.Visible = mostrarCheckDeposito

        If mostrarCheque And mostrarProvCuenta Then

            Me.GBProveedorCuenta.Top = Me.GBCheque.Top + Me.GBCheque.Height + 10
            Me.Height = Me.MinimumSize.Height + Me.GBCheque.Height + Me.GBProveedorCuenta.Height + 15

        ElseIf mostrarCheque Xor mostrarProvCuenta Then
            Me.Height = Me.MinimumSize.Height + IIf(mostrarCheque, Me.GBCheque.Height + Me.GBCheque.Margin.Top, Me.GBProveedorCuenta.Height + Me.GBProveedorCuenta.Margin.Top)
            Me.GBProveedorCuenta.Top = Me.GBCheque.Top

        Else
            Me.Height = Me.MinimumSize.Height
        End If

    End Sub


    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporte.KeyPress
        ' Each keystroke is replaced by the character FuncUtiles.contDecimal returns for the
        ' current text.
        e.KeyChar = FuncUtiles.contDecimal(sender, e.KeyChar, False, 2)
    End Sub

    ''' <summary>
    ''' Runs on every method change, including the ones raised by Load and CargarPagoProv, and
    ''' resets the shared labels before the per-type settings.
    ''' </summary>
    Private Sub SeleccionarFormaPago(sender As Object, e As EventArgs) Handles cbxFormaPago.SelectedIndexChanged
        Dim fp As forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)

        Me.Cls.PagoProv.Forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)

        'Efectivo y Cheque propio o tercero pueden tener cuenta deposito
        Me.chkDeposito.Visible = (fp.tipo.ToUpper = "EFECTIVO") Or (fp.tipo.ToUpper.Contains("CHEQUE"))


        ' Deposit wording is the default; only TRANSFERENCIA switches to transfer wording and
        ' enables the origin account.
        Me.GBProveedorCuenta.Text = "Depósito"
        Me.cbxCuentaOrigen.Enabled = False
        Me.lblRealizadoPor.Text = "Realizado por:"

        ' Activar distintas opciones
        Select Case fp.tipo.ToUpper

            ' Own cheques are typed by the user. The cheque account list is limited to company
            ' accounts in the method's currency, and both dates start at today.
            Case "CHEQUE PROPIO"
                Activar(True, Me.chkDeposito.Checked, True)

                Me.txtImporte.Enabled = True
                Me.btnBuscarCheques.Visible = False
                Me.pnlChequePropio.Visible = True

                ' Rebinding raises cbxCuenta_SelectedIndexChanged, which proposes the next cheque
                ' number for the first account.
                Me.cbxCuenta.DataSource = ClsEnumerados.Instancia.lst_CuentasBancarias.Where(Function(b) b.moneda_id = fp.moneda_id And
                                                                                                         b.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList

                Me.dtpEmision.Value = ClsMain.FechaHoy
                Me.dtpVencimiento.Value = ClsMain.FechaHoy

            Case "E-CHEQ CHEQUE PROPIO"
                Activar(True, Me.chkDeposito.Checked, True)

                Me.txtImporte.Enabled = True
                Me.btnBuscarCheques.Visible = False
                Me.pnlChequePropio.Visible = True

                Me.cbxCuenta.DataSource = ClsEnumerados.Instancia.lst_CuentasBancarias.Where(Function(b) b.moneda_id = fp.moneda_id And
                                                                                                         b.empresa_id = ClsVariablesSesion.Instancia.Empresa.id).ToList

                Me.dtpEmision.Value = ClsMain.FechaHoy
                Me.dtpVencimiento.Value = ClsMain.FechaHoy

            ' Third-party cheques take their amount from the cheques picked in DlgCheque, so the
            ' amount box ends up disabled.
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

            ' A transfer always shows the account box and never the deposit checkbox; the enabled
            ' origin combo later makes AsociarDepositoAPago store the origin account.
            Case "TRANSFERENCIA"
                Activar(False, True, False)

                Me.txtImporte.Enabled = True

                Me.GBProveedorCuenta.Text = "Transferencia"
                Me.cbxCuentaOrigen.Enabled = True
                Me.lblRealizadoPor.Text = "Realizada por:"

            Case Else ' Efectivo
                ' For cash, the account box appears only when the deposit checkbox is both offered
                ' and ticked.
                Activar(False, Me.chkDeposito.Visible And Me.chkDeposito.Checked, Me.chkDeposito.Visible)

                Me.txtImporte.Enabled = True
                Me.lklBilletes.Visible = MostrarBilletes()

        End Select

    End Sub

    ''' <summary>
    ''' Toggling the deposit shows or hides the account box, keeps the cheque box for cheque methods
    ''' and restores the deposit wording, since a transfer never shows this checkbox.
    ''' </summary>
    Private Sub chkDeposito_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeposito.CheckedChanged
        Dim fp As forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)

        Activar(fp.tipo.ToUpper.Contains("CHEQUE"), Me.chkDeposito.Checked, True)

        Me.GBProveedorCuenta.Text = "Depósito"
        Me.cbxCuentaOrigen.Enabled = False
        Me.lblRealizadoPor.Text = "Realizado por:"

    End Sub

    ''' <summary>
    ''' The current method and amount are copied into PagoProv before FrmBilletes opens with the
    ''' existing banknote list. On OK its Tag replaces v_lst_Billete and clears the mismatch error
    ''' btnAceptar may have set.
    ''' </summary>
    Private Sub lklBilletes_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lklBilletes.LinkClicked
        With Me.Cls.PagoProv
            .Forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)
            .forma_pago_id = Me.cbxFormaPago.SelectedValue
            .importe = Me.txtImporte.Text


            Dim FBilletes As New FrmBilletes(DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago).Moneda,
                                             Me.txtImporte.Text,
                                             Me.Cls.PagoProv.v_lst_Billete,
                                             True,
                                             ClsVariablesSesion.Instancia,
                                             False)

            If FBilletes.ShowDialog = DialogResult.OK Then
                .v_lst_Billete = FBilletes.Tag
                Me.erpError.SetError(lklBilletes, Nothing)
            End If
            FBilletes.Dispose()
        End With

    End Sub

    ''' <summary>
    ''' Keeps the banknote link and the cheque box caption in step with the amount; the caption is
    ''' the currency symbol followed by the typed text.
    ''' </summary>
    Private Sub txtImporte_TextChanged(sender As Object, e As EventArgs) Handles txtImporte.TextChanged
        Me.lklBilletes.Visible = MostrarBilletes()

        If Me.GBCheque.Visible Then
            Me.GBCheque.Text = "Cheque por " & DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago).Moneda.simbolo & Me.txtImporte.Text
        End If
    End Sub

    ''' <summary>
    ''' The banknote link applies only to the EFECTIVO type whose moneda_id is not 1, and only once
    ''' an amount has been typed; with no method selected it stays hidden.
    ''' </summary>
    Private Function MostrarBilletes() As Boolean
        If Me.cbxFormaPago.SelectedItem Is Nothing Then
            Return False

        Else
            Dim fp As forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)
            Return fp.tipo = "EFECTIVO" And fp.moneda_id <> 1 And
                   Me.txtImporte.TextLength > 0

        End If

    End Function

#Region "Validaciones"
    ''' <summary>
    ''' Shared by the four combos. Hidden or disabled combos always pass. Otherwise SelectedValue
    ''' must be above zero, and the message depends on whether the combo's name contains "cuenta".
    ''' </summary>
    Private Sub cbxCombos_Validating(sender As Object, e As CancelEventArgs) Handles cbxUsuario.Validating,
                                                                                     cbxCuenta.Validating,
                                                                                     cbxCuentaDestino.Validating,
                                                                                     cbxCuentaOrigen.Validating
        Dim cbx As ComboBox = CType(sender, ComboBox)
        If cbx.Visible And cbx.Enabled Then
            If cbx.SelectedValue > 0 Then
                Me.erpError.SetError(sender, Nothing)
            Else
                Me.erpError.SetError(sender, IIf(cbx.Name.ToLower.Contains("cuenta"), "Seleccione una cuenta", "Seleccione un usuario"))
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub txtNroCheque_Validating(sender As Object, e As CancelEventArgs) Handles txtNroCheque.Validating
        Dim txt As TextBox = CType(sender, TextBox)
        Dim msg_Error As String

        If txt.Visible And txt.Enabled Then
            ' NroChequeValido returns an error text for the number and the chosen cheque account;
            ' blank text means the number is accepted.
            msg_Error = Me.Cls.NroChequeValido(Me.txtNroCheque.Text, DirectCast(cbxCuenta.SelectedItem, banco_sucursal_cuenta))

            If msg_Error.Trim.Length > 0 Then
                Me.erpError.SetError(sender, msg_Error)
                e.Cancel = True
            Else
                Me.erpError.SetError(sender, Nothing)
            End If

        End If
    End Sub
    Private Sub txtNroReferencia_Validating(sender As Object, e As CancelEventArgs) Handles txtNroReferencia.Validating
        Dim txt As TextBox = CType(sender, TextBox)
        If txt.Visible And txt.Enabled Then
            If txt.TextLength = 0 Then
                Me.erpError.SetError(sender, "Indique el número de referencia")
                e.Cancel = True
            Else
                Me.erpError.SetError(sender, Nothing)
            End If
        End If
    End Sub
    Private Sub txtImporte_Validating(sender As Object, e As CancelEventArgs) Handles txtImporte.Validating
        ' Empty text becomes 0 so the check below reports "Indique el importe" instead of a
        ' conversion failure; OrElse keeps non-numeric text such as "abc" from being compared with
        ' 0.
        If Me.txtImporte.Text.Trim = "" Then Me.txtImporte.Text = 0

        If Not IsNumeric(Me.txtImporte.Text) OrElse Me.txtImporte.Text = 0 Then
            Me.erpError.SetError(Me.txtImporte, "Indique el importe")

            e.Cancel = True
        Else
            Me.erpError.SetError(Me.txtImporte, Nothing)
        End If
    End Sub

#End Region

#Region "Aceptar y Cancelar"
    ''' <summary>
    ''' ValidateChildren raises every Validating handler, including the grid's at-least-one-cheque
    ''' rule. Cheque methods return the whole list; other methods return a list holding just the
    ''' single payment built here.
    ''' </summary>
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        If Me.ValidateChildren Then
            If DirectCast(cbxFormaPago.SelectedItem, forma_pago).tipo.ToUpper.Contains("CHEQUE") Then


                ' Si el cheque es el modificado, quedará en la lista y será el que continuará.
                If Me.Cls.lst_PagoProv.Count > 0 Then
                    ' The deposit flag is written on every cheque row, not only the one last
                    ' edited, and is true only when the checkbox is visible and ticked.
                    Me.Cls.lst_PagoProv.FindAll(Function(pp) pp.Forma_pago.tipo.ToUpper.Contains("CHEQUE")).ForEach(Sub(pp) pp.deposito = Me.chkDeposito.Visible And Me.chkDeposito.Checked)

                    If Me.GBProveedorCuenta.Visible Then
                        ' Todos los cheques serán débito de cuenta
                        Dim pp As pago_prov
                        For Each pp In Me.Cls.lst_PagoProv.FindAll(Function(x) x.Forma_pago.tipo.ToUpper.Contains("CHEQUE"))
                            AsociarDepositoAPago(pp)
                        Next
                    End If

                    Me.DialogResult = DialogResult.OK
                    Me.Tag = Me.Cls.lst_PagoProv
                    Me.Close()
                End If

            Else

                With Me.Cls.PagoProv
                    .Forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)
                    .forma_pago_id = .Forma_pago.id

                    ' Non-cheque payments are marked "N"; cheque rows being modified are marked
                    ' "U" in btnAgregarCheque_Click.
                    .EstadoFila = "N"

                    If IsNumeric(Me.txtImporte.Text) Then
                        .importe = Me.txtImporte.Text
                    End If
                    .fecha = ClsMain.FechaHoy

                    .deposito = Me.chkDeposito.Visible And Me.chkDeposito.Checked

                    If MostrarBilletes() Then
                        ' Each banknote entry adds its denomination, so each entry counts as one
                        ' note. Example: an amount of 300 with entries 100, 100 and 100 passes;
                        ' 100 and 100 sets the error and keeps the dialog open.
                        If .importe <> .v_lst_Billete.Sum(Function(y) y.denominacion) Then
                            Me.erpError.SetError(lklBilletes,
                                                 "El total de billetes debe coincidir con el importe.")
                            Exit Sub
                        End If
                    End If

                    If Me.GBProveedorCuenta.Visible Then
                        AsociarDepositoAPago(Me.Cls.PagoProv)
                    End If
                End With

                ' Clearing first means any rows loaded by getPagosOrden are replaced by this one
                ' payment in the returned list.
                Me.Cls.lst_PagoProv.Clear()

                Me.Cls.lst_PagoProv.Add(Me.Cls.PagoProv)
                Me.Tag = Me.Cls.lst_PagoProv
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the account box into Pago_prov_cuenta. The origin account is stored only while its
    ''' combo is enabled, which happens only for TRANSFERENCIA; otherwise 0 is stored, and
    ''' CargarPagoProv reads that back as no origin.
    ''' </summary>
    Private Sub AsociarDepositoAPago(ByRef pagoProv As pago_prov)
        With pagoProv
            .Pago_prov_cuenta.nro_referencia = Me.txtNroReferencia.Text
            .Pago_prov_cuenta.fechahora = Me.dtpFechahoraProvCuenta.Value
            .Pago_prov_cuenta.usuario_id = Me.cbxUsuario.SelectedValue
            If Me.cbxCuentaOrigen.Enabled Then
                .Pago_prov_cuenta.banco_sucursal_cuenta_id = Me.cbxCuentaOrigen.SelectedValue
            Else
                .Pago_prov_cuenta.banco_sucursal_cuenta_id = 0
            End If

            .Pago_prov_cuenta.entidad_cuenta_id = Me.cbxCuentaDestino.SelectedValue
        End With
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "CRUD cheques"

    'Valida que sean correctos: cuenta, nro cheque, fecha de emisión, fecha de vencimiento e importe
    Private Function ValidarNuevoCheque() As Boolean
        ' One CancelEventArgs is shared by the three handlers, and each only ever sets Cancel to
        ' True, so any failure sticks; all three still run, so every faulty field shows its error
        ' at once.
        Dim ce As New CancelEventArgs()

        txtNroCheque_Validating(Me.txtNroCheque, ce)
        dtpVencimiento_Validating(Me.dtpVencimiento, ce)
        txtImporte_Validating(Me.txtImporte, ce)

        Return Not ce.Cancel
    End Function

    ''' <summary>
    ''' A new cheque row is added to the list before its fields are filled; because the list keeps
    ''' the same object, the values written below appear in it. A modified row is already in the
    ''' list and is only marked "U".
    ''' </summary>
    Private Sub btnAgregarCheque_Click(sender As Object, e As EventArgs) Handles btnAgregarCheque.Click
        If ValidarNuevoCheque() Then
            If Not Me.modificandoCheque Then
                ' The lines below use PagoProv right after this assignment, so they depend on the
                ' property returning a new object here.
                Me.Cls.PagoProv = Nothing
                Me.Cls.lst_PagoProv.Add(Me.Cls.PagoProv)

            Else
                ' Se está modificando un cheque
                Me.Cls.PagoProv.EstadoFila = "U"
            End If

            With Me.Cls.PagoProv
                .Forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)
                .forma_pago_id = .Forma_pago.id
                .importe = Me.txtImporte.Text
            End With

            With Me.Cls.PagoProv.ChequeMovimiento.Cheque
                .pertenece = "PROPIO"
                .nro_cheque = Me.txtNroCheque.Text
                .fecha_emision = Me.dtpEmision.Value
                .vencimiento = Me.dtpVencimiento.Value


                .Banco_Sucursal_Cuenta = DirectCast(Me.cbxCuenta.SelectedItem, banco_sucursal_cuenta)
                .banco_sucursal_cuenta_id = .Banco_Sucursal_Cuenta.id

                .banco = .Banco_Sucursal_Cuenta.Banco_sucursal.Banco.nombre

                .importe = Me.txtImporte.Text
                ' e_cheq is true only for the E-CHEQ own-cheque method; pertenece is always
                ' "PROPIO" because only own cheques are typed here.
                .e_cheq = Me.Cls.PagoProv.Forma_pago.tipo = "E-CHEQ CHEQUE PROPIO"
            End With

            ' Reuses the cancel handler to leave modify mode and load a blank cheque, then
            ' RefrescarGrilla shows the change.
            Me.btnCancelarCheque_Click(Nothing, Nothing)

            RefrescarGrilla()

        End If
    End Sub

    Private Sub btnCancelarCheque_Click(sender As Object, e As EventArgs) Handles btnCancelarCheque.Click
        ' The amount just entered is written back to the box before PagoProv is replaced, so the
        ' next cheque starts with the same amount.
        If Me.Cls.PagoProv.importe <> 0 Then Me.txtImporte.Text = Me.Cls.PagoProv.importe
        Me.btnAgregarCheque.Image = My.Resources.add
        Me.ToolTip1.SetToolTip(Me.btnAgregarCheque, "Agregar")
        Me.ToolTip1.SetToolTip(Me.btnCancelarCheque, "Cancelar")
        Me.dgvPagoProvCheques.Enabled = True
        Me.modificandoCheque = False


        ' The following CargarCheque reads a fresh PagoProv, so its account id is 0 and a new
        ' cheque number is proposed.
        Me.Cls.PagoProv = Nothing
        CargarCheque()

    End Sub

    ''' <summary>
    ''' Only fields that hold a value are written to the controls. Zero ids and amounts, a blank
    ''' number and 1900-01-01 dates leave the controls as they are. With no account, the selection
    ''' handler is called directly to propose the next number.
    ''' </summary>
    Private Sub CargarCheque()
        With Me.Cls.PagoProv.ChequeMovimiento.Cheque
            If .banco_sucursal_cuenta_id > 0 Then
                ' Selecting the account raises SelectedIndexChanged and proposes a number, which
                ' the stored nro_cheque then overwrites when present.
                Me.cbxCuenta.SelectedValue = .banco_sucursal_cuenta_id
            Else
                Me.cbxCuenta_SelectedIndexChanged(Nothing, Nothing)
            End If

            If .nro_cheque.Trim.Length > 0 Then Me.txtNroCheque.Text = .nro_cheque
            If .importe <> 0 Then Me.txtImporte.Text = .importe
            If .fecha_emision <> #1900-01-01 00:00:00# Then Me.dtpEmision.Value = .fecha_emision
            If .vencimiento <> #1900-01-01 00:00:00# Then Me.dtpVencimiento.Value = .vencimiento
        End With

    End Sub

    ''' <summary>
    ''' Needs a current grid row. The grid is disabled so the selection cannot change until the edit
    ''' is confirmed or discarded.
    ''' </summary>
    Private Sub btnModificarCheque_Click(sender As Object, e As EventArgs) Handles btnModificarCheque.Click
        Me.modificandoCheque = True

        Me.Cls.PagoProv = DirectCast(Me.dgvPagoProvCheques.CurrentRow.DataBoundItem, pago_prov)
        Me.CargarCheque()

        Me.btnAgregarCheque.Image = My.Resources.predeterminado
        Me.ToolTip1.SetToolTip(Me.btnAgregarCheque, "Confirmar cambios")
        Me.ToolTip1.SetToolTip(Me.btnCancelarCheque, "Descartar cambios")
        Me.dgvPagoProvCheques.Enabled = False

    End Sub

    Private Sub btnQuitarCheque_Click(sender As Object, e As EventArgs) Handles btnQuitarCheque.Click
        Dim pp As DataGridViewRow

        ' Each selected row's payment is removed from lst_PagoProv; PagoProv is left pointing at
        ' the last removed row.
        For Each pp In Me.dgvPagoProvCheques.SelectedRows
            Me.Cls.PagoProv = DirectCast(pp.DataBoundItem, pago_prov)
            Me.Cls.lst_PagoProv.Remove(Me.Cls.PagoProv)
        Next
        RefrescarGrilla()

    End Sub

    Private Sub RefrescarGrilla()
        ' FindAll returns a separate list, so the filtered copy must be rebuilt after each add or
        ' remove; with no filter the grid is bound to lst_PagoProv itself and only needs
        ' ResetBindings.
        If formaPagoEditada > 0 Then Me.bgsPagoProv.DataSource = Me.Cls.lst_PagoProv.FindAll(Function(x) x.forma_pago_id = formaPagoEditada)
        Me.bgsPagoProv.ResetBindings(False)
    End Sub

    Private Sub cbxCuenta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxCuenta.SelectedIndexChanged
        If Not Me.cbxCuenta.SelectedItem Is Nothing Then
            ' GetUltimoNroCheque supplies the number proposed for the chosen account; an empty
            ' selection clears the box.
            Me.txtNroCheque.Text = Me.Cls.GetUltimoNroCheque(DirectCast(Me.cbxCuenta.SelectedItem, banco_sucursal_cuenta))
        Else
            Me.txtNroCheque.Text = ""
        End If

    End Sub
    Private Sub dtpVencimiento_Validating(sender As Object, e As CancelEventArgs) Handles dtpVencimiento.Validating
        ' The due date may equal the issue date but not fall before it; an issue date on the 10th
        ' with a due date on the 9th fails.
        If Me.dtpVencimiento.Visible AndAlso Me.dtpVencimiento.Value < Me.dtpEmision.Value Then
            Me.erpError.SetError(sender, "El pago no puede ser anterior a la emisión")
            e.Cancel = True
        Else
            Me.erpError.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub btnBuscarCheques_Click(sender As Object, e As EventArgs) Handles btnBuscarCheques.Click
        ' DlgCheque receives the cheques already attached to lst_PagoProv, together with the
        ' session and the boolean flags.
        Dim bIngreso As Boolean = True,
            dlgBuscarCheques As New DlgCheque(bIngreso,
                                              ClsVariablesSesion.Instancia,
                                              (From x In Me.Cls.lst_PagoProv Select x.ChequeMovimiento.Cheque).ToList, True,
                                              True)

        If dlgBuscarCheques.ShowDialog = DialogResult.OK Then

            ' The Tag holds either one cheque or a List(Of cheque); each picked cheque becomes a
            ' new row carrying its own amount and the current payment method.
            If dlgBuscarCheques.Tag.GetType = GetType(cheque) Then
                Me.Cls.PagoProv = Nothing

                With Me.Cls.PagoProv
                    .ChequeMovimiento.Cheque = DirectCast(dlgBuscarCheques.Tag, cheque)
                    .importe = .ChequeMovimiento.Cheque.importe
                    .Forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)
                    .forma_pago_id = .Forma_pago.id
                End With

                Me.Cls.lst_PagoProv.Add(Me.Cls.PagoProv)


            Else

                For Each chq As cheque In DirectCast(dlgBuscarCheques.Tag, List(Of cheque))
                    Me.Cls.PagoProv = Nothing

                    With Me.Cls.PagoProv
                        .ChequeMovimiento.Cheque = chq
                        .importe = .ChequeMovimiento.Cheque.importe
                        .Forma_pago = DirectCast(Me.cbxFormaPago.SelectedItem, forma_pago)
                        .forma_pago_id = .Forma_pago.id
                    End With

                    Me.Cls.lst_PagoProv.Add(Me.Cls.PagoProv)

                Next
            End If
            RefrescarGrilla()
        End If
        dlgBuscarCheques.Dispose()

    End Sub

    ''' <summary>
    ''' Own cheques show the entry panel and the modify button, and the grid sits below the panel;
    ''' third-party cheques hide both, put the grid under the add button and show the search button.
    ''' The grid height then fills what is left of GBCheque.
    ''' </summary>
    Private Sub pnlChequePropio_VisibleChanged(sender As Object, e As EventArgs) Handles pnlChequePropio.VisibleChanged
        If Me.pnlChequePropio.Visible Then
            Me.dgvPagoProvCheques.Top = Me.pnlChequePropio.Bottom + Me.dgvPagoProvCheques.Margin.Top
            Me.btnModificarCheque.Visible = True
        Else
            Me.btnModificarCheque.Visible = False
            Me.dgvPagoProvCheques.Top = Me.btnAgregarCheque.Bottom + Me.dgvPagoProvCheques.Margin.Top
        End If

        Me.btnBuscarCheques.Visible = Me.GBCheque.Visible And Not Me.pnlChequePropio.Visible

        Me.dgvPagoProvCheques.Height = Me.GBCheque.Height - Me.dgvPagoProvCheques.Top - Me.dgvPagoProvCheques.Margin.Top
    End Sub


    Private Sub dgvPagoProvCheques_Validating(sender As Object, e As CancelEventArgs) Handles dgvPagoProvCheques.Validating
        ' Applies only while the grid is visible, and counts cheque rows in the whole list, not
        ' only the filtered copy. The error goes on whichever of the add or search buttons is
        ' shown.
        If Me.dgvPagoProvCheques.Visible AndAlso Not Me.Cls.lst_PagoProv.Exists(Function(x) x.Forma_pago.tipo.ToUpper.Contains("CHEQUE")) Then
            Me.erpError.SetError(IIf(Me.btnAgregarCheque.Visible, Me.btnAgregarCheque, Me.btnBuscarCheques), "Cargue al menos un cheque")
            e.Cancel = True
        Else
            Me.erpError.SetError(Me.btnAgregarCheque, Nothing)
            Me.erpError.SetError(Me.btnBuscarCheques, Nothing)
        End If
    End Sub

    Private Sub cmsCheques_Opening(sender As Object, e As CancelEventArgs) Handles cmsCheques.Opening
        ' The menu stays closed with no selection; modify is enabled only when exactly one row is
        ' selected.
        If Me.dgvPagoProvCheques.SelectedRows.Count = 0 Then e.Cancel = True Else Me.btnModificarCheque.Enabled = Me.dgvPagoProvCheques.SelectedRows.Count = 1

    End Sub

#End Region


End Class
