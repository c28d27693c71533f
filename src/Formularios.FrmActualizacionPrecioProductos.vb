' Recalculates price data in memory for the products selected in the grid, for one price list, and
' then reloads the grid after a successful update. ReCalcular first cuts the shared
' Cls.lstProducto down to the selected products. For each one it finds or creates either a
' calculation component of the chosen type or a promotion line. It then applies the chosen
' operation (MODIFICAR, INCREMENTAR or DISMINUIR) with the entered amount and the chosen rounding.
' A change to the sale price is passed to actualizarUtilidad so the utility percentage follows,
' and a change to utility or gross cost is passed to actualizarPrecioVta so the sale price
' follows. ActualizacionExitosa resets the calculate state and reloads the grid with the same
' selection, and the event handlers reconfigure the screen and narrow the calculation-type combo
' to suit the operation.
Imports modEntities
Imports modRecursos

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports modEntities.ClsEntitiesGeneric
Imports System.Linq.Expressions
Imports Telerik.WinControls.UI
Partial Public Class FrmActualizacionPreciosProd
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only changes objects in memory; nothing is saved here, so the caller has to persist
    ''' Cls.lstProducto afterwards.
    ''' </summary>
    Private Sub ReCalcular(idListaPrecio As Integer)
        'Actualizacion de productos por Lista de precio, se definen nuevas varibles para tomar el valor de la lista en cada eijecucion de ciclo
        'si son varibles de class el valor se sobrescribe con el último id de la lista ya que es el que queda en la varible
        Dim lstdeProductos As List(Of producto) = New List(Of producto)

        ' The amount comes from the selected tax's value when the VAT combo is visible, otherwise
        ' from the text box if it is numeric; in any other case it stays 0, and INCREMENTAR or
        ' DISMINUIR with 0 leaves values unchanged apart from rounding.
        Dim idProducto As Integer = 0
        Dim importe As Decimal = 0
        ' The raw text is kept separately because CODIGO components store text, not a number.
        Dim texto = txtImporte.Text
        If cbxIva.Visible Then
            importe = CType(cbxIva.SelectedItem, impuesto).valor
        ElseIf IsNumeric(txtImporte.Text) Then
            importe = CDec(txtImporte.Text)

        End If

        ' If no rows are selected, the loop adds nothing and Cls.lstProducto ends up empty.
        For Each dgvRow As DataGridViewRow In dgvProductos.SelectedRows
            idProducto = CInt(dgvRow.Cells("producto_id").Value)

            'Agrega a la lista de productos a calcular/actualizar solo los productos que hasn sido seleccionados en la grilla
            Dim prod As producto = Cls.lstProducto.Find(Function(p) p.id = idProducto)
            If prod IsNot Nothing Then
                ' For products with a cost component group, any operation other than fixing or
                ' calculating the sale price resets the group's list of types to update so that it
                ' holds only the selected calculation type.
                If prod.vGrupoComponenteCosto.id > 0 Then
                    If (cbxOperacion.Text.ToUpper <> "FIJAR PRECIO VTA" And cbxOperacion.Text.ToUpper <> "CALCULAR PRECIO VTA") Then
                        prod.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar.Clear()

                        Dim tipoCalculoSeleccionado = CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo)
                        If tipoCalculoSeleccionado IsNot Nothing Then
                            prod.vGrupoComponenteCosto.vListaTipoProdCalculoActualizar.Add(tipoCalculoSeleccionado)
                        End If
                    End If
                End If

                lstdeProductos.Add(prod)
            End If
        Next
        ' The shared list now holds only the selected products. ActualizacionExitosa later depends
        ' on this when it looks up each selected row's id in it.
        Cls.lstProducto = lstdeProductos

        For Each productos As producto In Cls.lstProducto
            productos.listaPrecioId = idListaPrecio

            ' Calculation-component mode; the promotion branch below handles rbtnPromocion.
            If (Me.rbtnProducoCalculo.Checked) Then
                Dim prodcalc As New producto_calculo
                Dim horaDefault As Boolean = False
                Dim tipoProdCalculo As New tipo_producto_calculo
                tipoProdCalculo = CType(Me.cbxTipoCalculo.SelectedItem, tipo_producto_calculo)
                ' An existing component of the selected type is reused. Otherwise a new row is
                ' created with state "N" and currency 1, linked to the searched provider for the
                ' "CODIGO PROV" identifier or else to this price list, and horaDefault records
                ' that it was created here.
                If productos.lstProductoCalculo.Count > 0 AndAlso productos.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = tipoProdCalculo.id) IsNot Nothing Then
                    prodcalc = productos.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = tipoProdCalculo.id)
                Else
                    prodcalc.producto_id = productos.id
                    prodcalc.tipo_producto_calculo_id = tipoProdCalculo.id
                    prodcalc.moneda_id = 1
                    prodcalc.EstadoFila = "N"c
                    horaDefault = True
                    If (tipoProdCalculo.vIdentificador = "CODIGO PROV") Then
                        prodcalc.proveedor_id = Cls.ProveedorBuscar.id
                    Else
                        prodcalc.lista_precio_id = idListaPrecio
                    End If
                    productos.lstProductoCalculo.Add(prodcalc)

                End If
                ' For IVA-type components, the additional VAT type is copied from the selected
                ' tax.
                If tipoProdCalculo.tipo = "IVA" Then
                    Dim impuestoSeleccionado As New impuesto
                    impuestoSeleccionado = CType(Me.cbxIva.SelectedItem, impuesto)

                    prodcalc.vTipoIvaAdic = impuestoSeleccionado.vTipoIvaAdic
                End If

                ' The "ultimo costo" operation makes no change in this mode.
                If (cbxOperacion.Text.ToLower <> "ultimo costo") Then
                    If (cbxOperacion.Text.ToUpper = "MODIFICAR") Then
                        ' MODIFICAR: a new sale price goes through actualizarUtilidad so the
                        ' utility follows it. Utility or gross cost goes through
                        ' actualizarPrecioVta so the sale price follows. CODIGO stores the raw
                        ' text, and any other type takes the amount as is. MODIFICAR results are
                        ' not rounded.
                        If prodcalc.Tipo_producto_calculo.tipo.ToUpper = "PRECIO VENTA" Then
                            actualizarUtilidad(prodcalc, productos, importe, idListaPrecio, "MODIFICAR")
                        ElseIf prodcalc.Tipo_producto_calculo.tipo = "UTILIDAD" OrElse prodcalc.Tipo_producto_calculo.tipo = "COSTO BRUTO" Then
                            actualizarPrecioVta(prodcalc, productos, importe, idListaPrecio, "MODIFICAR")
                        ElseIf tipoProdCalculo.tipo = "CODIGO" Then
                            prodcalc.texto = texto
                        Else
                            prodcalc.importe = importe
                        End If
                    Else
                        ' A new sale-price row starts at 0, so it is seeded with the product's
                        ' computed sale price before a percentage is applied. Products whose price
                        ' is computed are reseeded the same way.
                        If prodcalc.Tipo_producto_calculo.tipo = "PRECIO VENTA" And prodcalc.EstadoFila = "N" Then
                            prodcalc.importe = productos.ObtenerPrecioVta(productos.lstProductoCalculo, False, 0, idListaPrecio)
                        End If
                        If productos.v_EsPrecioCalculado AndAlso prodcalc.Tipo_producto_calculo.tipo = "PRECIO VENTA" Then
                            prodcalc.importe = productos.ObtenerPrecioVta(productos.lstProductoCalculo, False, 0, idListaPrecio)
                        End If

                        ' A newly created Importe-type component with value 0 cannot be scaled by
                        ' INCREMENTAR or DISMINUIR. It is removed again, the product is recorded
                        ' once (by id) in lstProdSinComponente, and rounding is skipped for it.
                        If horaDefault AndAlso prodcalc.importe = 0 AndAlso (prodcalc.Tipo_producto_calculo.formacalculo.ToUpper = "Importe".ToUpper) Then
                            If (cbxOperacion.Text.ToUpper = "INCREMENTAR") OrElse (cbxOperacion.Text.ToUpper = "DISMINUIR") Then
                                productos.lstProductoCalculo.Remove(prodcalc)
                                If lstProdSinComponente.Exists(Function(x) x.id = productos.id) Then
                                Else
                                    lstProdSinComponente.Add(productos)
                                End If
                                Continue For
                            End If
                        End If
                        ' A Porcentaje form adds points, so 10 plus 5 gives 15. The other types
                        ' scale proportionally, so 200 increased by 5 gives 210. Sale price and
                        ' utility/gross cost are routed to the helpers, which also adjust the
                        ' linked component.
                        If cbxOperacion.Text.ToUpper = "INCREMENTAR" Then
                            'Operador->INCREMENTAR
                            If prodcalc.Tipo_producto_calculo.formacalculo = "Porcentaje" Then
                                prodcalc.importe += importe
                            ElseIf prodcalc.Tipo_producto_calculo.tipo.ToUpper = "PRECIO VENTA" Then
                                actualizarUtilidad(prodcalc, productos, importe, idListaPrecio, "INCREMENTAR")
                            ElseIf prodcalc.Tipo_producto_calculo.tipo = "UTILIDAD" OrElse prodcalc.Tipo_producto_calculo.tipo = "COSTO BRUTO" Then
                                actualizarPrecioVta(prodcalc, productos, importe, idListaPrecio, "INCREMENTAR")
                            Else
                                prodcalc.importe = prodcalc.importe + ((prodcalc.importe * importe) / 100)
                            End If
                        ElseIf cbxOperacion.Text.ToUpper = "DISMINUIR" Then
                            'Operador->DISMINUIR
                            If prodcalc.Tipo_producto_calculo.formacalculo = "Porcentaje" Then
                                prodcalc.importe -= importe
                            ElseIf prodcalc.Tipo_producto_calculo.tipo.ToUpper = "PRECIO VENTA" Then
                                actualizarUtilidad(prodcalc, productos, importe, idListaPrecio, "DISMINUIR")
                            ElseIf prodcalc.Tipo_producto_calculo.tipo = "UTILIDAD" OrElse prodcalc.Tipo_producto_calculo.tipo = "COSTO BRUTO" Then
                                actualizarPrecioVta(prodcalc, productos, importe, idListaPrecio, "DISMINUIR")
                            Else
                                prodcalc.importe = prodcalc.importe - ((prodcalc.importe * importe) / 100)
                            End If
                        End If

                        ' Rounding: rbtCercano uses Math.Round to 0 decimals, which by default
                        ' rounds midpoints to even (12.5 becomes 12, 13.5 becomes 14). rbtArriba
                        ' rounds up (12.3 becomes 13, 12.0 stays 12). rbtAbajo uses Int, which
                        ' floors (12.7 becomes 12, -12.3 becomes -13). rbtNoRedondear keeps 2
                        ' decimals.
                        If Me.rbtCercano.Checked Then
                            prodcalc.importe = Math.Round(prodcalc.importe, 0)
                        ElseIf Me.rbtArriba.Checked Then
                            prodcalc.importe = IIf(prodcalc.importe > Int(prodcalc.importe), Int(prodcalc.importe) + 1, Int(prodcalc.importe))
                        ElseIf Me.rbtAbajo.Checked Then
                            prodcalc.importe = Int(prodcalc.importe)
                        ElseIf Me.rbtNoRedondear.Checked Then
                            prodcalc.importe = Math.Round(prodcalc.importe, 2)
                        End If

                    End If
                End If

            ElseIf (Me.rbtnPromocion.Checked) Then

                ' Promotion mode reuses the product's line for the selected promotion or creates
                ' one. A new line's tipo comes from the PROMOCION_LINEA_TIPO parameter, which
                ' defaults to PORCENTAJE.
                Dim promolinea As New promocion_linea
                Dim promocionId As Integer = CInt(Me.cbxTipoPromocion.SelectedValue)

                If productos.lst_Promocion_linea.Count > 0 AndAlso productos.lst_Promocion_linea.Find(Function(x) x.promocion_id = promocionId) IsNot Nothing Then
                    promolinea = productos.lst_Promocion_linea.Find(Function(x) x.promocion_id = promocionId)
                Else
                    promolinea.producto_id = productos.id
                    promolinea.promocion_id = promocionId
                    promolinea.descripcion = productos.descripcion + " - " + Me.cbxTipoPromocion.Text
                    promolinea.tipo = parametro.GetValor("PROMOCION_LINEA_TIPO", "PORCENTAJE", "Los valores pueden ser PORCENTAJE O IMPORTE. Indica como trabaja con promociones para las lists de precio.")
                    productos.lst_Promocion_linea.Add(promolinea)
                End If

                ' Exit Sub ends the whole loop, so products after this one are not processed. A
                ' line created just above stays in the product's list, and the error is shown on
                ' the operation combo.
                If cbxOperacion.Text.ToLower = "ultimo costo" Then
                    Me.ErrorProvider2.SetError(cbxOperacion, "Indique operación válida (Incrementar | Disminuir | Modificar).")
                    Exit Sub
                End If


                ' MODIFICAR: a PORCENTAJE line stores the amount as the discount. An IMPORTE line
                ' treats the amount as the promotional price, so a sale price of 500 and an amount
                ' of 450 give a discount of 50. This result is not rounded.
                If Me.cbxOperacion.Text.ToUpper = "MODIFICAR" Then
                    If promolinea.tipo.ToUpper = "PORCENTAJE" Then
                        promolinea.descuento = importe
                    ElseIf promolinea.tipo.ToUpper = "IMPORTE" Then
                        promolinea.descuento = productos.ObtenerPrecioVta(productos.lstProductoCalculo, False, 0, idListaPrecio) - importe
                    End If
                Else
                    ' A percentage discount is scaled, so 10 increased by 20 gives 12.
                    If promolinea.tipo.ToLower = "porcentaje" Then
                        promolinea.descuento = IIf(Me.cbxOperacion.Text.ToUpper = "INCREMENTAR", promolinea.descuento * (1 + importe / 100), promolinea.descuento * (1 - importe / 100))
                    ElseIf promolinea.tipo.ToLower = "importe" Then
                        ' dtoimporte is the current promotional price. For example, a price of 500
                        ' with a discount of 50 gives 450. INCREMENTAR by 10 raises the
                        ' promotional price to 495, so the discount becomes 5.
                        Dim dtoimporte As Decimal = productos.ObtenerPrecioActual(productos, idListaPrecio) - promolinea.descuento
                        promolinea.descuento = IIf(Me.cbxOperacion.Text.ToUpper = "INCREMENTAR", productos.ObtenerPrecioActual(productos, idListaPrecio) - (dtoimporte * (1 + importe / 100)), productos.ObtenerPrecioActual(productos, idListaPrecio) - (dtoimporte * (1 - importe / 100)))
                    End If

                    If Me.rbtCercano.Checked Then
                        promolinea.descuento = Math.Round(promolinea.descuento, 0)
                    ElseIf Me.rbtArriba.Checked Then
                        promolinea.descuento = IIf(promolinea.descuento > Int(promolinea.descuento), Int(promolinea.descuento) + 1, Int(promolinea.descuento))
                    ElseIf Me.rbtAbajo.Checked Then
                        promolinea.descuento = Int(promolinea.descuento)
                    ElseIf Me.rbtNoRedondear.Checked Then
                        promolinea.descuento = Math.Round(promolinea.descuento, 2)
                    End If
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' Applies the operation to the sale-price component. When the product's price is computed or
    ''' it has a UTILIDAD component, the utility is then reset to the markup over cost plus taxes,
    ''' (price - cost) * 100 / cost. For example, a cost of 80 and a price of 100 give 25. The
    ''' update is skipped when the cost is 0 to avoid dividing by zero.
    ''' </summary>
    Private Sub actualizarUtilidad(ByRef pc As producto_calculo, ByRef p As producto, importeSeleccionado As Decimal, idListaPrecio As Integer, operacion As String)
        ' The original price is kept so difImporte can measure the change.
        Dim prcio_listaOrig As Decimal = pc.importe
        If operacion = "INCREMENTAR" Then
            pc.importe += ((pc.importe * importeSeleccionado) / 100)
        ElseIf operacion = "DISMINUIR" Then
            pc.importe -= ((pc.importe * importeSeleccionado) / 100)
        ElseIf operacion = "MODIFICAR" Then
            pc.importe = importeSeleccionado
        End If
        Dim difImporte As Decimal = pc.importe - prcio_listaOrig
        If (p.v_EsPrecioCalculado(idListaPrecio) OrElse p.lstProductoCalculo.Exists(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "UTILIDAD")) Then
            If pc.Tipo_producto_calculo.tipo.ToUpper = "PRECIO VENTA" Then
                Dim prodx = p.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "UTILIDAD")
                If prodx IsNot Nothing Then
                    Dim costoNeto As Decimal = 0
                    ' The cost used comes from the product's cost plus taxes for this price list.
                    costoNeto = p.obtenerCostoMasImpuestos(p, idListaPrecio)
                    'Se calcula precio sin occ, en esta instancia 
                    difImporte = pc.importe - costoNeto
                    If costoNeto <> 0 Then
                        prodx.importe = ((difImporte * 100) / costoNeto)
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the operation to a UTILIDAD or COSTO BRUTO component. When the price is not computed
    ''' or a sale-price component exists, the sale price is rederived. For UTILIDAD it is cost * (1
    ''' + utility / 100), so a cost of 80 with a utility of 25 gives 100. For COSTO BRUTO it takes
    ''' the product's vPrecioVta.
    ''' </summary>
    Private Sub actualizarPrecioVta(ByRef pc As producto_calculo, ByRef p As producto, importeSeleccionado As Decimal, idListaPrecio As Integer, operacion As String)
        If operacion = "INCREMENTAR" Then
            pc.importe += ((pc.importe * importeSeleccionado) / 100)
        ElseIf operacion = "DISMINUIR" Then
            pc.importe -= ((pc.importe * importeSeleccionado) / 100)
        ElseIf operacion = "MODIFICAR" Then
            pc.importe = importeSeleccionado
        End If
        If ((Not p.v_EsPrecioCalculado(idListaPrecio)) OrElse p.lstProductoCalculo.Exists(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "PRECIO VENTA")) Then
            If pc.Tipo_producto_calculo.tipo.ToUpper = "UTILIDAD" OrElse pc.Tipo_producto_calculo.tipo.ToUpper = "COSTO BRUTO" Then
                Dim prodx = p.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo.ToUpper = "PRECIO VENTA")
                If prodx IsNot Nothing Then
                    If pc.Tipo_producto_calculo.tipo.ToUpper = "UTILIDAD" Then
                        Dim costoNeto As Decimal = 0
                        costoNeto = p.obtenerCostoMasImpuestos(p, idListaPrecio)

                        ' A utility of 0 leaves the sale price as it was instead of setting it
                        ' equal to the cost.
                        If pc.importe <> 0 Then
                            prodx.importe = costoNeto + ((costoNeto * pc.importe) / 100)
                        End If
                    ElseIf pc.Tipo_producto_calculo.tipo.ToUpper = "COSTO BRUTO" Then
                        prodx.importe = p.vPrecioVta
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called after a successful save. The message depends on whether the update was scheduled
    ''' (ProgramarActualizacion), and mostrarMensaje = False suppresses it.
    ''' </summary>
    Private Sub ActualizacionExitosa(Optional mostrarMensaje As Boolean = True)
        If mostrarMensaje Then
            If ProgramarActualizacion = False Then
                MessageBox.Show("Se han actualizado los precios de los productos.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Los datos se guardaron correctamente.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        'si es nuevo se pone en FALSO
        Me.tsbCalcular.Text = "Calcular"
        ' Returns the toolbar button to its initial "Calcular" state.
        Me.flag_calcular = False

        Dim lstProductos As New List(Of producto)
        For Each row As DataGridViewRow In dgvProductos.SelectedRows
            ' First throws if a selected row's id is missing from Cls.lstProducto. After
            ' ReCalcular the list holds exactly the selected products, so each lookup succeeds.
            lstProductos.Add((From x In Cls.lstProducto Where x.id = CType(row, DataGridViewRow).Cells("producto_id").Value).First)
        Next

        ' Reloads the grid with only the previously selected products.
        btnBuscar_Click(Nothing, Nothing, lstProductos)

        ' Actualizar stays disabled until a new calculation is done.
        tsbActualizar.Enabled = False
    End Sub

    Private Sub rbtnPromocion_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnPromocion.CheckedChanged
        ConfigurarPantalla()
        ' The price-list combo is only reconfigured when more than one active price list exists.
        If ClsEnumerados.Instancia.lstListaPrecioActivas.Count > 1 Then
            ConfigurarComboLista(True)
        End If
    End Sub
    Private Sub cbxTipoCalculo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxTipoCalculo.SelectionChangeCommitted
        ConfigurarPantalla()
    End Sub

    ''' <summary>
    ''' Handles changes to cbxOperacion despite its name.
    ''' </summary>
    Private Sub cbxTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxOperacion.SelectedIndexChanged
        ConfigurarPantalla()

        ' INCREMENTAR and DISMINUIR in either mode hide the IVA and CODIGO types, which the
        ' scaling code cannot apply to.
        If ((cbxOperacion.Text.ToUpper = "INCREMENTAR" Or cbxOperacion.Text.ToUpper = "DISMINUIR") And rbtnPromocion.Checked) _
            Or ((cbxOperacion.Text.ToUpper = "INCREMENTAR" Or cbxOperacion.Text.ToUpper = "DISMINUIR") And Me.rbtnProducoCalculo.Checked) Then
            ' Replacing the DataSource resets the combo's items and selection.
            cbxTipoCalculo.DataSource = ClsEnumerados.Instancia.lstTipoProductoCalculo.FindAll(Function(x) x.tipo <> "IVA" AndAlso x.tipo <> "CODIGO")
        ElseIf cbxOperacion.Text.ToUpper = "MODIFICAR" And rbtnProducoCalculo.Checked _
            AndAlso (CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "COSTO BRUTO" _
                     Or CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "PRECIO VENTA" _
                     Or CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).tipo.ToUpper = "MAYORISTA") Then
            ' MODIFICAR in calculation mode restores the full list of types when the current type
            ' is gross cost, sale price or MAYORISTA.
            cbxTipoCalculo.DataSource = ClsEnumerados.Instancia.lstTipoProductoCalculo
        End If

        If ClsEnumerados.Instancia.lstListaPrecioActivas.Count > 1 Then
            ConfigurarComboLista(False)
        End If
        ' The type-change handler is called directly so the category panel stays in step with the
        ' new operation.
        If pnlCategoriaModificacion.Visible Then
            cbxTipoCalculo_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub


End Class
