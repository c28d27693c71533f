' FrmFacturaLineaPrecio: the amount of an invoice line in one currency. It hands back in Tag the
' factura_linea_precio (new, or the one handed over, modified) with the currency and amount, and
' conciliated as the line's invoice.
Imports modEntities
Imports modFunciones.FuncUtiles

Public Class FrmFacturaLineaPrecio

    ''' <summary>
    ''' The line, its existing price (Nothing when a new one is to be created) and the supplier all
    ''' come from the constructor.
    ''' </summary>
    Private linea As factura_linea
    Private precio As factura_linea_precio
    Private proveedor As proveedor

    Public Sub New(facturaLinea As factura_linea, lineaPrecio As factura_linea_precio, prov As proveedor)
        InitializeComponent()
        linea = facturaLinea
        precio = lineaPrecio
        proveedor = prov
    End Sub

    Private Sub FrmFacturaLineaPrecio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblDescripcion.Text = linea.descripcion
        With cbxMoneda
            .DisplayMember = "nombre"
            .ValueMember = "id"
            .DataSource = ClsEnumerados.Instancia.lst_Moneda
        End With
        If precio IsNot Nothing Then
            ' The combo is bound before this line, so the stored currency id can be matched
            ' against the bound list's "id" values.
            cbxMoneda.SelectedValue = precio.moneda_id
            txtImporte.Text = CStr(precio.importe)
        End If
        txtImporte.Select()
    End Sub

    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtImporte.KeyPress
        e.KeyChar = contDecimal(sender, e.KeyChar, False, 2)
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ErrorProvider1.Clear()
        If cbxMoneda.SelectedItem Is Nothing Then
            ErrorProvider1.SetError(cbxMoneda, "Seleccione la moneda")
            Return
        End If
        ' OrElse means CDec only runs on text already accepted as numeric; zero is rejected, while
        ' negative amounts pass.
        If Not IsNumeric(txtImporte.Text) OrElse CDec(txtImporte.Text) = 0 Then
            ErrorProvider1.SetError(txtImporte, "Indique el importe")
            Return
        End If
        ' Only a price created here is marked "N" in EstadoFila; a price handed in keeps its own
        ' row state.
        If precio Is Nothing Then precio = New factura_linea_precio With {.EstadoFila = "N"c}
        With precio
            .Moneda = CType(cbxMoneda.SelectedItem, moneda)
            .moneda_id = .Moneda.id
            .importe = CDec(txtImporte.Text)
            ' A line not yet attached to an invoice counts as conciliated; otherwise the price
            ' copies the invoice's flag.
            .conciliado = If(linea.Factura Is Nothing, True, linea.Factura.conciliado)
            .Factura_linea = linea
        End With
        ' The caller reads the result from Tag after an OK DialogResult.
        Tag = precio
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
