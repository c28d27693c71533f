' Collects one purchase-order line for a given product: quantity, VAT rate and cost. The
' constructor stores the product, and Load styles the form, fills the VAT list and prefills code,
' description and cost. The add button runs every Validating handler through ValidateChildren, and
' only when all pass does it copy the values into the public fields, put the product in Tag and
' close with OK. Escape or cancel close without setting OK, so callers should read the fields only
' on an OK result.
Imports modEntities

Public Class FrmIngresarOrdCompraLinea

    Private Product As producto
    Public nudCantidad As Decimal
    Public IvaProducto As Decimal
    Public CostoProducto As Decimal


    Public Sub New(prod As producto)
        InitializeComponent()
        ' Lets the form's KeyPress handler see Escape before the focused control does.
        Me.KeyPreview = True
        Me.Product = prod
    End Sub

    Private Sub FrmIngresar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        modEstilos.ClsEstilo.AplicarEstilo(Me, modEntities.ClsVariablesSesion.Instancia())

        cbxIvaProducto.DataSource = ClsEnumerados.Instancia.lst_iva(True)

        PrecargarValores()
    End Sub

    Private Sub FrmIngresar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    Private Sub PrecargarValores()
        With Me.Product
            txtCodigoProducto.Text = .cod_bar
            txtDescProd.Text = .descripcion
            txtCostoProducto.Text = .vCostoBruto
        End With
    End Sub

#Region "Validaciones"

    Private Sub txtCostoProducto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtCostoProducto.Validating
        ' Requiring numeric text here is what lets CDec convert the cost at the add button.
        If txtCostoProducto.Text.Length = 0 OrElse Not IsNumeric(txtCostoProducto.Text) Then
            ErrorProvider1.SetError(txtCostoProducto, "Ingrese el costo del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtCostoProducto, Nothing)
        End If
    End Sub

    Private Sub txtDescProd_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDescProd.Validating
        If txtDescProd.Text.Length = 0 Then
            ErrorProvider1.SetError(txtDescProd, "Ingrese la descripción del producto.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(txtDescProd, Nothing)
        End If
    End Sub

    Private Sub numCant_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles numCant.Validating
        ' Only zero is rejected here; any lower bound beyond that comes from the control's own
        ' Minimum.
        If numCant.Value = 0 Then
            ErrorProvider1.SetError(numCant, "La cantidad debe ser mayor que cero.")
            e.Cancel = True
        Else
            ErrorProvider1.SetError(numCant, Nothing)
        End If
    End Sub

#End Region

    Private Sub btnAgregarProducto_Click(sender As Object, e As EventArgs) Handles btnAgregarProducto.Click
        ' If any handler sets Cancel, this returns False and the dialog stays open with its error
        ' marks.
        If ValidateChildren() Then
            Me.Tag = Me.Product
            Me.nudCantidad = numCant.Value
            Me.IvaProducto = CDec(cbxIvaProducto.Text)
            Me.CostoProducto = CDec(txtCostoProducto.Text)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancelarProducto_Click(sender As Object, e As EventArgs) Handles btnCancelarProducto.Click
        Me.Close()
    End Sub

End Class
