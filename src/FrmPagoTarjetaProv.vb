' Captures the card details of a supplier payment and shows the discount, total and instalment
' amounts derived from the payment amount given to the constructor. On load it styles the labels,
' finds its configuration record, fills the card, discount-type and service combos, clears the
' entry fields and computes the totals. Any edit to the discount, cap, instalments or discount
' type recalculates through CalcularTotales, which hands the arithmetic to shared methods of
' pago_prov_tarjeta. Callers may prefill the form with CargarPagoTarjeta. getPagoTarjeta runs
' every Validating handler before it copies the values into the PagoProvTarjeta of the given
' pago_prov.
Imports modEntities
Imports modEstilos
Imports modFunciones.FuncUtiles

Public Class FrmPagoTarjetaProv

    ''' <summary>
    ''' Only Cls.fconf is used here; it is set by ConfigurarForm and later read for the instalment
    ''' limit.
    ''' </summary>
    Dim Cls As ClsPagosProveedores = New ClsPagosProveedores
#Region "Inicializacion"
    ''' <summary> En el nombre del formulario debe ir siempre el mismo nombre de la CLase </summary>
    Private Const NombreBase As String = "FrmPagoTarjetaProv"
    ''' <summary>
    ''' The base of every calculation and the upper limit for a discount of type IMPORTE; it is
    ''' replaced only when CalcularTotales receives a nonzero amount.
    ''' </summary>
    Private importePago As Decimal

    Public Sub New(importePago As Decimal)
        InitializeComponent()
        Me.importePago = importePago
    End Sub
    Public Sub FrmPagoTarjetaProv_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        Call ClsEstilo.AplicarPropiedad(lblImporteTotal, "ForeColor", "ColorResaltado")
        ' The other three amount labels take the highlight colour that was applied to the total
        ' label.
        lblImporteDescuento.ForeColor = lblImporteTotal.ForeColor
        lblImporteCuota.ForeColor = lblImporteTotal.ForeColor
        lblImportePrimCuota.ForeColor = lblImporteTotal.ForeColor
        ' ConfigurarForm must run before CargarControles, because CargarControles reads Cls.fconf
        ' for the instalment limit.
        Call ConfigurarForm()
        Call CargarControles()
        Call LimpiarPagoTarjeta()
        Call CalcularTotales()
    End Sub
    Private Sub ConfigurarForm()
        ' Takes the first configuration entry whose nombre_form matches NombreBase in upper case.
        Cls.fconf = ClsEnumerados.Instancia.lstFormularioConfiguracion.Find(Function(x) x.nombre_form.ToUpper() = NombreBase.ToUpper())
    End Sub
    ''' <summary> Carga combos, segun datos disponibles o ingresados en las tablas </summary>
    Private Sub CargarControles()
        ' If cuotas_max is missing or not numeric, nudCuotas keeps the maximum set in the
        ' designer.
        Dim max As String = Cls.fconf.getAdicional("cuotas_max")
        If IsNumeric(max) Then nudCuotas.Maximum = CInt(max)

        With cbxTarjetaPlastico
            .ValueMember = "id"
            .DisplayMember = "vNroDescripcion"
            Dim ds As New List(Of tarjeta_plastico)
            ' The placeholder comes first so that no card is chosen at start;
            ' cbxTarjetaPlastico_Validating rejects a SelectedValue of 0.
            ds.Add(New tarjeta_plastico With {.descripcion = "(Seleccione una tarjeta...)"})
            ds.AddRange(ClsEnumerados.Instancia.lstTarjetaPlasticoActivos)
            .DataSource = ds
        End With
        Call cbxAjustaAncho(cbxTarjetaPlastico)

        ' These two literals are the only values that the visibility switch and
        ' txtDescuento_Validating compare against.
        cbxTipoDescuento.DataSource = New List(Of String) From {"IMPORTE", "PORCENTAJE"}
        Call cbxAjustaAncho(cbxTipoDescuento)

        With cbxServicio
            .ValueMember = "id"
            .DisplayMember = "descripcion"
            Dim ds As List(Of servicio) = ClsEnumerados.Instancia.lstServicio.FindAll(
                Function(x) x.vEsTipo("PROMOCION TARJETA") AndAlso
                            x.vAplicableA("PROVEEDOR"))
            ' With exactly one promotional service, it is bound, selected and locked. Otherwise a
            ' placeholder with no id set is inserted at the start of the list, and
            ' cbxServicio_Validating rejects a SelectedValue of 0 when a discount is entered.
            If ds.Count = 1 Then
                .DataSource = ds
                .SelectedValue = ds.First.id
                .Enabled = False
            Else
                Dim i As New servicio
                i.descripcion = "(Seleccionar...)"
                ds.Insert(0, i)
                .DataSource = ds
            End If
        End With
        Call cbxAjustaAncho(cbxServicio)
    End Sub

    ''' <summary> Limpia todos los controles de pago de tarjeta </summary>
    Public Sub LimpiarPagoTarjeta()
        ' Controls are written only when tarjeta_plastico_id is greater than 0, so passing a new
        ' entity goes through the empty branch.
        CargarPagoTarjeta(New pago_prov_tarjeta)
    End Sub
    ''' <summary> Carga un pago con tarjeta en las propiedades y los controles correspondientes </summary>
    ''' <param name="pp">Datos previos de un pago con tarjeta</param>
    Public Sub CargarPagoTarjeta(pp As pago_prov_tarjeta)
        With pp
            ' A card id greater than 0 marks an existing payment; otherwise the controls keep
            ' their current contents.
            If .tarjeta_plastico_id > 0 Then
                cbxTarjetaPlastico.SelectedValue = .tarjeta_plastico_id
                dtpVencimiento.Value = .vencimiento
                txtNroCupon.Text = .nro_cupon
                ' With no service id, the combo keeps the single locked service or the
                ' placeholder.
                If .servicio_id > 0 Then cbxServicio.SelectedValue = .servicio_id
                txtTopeDesc.Text = .tope
                nudCuotas.Value = .cuotas
                ' An empty discount type falls back to PORCENTAJE.
                If Not String.IsNullOrWhiteSpace(.descuento_tipo) Then cbxTipoDescuento.Text = .descuento_tipo Else cbxTipoDescuento.Text = "PORCENTAJE"
                txtDescuento.Text = .descuento
            Else
                'se deja todo sin datos
            End If
        End With
    End Sub
    ''' <summary> Toma los datos ingresados en los controles y los copia a Objetos para un posterior almacenamiento </summary>
    ''' <param name="pp">Destino de los datos ingresados en los controles </param>
    ''' <returns>Las propiedades cargadas quedan num=0 actv=1, y se copian los datos identificatorios </returns>
    Public Function getPagoTarjeta(ByRef pp As pago_prov) As Boolean
        ' ValidateChildren raises Validating on the child controls; if any handler sets e.Cancel,
        ' this returns False and pp is left untouched.
        If Me.ValidateChildren() Then
            With pp.PagoProvTarjeta
                .tarjeta_plastico_id = cbxTarjetaPlastico.SelectedValue
                .nro_cupon = txtNroCupon.Text.Trim
                .vencimiento = dtpVencimiento.Value
                .cuotas = nudCuotas.Value
                ' A non-numeric discount zeroes descuento, servicio_id and tope, so a cleared
                ' discount drops its service and cap; descuento_tipo keeps its earlier value.
                If IsNumeric(txtDescuento.Text) Then
                    .descuento_tipo = cbxTipoDescuento.Text
                    .descuento = txtDescuento.Text
                    .servicio_id = cbxServicio.SelectedValue
                    If IsNumeric(txtTopeDesc.Text) Then .tope = CDec(txtTopeDesc.Text) Else .tope = 0
                Else
                    .descuento = 0
                    .servicio_id = 0
                    .tope = 0
                End If
                ' Links the card record back to its parent payment.
                .PagoProv = pp
            End With
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary> Calcula los totales pero no actualiza los mismos en los datos respectivos, para ello hay que forzar un guardado </summary>
    ''' <param name="impPago">Opcional, si se carga 0 no cambia el actual, si se carga otro, aplica ese como el real</param>
    Public Sub CalcularTotales(Optional impPago As Decimal = 0)
        ' Zero means "keep the current amount", so this method cannot set the amount to zero.
        If impPago <> 0 Then importePago = impPago
        Dim decuento As Decimal = 0
        If IsNumeric(txtDescuento.Text) Then
            ' The cap is passed as 0 when txtTopeDesc is not numeric.
            decuento = pago_prov_tarjeta.CalcularImporteDescuento(importePago, cbxTipoDescuento.Text, txtDescuento.Text, IIf(IsNumeric(txtTopeDesc.Text), txtTopeDesc.Text, 0))
            lblImporteDescuento.Text = String.Format("{0:c}", decuento)
        Else
            ' In this branch the label shows a plain 0 rather than a currency value, and decuento
            ' stays 0 for the figures below.
            lblImporteDescuento.Text = 0
        End If
        lblImporteTotal.Text = String.Format("{0:c}", pago_prov_tarjeta.CalcularTotal(importePago, decuento))
        lblImporteCuota.Text = String.Format("{0:c}", pago_prov_tarjeta.CalcularCuota(importePago, nudCuotas.Value))
        ' The first instalment is the only figure here that takes the discount as well as the
        ' amount and the instalment count.
        lblImportePrimCuota.Text = String.Format("{0:c}", pago_prov_tarjeta.CalcularPrimeraCuota(importePago, nudCuotas.Value, decuento))
    End Sub

#End Region

#Region "Events to Calculate and Revalidate"
    Private Sub cbxTarjeta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTarjetaPlastico.SelectedIndexChanged
        ' Choosing the placeholder (value 0) resets the due date to today; a real card derives its
        ' first due date from the card and today's date.
        If cbxTarjetaPlastico.SelectedValue > 0 Then
            dtpVencimiento.Value = pago_prov_tarjeta.CalcularPrimerVencimiento(CType(cbxTarjetaPlastico.SelectedItem, tarjeta_plastico), modEntities.ClsMain.FechaHoy)
        Else
            dtpVencimiento.Value = modEntities.ClsMain.FechaHoy
        End If
    End Sub
    Private Sub cbxBanco_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub cbxPlan_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub cbxTipoDescuento_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTipoDescuento.SelectedIndexChanged
        ' Any text other than IMPORTE, including empty text, shows the percentage label and
        ' pnlDescPorc.
        If cbxTipoDescuento.Text = "IMPORTE" Then
            lblPeso.Visible = True
            lblPorcentaje.Visible = False
            pnlDescPorc.Visible = False
        Else
            lblPeso.Visible = False
            lblPorcentaje.Visible = True
            pnlDescPorc.Visible = True
        End If
        Call CalcularTotales()
    End Sub
    Private Sub Txt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDescuento.KeyPress, txtTopeDesc.KeyPress
        Call contDecimal(sender, e.KeyChar, False, 2)
    End Sub
    ''' <summary>
    ''' Recalculates on every keystroke, so intermediate text such as a lone decimal point shows a
    ''' zero discount until the text becomes numeric.
    ''' </summary>
    Private Sub txt_TextChanged(sender As Object, e As EventArgs) Handles txtDescuento.TextChanged, txtTopeDesc.TextChanged
        Call Me.CalcularTotales()
    End Sub
    Private Sub nudCuotas_ValueChanged(sender As Object, e As EventArgs) Handles nudCuotas.ValueChanged
        Call Me.CalcularTotales()
    End Sub


    Private Sub cbxTarjetaPlastico_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles cbxTarjetaPlastico.Validating
        ' Hidden controls are skipped, so a hidden card combo never blocks getPagoTarjeta.
        If cbxTarjetaPlastico.Visible AndAlso cbxTarjetaPlastico.SelectedValue = 0 Then
            ErrorProvider1.SetError(sender, "Indique la tarjeta")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub
    Private Sub nudCuotas_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles nudCuotas.Validating
        ' Blocks a payment with zero instalments when the control is shown.
        If nudCuotas.Visible AndAlso nudCuotas.Value = 0 Then
            ErrorProvider1.SetError(sender, "Indique una cuota")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub cbxTipoDescuento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cbxTipoDescuento.Validating
        ' A discount type is required only when a nonzero numeric discount has been entered.
        If cbxTipoDescuento.Visible AndAlso cbxTipoDescuento.Text = "" AndAlso IsNumeric(txtDescuento.Text) AndAlso txtDescuento.Text <> 0 Then
            ErrorProvider1.SetError(sender, "Indique el dato")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

    Private Sub txtDescuento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDescuento.Validating
        ' The error is cleared first so that only the checks below can set it again.
        ErrorProvider1.SetError(sender, Nothing)
        If txtDescuento.Visible AndAlso IsNumeric(txtDescuento.Text) Then
            If cbxTipoDescuento.Text = "IMPORTE" Then
                ' The text is converted implicitly for the comparison; with importePago 1000, a
                ' discount of 1200 is rejected and 1000 is accepted.
                If txtDescuento.Text > importePago Then
                    ErrorProvider1.SetError(sender, "El descuento no puede ser mayor al importe.")
                    e.Cancel = True
                End If
            ElseIf cbxTipoDescuento.Text = "PORCENTAJE" Then
                ' For example, 150 is rejected while 100 is accepted.
                If txtDescuento.Text > 100 Then
                    ErrorProvider1.SetError(sender, "El descuento no puede ser mayor a 100%.")
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private Sub cbxServicio_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles cbxServicio.Validating
        ' A nonzero numeric discount must name a service, so the placeholder (value 0) is
        ' rejected.
        If cbxServicio.Visible AndAlso IsNumeric(txtDescuento.Text) AndAlso txtDescuento.Text <> 0 AndAlso cbxServicio.SelectedValue = 0 Then
            ErrorProvider1.SetError(sender, "Indique el dato")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(sender, Nothing)
        End If
    End Sub

#End Region

End Class
