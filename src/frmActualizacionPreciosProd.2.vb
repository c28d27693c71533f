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


    Private Sub ConfigurarPantalla()

        cbxOperacion.Enabled = True
        ' The branch order matters. MODIFICAR with promotion and MODIFICAR with a cost type must
        ' be tested before the IVA/CODIGO case and the generic MODIFICAR case. Otherwise the later
        ' branches would take them.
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
            cbxImporteTipo.SelectedIndex = 1
            pnlCategoriaModificacion.Visible = True
            tsbCalcular.Enabled = True
            tsbActualizar.Enabled = False
        ElseIf cbxOperacion.Text.ToUpper = "ULTIMO COSTO" Then
            pnlRedondeo.Visible = False
            cbxImporteTipo.Visible = True
            cbxImporteTipo.SelectedIndex = 1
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

        ' The net effect is that each type combo is enabled only while its own radio button is
        ' checked.
        cbxTipoCalculo.Enabled = rbtnProducoCalculo.Checked
        cbxTipoPromocion.Enabled = rbtnPromocion.Checked
        redimensionarControles()
    End Sub

    ''' <summary>
    ''' Text-type calculations need only a non-blank value. Every other type must be numeric.
    ''' e.Cancel is never set, so focus can still leave the box, and the error shows only through
    ''' ErrorProvider2.
    ''' </summary>
    Private Sub txtImporte_Validating(sender As Object, e As CancelEventArgs)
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
    Private Sub txtImporte_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim tipoCalculo As New tipo_producto_calculo
        ' Keystrokes are filtered through contDecimal only for non-text calculation types. Text
        ' types accept any key.
        If Not CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).formacalculo.ToUpper = "Texto".ToUpper Then
            e.KeyChar = contDecimal(txtImporte, e.KeyChar, False, 4)
        End If
    End Sub
    Private Sub cbxListaPrecio_Validating(sender As Object, e As CancelEventArgs) Handles cbxListaPrecio.Validating

    End Sub

    Private Sub cmsProductos_Opening(sender As Object, e As CancelEventArgs)
        If dgvProductos.SelectedRows.Count > 0 Then
            btnBuscarDescripcion.Enabled = True
            btnModificarProducto.Enabled = True
            btnCopiarCod.Enabled = True
            btnCopiarCodProv.Enabled = True
            ' Price history and reverting to the previous price are offered only when exactly one
            ' row is selected.
            btnVerHistorialPrecios.Visible = dgvProductos.SelectedRows.Count = 1
            btnVolverPrecioAnt.Visible = dgvProductos.SelectedRows.Count = 1
            btnAgregarProdGrupo.Visible = MostrarBtnAgregarProdDelGrupo()
            btnQuitarGrupro.Visible = MostrarBtnAgregarProdDelGrupo()
        Else
            btnBuscarDescripcion.Enabled = False
            btnModificarProducto.Enabled = False
            btnCopiarCod.Enabled = False
            btnCopiarCodProv.Enabled = True
            btnVerHistorialPrecios.Visible = False
            btnVolverPrecioAnt.Visible = False
        End If
    End Sub
    Private Sub dgvProductos_SelectionChanged(sender As Object, e As EventArgs)

        lblCantidadProdSeleccionados.Text = "Seleccionados " & vbCrLf & "# " & dgvProductos.SelectedRows.Count
        flpModificarPrecios.Text = "Modificar Precios de " & dgvProductos.SelectedRows.Count & " Productos "

        'si listaproducto (obtenidos de la bd) tiene al menos un producto prod del grupo diferentes costos
        'y ya se hizo el proceso (flag_calcular para INCREMENTAR o DISMINUIR)
        If Cls.lstProducto.Exists(Function(x) x.vGrupoComponenteCosto.id > 0) AndAlso flag_calcular Then

            'si la operacion a realizar es incrementar o disminuis
            If cbxOperacion.Text.ToUpper = "INCREMENTAR" OrElse cbxOperacion.Text.ToUpper = "DISMINUIR" Then
                'se reinicia los productos del grupo con diferentes costos
                Cls.lstProdDelGrupoDifCostos = Nothing
                Cls.npLstGrupoProdConDifCostos = Nothing

                'recorrer el dvgProd y por cada fila seleccionada 
                Dim filasSeleccionadas = From fila As DataGridViewRow In dgvProductos.Rows
                                         Where fila.Selected

                For Each filaProducto As DataGridViewRow In dgvProductos.Rows

                    'verificamos si esta seleccionada la fila 
                    If filaProducto.Selected Then

                        Dim producto = Cls.lstProducto.Find(Function(x) CInt(filaProducto.Cells("producto_id").Value) = x.id)

                        If producto IsNot Nothing Then
                            'buscar si la fila fue pintada como error en la columna grupo por un producto del grupo diferente costo (ya que no tiene ese precio )
                            'se buscara la fila que muestra la primera actualizacion de datos del producto del grupo
                            'y en la del costo diferente
                            VerificarDifCostoEnGrilla(filaProducto, producto, filasSeleccionadas(0))
                        End If
                    Else
                        ' Rows that are not selected return to the regular row font.
                        filaProducto.DefaultCellStyle.Font = New Font(dgvProductos.DefaultCellStyle.Font.FontFamily, dgvProductos.DefaultCellStyle.Font.Size, FontStyle.Regular)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both group lists are cleared on every binding, so group cost differences are always worked
    ''' out again from the newly bound rows.
    ''' </summary>
    Private Sub dgvProductos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs)
        lblCantidadProductos.Text = "Productos" & vbCrLf & "# " & dgvProductos.RowCount
        Cls.OrdenarColumnas(dgvProductos)
        Cls.lstProdDelGrupoDifCostos = Nothing
        Cls.npLstGrupoProdConDifCostos = Nothing
        Dim existeGrupo As Boolean
        ' Stays Nothing when the list combo is hidden or has no selection.
        Dim listaPrecio
        If cbxListaPrecio.Visible AndAlso cbxListaPrecio.SelectedItem IsNot Nothing Then listaPrecio = CType(cbxListaPrecio.SelectedItem, lista_precio)

        For Each fila As DataGridViewRow In dgvProductos.Rows
            Dim prodId = CInt(fila.Cells("producto_id").Value)
            Cls.Producto = Cls.lstProducto.Find(Function(x) x.id = prodId)
            ' The lower-sale-price colour applies only when the price is not flagged as calculated
            ' for the chosen list. It also needs the stored PRECIO VENTA importe to be below
            ' vPrecioCalculado. For example, stored 90 against a calculated 100 gets
            ' colorPrecioVtaMenor.
            If Not Cls.Producto.v_EsPrecioCalculado(CInt(cbxListaPrecio.SelectedValue), Nothing) Then
                ' This match on "PRECIO VENTA" is case-sensitive, unlike the ToUpper comparisons
                ' used elsewhere in the form.
                If Cls.Producto.lstProductoCalculo.Find(Function(x) x.Tipo_producto_calculo.tipo = "PRECIO VENTA").importe < Cls.Producto.vPrecioCalculado(0, CInt(cbxListaPrecio.SelectedValue)) Then
                    fila.DefaultCellStyle.BackColor = colorPrecioVtaMenor
                End If
            End If

            ' The group check runs only when no price list is in use or the list does not depend
            ' on another list (lista_precio_depende_id = 0).
            If listaPrecio Is Nothing OrElse listaPrecio.lista_precio_depende_id = 0 Then
                'se verifica si existe un producto del grupo con componente costos diferentes
                Call VerificarDifCostoEnGrilla(fila, Cls.Producto)
            End If
            If Not existeGrupo AndAlso Cls.Producto.vTieneGrupoAsignado Then existeGrupo = True
        Next

        'se ocuta la columna de grupo los producto no tienen grupo
        vGrupo.Visible = existeGrupo
    End Sub
    ''' <summary>
    ''' Marks a row whose product belongs to a cost-component group (vGrupoComponenteCosto.id &gt;
    ''' 0) where members differ in component costs. The first member checked runs the group
    ''' comparison. It and every member of its group are then added to lstProdDelGrupoDifCostos, so
    ''' later members skip the comparison.
    ''' </summary>
    Private Sub VerificarDifCostoEnGrilla(row As DataGridViewRow, Producto As producto, Optional ByRef PrimeraFilaSelec As DataGridViewRow = Nothing, Optional listaPrecio As lista_precio = Nothing)

        'se busca si existe en la lista (solo prod seleccionados en la grilla donde se pintaran su hay productos con menor precio a causa de costos diferentes
        Dim ped = row.Cells(producto_id.Index).Value
        Dim estiloFuente As FontStyle = FontStyle.Regular
        Dim primeraFilaProdGrpoCostoDif
        'Si el producto no se ha verificado para el proceso
        If Not Cls.lstProdDelGrupoDifCostos.Exists(Function(x) x.id = ped) AndAlso Producto.vGrupoComponenteCosto.id > 0 Then
            'Buscar (en todos) los productos del mismo grupo 
            Dim lstProdGrupo = Cls.lstProducto.FindAll(Function(x) x.vGrupoComponenteCosto.id = Producto.vGrupoComponenteCosto.id)
            If lstProdGrupo IsNot Nothing Then
                'buscar si hay productos con diferente costo de componentes
                Dim npListaCostosDif = ClsProducto.BuscarDiferenciasEnCostoEnGrupoProd(Producto, lstProdGrupo, listaPrecio)
                'Hay diferencias
                If npListaCostosDif.Count > 0 Then
                    'se almacena en la lista de (prod. con menor precio del grupo )  producto que origino el mismo
                    Cls.lstProdDelGrupoDifCostos.Add(Producto)
                    Dim grupoPordDifCosto As New producto_grupo_linea
                    grupoPordDifCosto.producto_id = Producto.id
                    grupoPordDifCosto.producto_grupo_id = Producto.vGrupoComponenteCosto.id
                    grupoPordDifCosto.npDifEnComponetesCostos = npListaCostosDif
                    Cls.npLstGrupoProdConDifCostos.Add(grupoPordDifCosto)
                    Cls.lstProdDelGrupoDifCostos.AddRange(lstProdGrupo)
                End If
            End If
        End If

        'Si existe en la lista de productos del grupo con comp diferente costos
        If Cls.lstProdDelGrupoDifCostos.Exists(Function(x) x.id = ped) Then

            Dim errorPoridCosto = ""
            Dim lstComponenteDifc As List(Of String) = New List(Of String)
            Dim tipoOper = cbxOperacion.Text.ToUpper
            Dim tipoCalculo = CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo)
            'obtener la lista de producto
            Dim productoDifCostoGrupo = Cls.npLstGrupoProdConDifCostos.Find(Function(x) x.producto_id = Producto.id)
            If productoDifCostoGrupo IsNot Nothing Then lstComponenteDifc = productoDifCostoGrupo.npDifEnComponetesCostos
            errorPoridCosto = "Hay productos del grupo " & Producto.vNombreGrupoComponenteCosto & " con " & String.Join("|", lstComponenteDifc) & " diferente."
            If flag_calcular Then
                'calculo  manual incremetar or disminuir
                If tipoOper = "INCREMENTAR" OrElse tipoOper = "DISMINUIR" Then
                    If lstComponenteDifc.Exists(Function(x) x = tipoCalculo.tipo) Then
                        Dim primeraFilaProd = "primer producto"
                        primeraFilaProdGrpoCostoDif = Cls.lstProdDelGrupoDifCostos.Find(Function(x) x.id = Producto.vGrupoComponenteCosto.producto_costo_principal_id)
                        If primeraFilaProdGrpoCostoDif IsNot Nothing Then primeraFilaProd = "prod.: " & primeraFilaProdGrpoCostoDif.descripcion
                        errorPoridCosto = "Hay productos del grupo " & Producto.vNombreGrupoComponenteCosto & " con " & tipoCalculo.tipo & " diferente." & vbCrLf & "Se tomara el valor del " & primeraFilaProd & " para todos los productos del grupo."
                    End If
                End If
            End If
            row.Cells(vGrupo.Index).ErrorText = errorPoridCosto

            ' A struck-out font marks a row that is not the group's principal cost product. It
            ' tells the user that its calculated value is replaced by the principal product's
            ' value.
            If primeraFilaProdGrpoCostoDif IsNot Nothing AndAlso primeraFilaProdGrpoCostoDif.id <> row.Cells(producto_id.Index).Value Then
                estiloFuente = FontStyle.Strikeout
            End If

            If cbxTipoCalculo.SelectedItem IsNot Nothing Then
                Dim titCalculo As String = CType(cbxTipoCalculo.SelectedItem, tipo_producto_calculo).vDescripcionCompletaColumna
                ' The column object exists only to build the name. The font is changed only when
                ' the grid already holds a "colCalculo_" column for the chosen calculation type.
                Dim col As New DataGridViewColumn
                col.Name = "colCalculo_" & titCalculo
                If dgvProductos.Columns.Contains(col.Name) Then
                    row.Cells(col.Name).Style.Font = New Font(dgvProductos.DefaultCellStyle.Font.FontFamily, dgvProductos.DefaultCellStyle.Font.Size, estiloFuente)
                End If
            End If
        Else
            row.Cells(vGrupo.Index).ErrorText = ""
        End If
    End Sub
    Private Sub CargarSucursalesStock()
        Dim vLstSucursal As New List(Of sucursal)
        ' Id 0 stands for "(Todas)", meaning no branch filter.
        vLstSucursal.Add(New sucursal With {.id = 0, .nombre = "(Todas)"})
        ' Branches come from VENTA-sector deposits of the session's company. They are grouped by
        ' id because several deposits can share one branch, then ordered by nro.
        vLstSucursal.AddRange((From d In ClsEnumerados.Instancia.lst_Deposito
                               Where d.vSectorTipo = "VENTA" AndAlso d.Sector.Sucursal.empresa_id = ClsVariablesSesion.Instancia.Empresa.id
                               Select d.Sector.Sucursal).GroupBy(Function(s) s.id).Select(Function(g) g.First).OrderBy(Function(s) s.nro).ToList)
        With cbxSucursalStock
            .ValueMember = "id"
            .DisplayMember = "nombre"
            .DataSource = vLstSucursal
            .SelectedValue = 0
            .Enabled = chkProductoEnStock.Checked
        End With
    End Sub
    Private Sub chkProductoEnStock_CheckedChanged(sender As Object, e As EventArgs) Handles chkProductoEnStock.CheckedChanged
        cbxSucursalStock.Enabled = chkProductoEnStock.Checked
        ' Unchecking returns the filter to "(Todas)" so that a disabled combo cannot keep limiting
        ' the list.
        If Not chkProductoEnStock.Checked Then cbxSucursalStock.SelectedValue = 0
    End Sub
End Class
