' Drives the product price-update form: it shows or hides the rounding, amount-type and category
' controls and toggles the Calcular and Actualizar buttons from the chosen operation and from
' whether promotion or calculation mode is selected. It also validates the amount box and fills
' the stock-branch selector. ConfigurarPantalla tests its conditions in a fixed order and only the
' first match applies. The stock checkbox and the branch combo share one rule: value 0 stands for
' "(Todas)" and is restored whenever stock filtering is switched off.
Imports System.ComponentModel
Imports modEntities.ClsEnumerados
Imports modEntities.ClsVariablesSesion
Imports modFiscal.ClsCotizacion
Imports modFunciones.FuncBasesDatos
Imports modFunciones.FuncNumeric
Imports MySql.Data.MySqlClient
Imports modFunciones
Imports modEntities
Imports modFunciones.FuncUtiles
Imports modStock

Partial Public Class FrmActualizacionPreciosProd
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Branch order matters: "MODIFICAR" is checked with promotion, then with the COSTO BRUTO,
    ''' PRECIO VENTA and MAYORISTA calculation types, then with IVA or CODIGO, and only then falls
    ''' to the general MODIFICAR branch, so a new special case must go before it. Except for the
    ''' FIJAR and CALCULAR PRECIO VTA operations, every branch enables Calcular and disables
    ''' Actualizar, so calculating comes before updating.
    ''' </summary>
    Private Sub ConfigurarPantalla()

        cbxOperacion.Enabled = True
        If cbxOperacion.Text.ToUpper = "MODIFICAR" And rbtnPromocion.Checked Then 'promocion
            pnlRedondeo.Visible = False
            cbxImporteTipo.Visible = False
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        ElseIf (cbxOperacion.Text.ToUpper = "INCREMENTAR" Or cbxOperacion.Text.ToUpper = "DISMINUIR") And rbtnPromocion.Checked Then
            pnlRedondeo.Visible = True
            cbxImporteTipo.Visible = True
            cbxImporteTipo.SelectedIndex = 0
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        ElseIf (cbxOperacion.Text.ToUpper = "INCREMENTAR" Or cbxOperacion.Text.ToUpper = "DISMINUIR") And rbtnProducoCalculo.Checked Then
            pnlRedondeo.Visible = True
            cbxImporteTipo.Visible = True
            cbxImporteTipo.SelectedIndex = 0
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        ElseIf cbxOperacion.Text.ToUpper = "MODIFICAR" And rbtnProducoCalculo.Checked AndAlso (CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "COSTO BRUTO" Or CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "PRECIO VENTA" Or CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "MAYORISTA") Then
            pnlRedondeo.Visible = False
            cbxImporteTipo.Visible = True
            ' Preselects the second amount-type entry for these calculation types, while increment
            ' and decrement start on the first.
            cbxImporteTipo.SelectedIndex = 1
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        ElseIf cbxOperacion.Text.ToUpper = "ULTIMO COSTO" Then
            pnlRedondeo.Visible = False
            cbxImporteTipo.Visible = True
            cbxImporteTipo.SelectedIndex = 1
            ' ULTIMO COSTO forces calculation mode and picks the COSTO BRUTO type by looking up
            ' its id in the shared type list.
            rbtnProducoCalculo.Checked = True
            cbxTipoCalculo.SelectedValue = ClsEnumerados.Instancia.lstTipoProductoCalculo.Find(Function(x) x.tipo.ToUpper = "COSTO BRUTO").id
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        ElseIf cbxOperacion.Text.ToUpper = "MODIFICAR" AndAlso (CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "IVA" OrElse CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "CODIGO") Then
            pnlRedondeo.Visible = False
            cbxImporteTipo.Visible = False
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        ElseIf cbxOperacion.Text.ToUpper = "FIJAR PRECIO VTA" Or cbxOperacion.Text.ToUpper = "CALCULAR PRECIO VTA" Then
            pnlRedondeo.Visible = False
            pnlCategoriaModificacion.Visible = False
            tsbCalcular.Enabled = False
            tsbActualizar.Enabled = True
        ElseIf cbxOperacion.Text.ToUpper = "MODIFICAR" Then
            pnlRedondeo.Visible = False
            cbxImporteTipo.Visible = True
            cbxImporteTipo.SelectedIndex = 0
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        Else
            pnlRedondeo.Visible = True
            cbxImporteTipo.Visible = True
            cbxImporteTipo.SelectedIndex = 0
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        End If

        cbxTipoCalculo.Enabled = False
        cbxTipoPromocion.Enabled = False

        ' Only the combo for the active mode, calculation or promotion, can be edited.
        cbxTipoCalculo.Enabled = rbtnProducoCalculo.Checked
        cbxTipoPromocion.Enabled = rbtnPromocion.Checked
        ' Runs after all visibility changes, so the layout reflects the final set of shown panels.
        redimensionarControles()
    End Sub

    ''' <summary>
    ''' A calculation type whose formacalculo is "Texto" accepts any non-blank text. Every other
    ''' case, including no selected type, requires IsNumeric text. e.Cancel is never set, so the
    ''' error icon marks the box but focus can still leave it.
    ''' </summary>
    Private Sub txtImporte_Validating(sender As Object, e As CancelEventArgs) Handles txtImporte.Validating
        Dim tipoCalculo As tipo_producto_calculo = TryCast(cbxTipoCalculo.SelectedItem, tipo_producto_calculo)
        'Si es un tipo de calculo de texto
        If tipoCalculo IsNot Nothing AndAlso tipoCalculo.formacalculo.ToUpper = "Texto".ToUpper Then
            'Validar que no este vacio
            If String.IsNullOrWhiteSpace(txtImporte.Text) Then
                ErrorProvider2.SetError(txtImporte, "Indique un valor correcto.")
                Return
            Else
                ErrorProvider2.SetError(txtImporte, Nothing)
            End If
            Return
        End If

        If Not IsNumeric(txtImporte.Text) Then
            ErrorProvider2.SetError(txtImporte, "Indique un porcentaje correcto.")
            Exit Sub
        End If
        ErrorProvider2.SetError(txtImporte, Nothing)
    End Sub
    Private Sub CargarSucursalesStock()
        Dim vLstSucursal As New List(Of sucursal)
        vLstSucursal.Add(New sucursal With {.id = 0, .nombre = "(Todas)"})
        ' Takes depots of sector type VENTA in the session's company and maps each to its branch.
        ' GroupBy on id keeps one branch when several depots share it, so two VENTA depots in
        ' branch 3 yield one entry. Branches are ordered by nro after the leading "(Todas)" item.
        vLstSucursal.AddRange((From d In ClsEnumerados.Instancia.lst_Deposito
                               Where d.vSectorTipo = "VENTA" AndAlso d.Sector.Sucursal.empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                               Select d.Sector.Sucursal).GroupBy(Function(s) s.id).Select(Function(g) g.First).OrderBy(Function(s) s.nro).ToList)
        With cbxSucursalStock
            .ValueMember = "id"
            .DisplayMember = "nombre"
            .DataSource = vLstSucursal
            ' Starts on "(Todas)", and the combo is enabled only while stock filtering is checked.
            .SelectedValue = 0
            .Enabled = chkProductoEnStock.Checked
        End With
    End Sub
    Private Sub chkProductoEnStock_CheckedChanged(sender As Object, e As EventArgs) Handles chkProductoEnStock.CheckedChanged
        cbxSucursalStock.Enabled = chkProductoEnStock.Checked
        ' Unchecking returns the selection to id 0 so no leftover branch stays selected.
        If Not chkProductoEnStock.Checked Then cbxSucursalStock.SelectedValue = 0
    End Sub
End Class
