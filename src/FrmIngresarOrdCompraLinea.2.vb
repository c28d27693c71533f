' Collects one purchase-order line for a given product in a modal dialog. The constructor stores
' the product, and Load styles the form, fills the VAT list and prefills code, description and
' gross cost. Validating handlers block leaving a field with bad input. On Add, the quantity, VAT
' and cost are copied to public fields and the product into Tag before OK is returned, so callers
' should read them only after an OK result.
Imports System.ComponentModel
Imports modEntities
Imports modEstilos

Public Class FrmIngresarOrdCompraLinea

    Dim Product As producto

    Public nudCantidad As Decimal
    Public IvaProducto As Decimal
    Public CostoProducto As Decimal

    Public Sub New(prod As producto)

        InitializeComponent()
        Product = prod

    End Sub

    Private Sub FrmIngresar_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Lets Escape pressed in any child control reach the form's KeyPress handler and close the
        ' dialog.
        Me.KeyPreview = True

        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        cbxIvaProducto.DataSource = ClsEnumerados.Instancia.lst_iva(True)

        PrecargarValores()

    End Sub

    Private Sub FrmIngresar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = Chr(Keys.Escape) Then Me.Close()
    End Sub

    Private Sub PrecargarValores()
        With Product
            txtCodigoProducto.Text = .cod_bar
            txtDescProd.Text = .descripcion
            txtCostoProducto.Text = .vCostoBruto
        End With
    End Sub

    Private Sub txtCostoProducto_Validating(sender As Object, e As CancelEventArgs) Handles txtCostoProducto.Validating
        ' Fails on empty text or text that the current culture cannot parse as a decimal in any
        ' number style.
        If txtCostoProducto.Text.Length = 0 OrElse Not Decimal.TryParse(txtCostoProducto.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, Nothing) Then
            ErrorProvider1.SetError(txtCostoProducto, "Ingrese el costo del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtCostoProducto, Nothing)
        End If
    End Sub

    Private Sub txtDescProd_Validating(sender As Object, e As CancelEventArgs) Handles txtDescProd.Validating
        If txtDescProd.Text.Length = 0 Then
            ErrorProvider1.SetError(txtDescProd, "Ingrese la descripción del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtDescProd, Nothing)
        End If
    End Sub

    Private Sub numCant_Validating(sender As Object, e As CancelEventArgs) Handles numCant.Validating
        If numCant.Value = 0 Then
            ErrorProvider1.SetError(numCant, "La cantidad debe ser mayor que cero.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(numCant, Nothing)
        End If

    End Sub

    Private Sub btnAgregarProducto_Click(sender As Object, e As EventArgs) Handles btnAgregarProducto.Click

        ' Runs every Validating handler; if any one cancels, nothing is copied and the dialog
        ' stays open.
        If ValidateChildren() Then
            Me.Tag = Product
            nudCantidad = numCant.Value
            IvaProducto = CDec(cbxIvaProducto.Text)
            CostoProducto = CDec(txtCostoProducto.Text)
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub btnCancelarProducto_Click(sender As Object, e As EventArgs) Handles btnCancelarProducto.Click
        ' DialogResult is not set here, so a modal caller gets Cancel and the public fields keep
        ' their defaults.
        Me.Close()
    End Sub

End Class
