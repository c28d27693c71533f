Imports modEntities
Imports Telerik.WinControls.UI

''' <summary>
''' The constructor and handlers of DlgProductosDetalle. Each acts on the
''' rows of dgvProductos through the properties their columns are bound to (vSeleccionadoAct,
''' vTipoPrecioAct, vPrecioVtaAct, vAdicUtilidad, vSeleccAplicarBonif, vSeleccAplicarTipoProdCalculo).
''' </summary>
Partial Public Class DlgProductosDetalle

    Private Const TIPO_PRECIO_CALCULADO As String = "CALCULADO"
    Private Const TIPO_PRECIO_FIJO As String = "FIJO"

    ''' <summary>The component types that ActualizarComponentesCosto writes.</summary>
    Private Shared ReadOnly TiposActualizables As String() = {"COSTO BRUTO", "IVA", "SUNTUARIO", "UTILIDAD", "PRECIO VENTA", "FLETE"}

    ''' <summary>
    ''' Opened by FrmFacturaCompraCantidad when it saves with "Actualizar Costos Productos": one row
    ''' per goods line of cls.Factura, with the product's values in the default list and the new ones
    ''' from the line; on Aceptar each line gets the components and lists to update (monedaCarga: the
    ''' currency the invoice is loaded in).
    ''' </summary>
    Public Sub New(cls As ClsFacturaCompraCantidad, monedaCarga As modEntities.moneda)
        InitializeComponent()
        ' The buttons take the form's dark grey: the system's style gives them text that reads on it (the grid keeps its own look).
        For Each b In {btnAceptar, btnCancelar, btnAplicarActualizar, btnAplicarTipoPrecio, btnAplicarTipoProdCalculo}
            modEstilos.ClsEstilo.AplicarEstilo(b, ClsVariablesSesion.Instancia)
        Next
        Me.Cls = cls
        moneda = monedaCarga
        Dim lpDefecto = cfg_Configuracion.Param_LISTA_PRECIO_DEFECTO
        lblListaPrecioDef.Visible = False ' the lists are chosen in cbxRadListasDePrecio, the default one checked
        cbxTipoPrecio.Items.AddRange(New Object() {TIPO_PRECIO_CALCULADO, TIPO_PRECIO_FIJO})

        cbxRadComponentesAct = New RadCheckedDropDownList With {.Location = cbxCompActualizar.Location, .Size = cbxCompActualizar.Size,
                                                               .Anchor = cbxCompActualizar.Anchor, .ShowCheckAllItems = True,
                                                               .DisplayMember = "descripcion", .ValueMember = "id"}
        cbxRadComponentesAct.DataSource = ClsEnumerados.Instancia.lstTipoProductoCalculo.Where(Function(t) TiposActualizables.Contains(t.tipo)).ToList
        cbxRadListasDePrecio = New RadCheckedDropDownList With {.Location = cbxListasDePrecio.Location, .Size = cbxListasDePrecio.Size,
                                                               .Anchor = cbxListasDePrecio.Anchor, .ShowCheckAllItems = True,
                                                               .DisplayMember = "descripcion", .ValueMember = "id"}
        cbxRadListasDePrecio.DataSource = ClsEnumerados.Instancia.lstListaPrecioActivas
        Controls.AddRange(New Control() {cbxRadComponentesAct, cbxRadListasDePrecio})
        For Each it In cbxRadComponentesAct.Items
            it.Checked = True
        Next
        For Each it In cbxRadListasDePrecio.Items
            it.Checked = CInt(it.Value) = lpDefecto.id
        Next

        Dim lineas = cls.Factura.lst_FacturaLinea.FindAll(Function(fl) fl.producto_id > 0 AndAlso fl.EstadoFila <> "D")
        For Each fl In lineas
            fl.Producto.listaPrecioId = lpDefecto.id
            ' What the line already carries (from its remito, or set here before) is kept.
            If fl.v_ivaAct = 0 Then fl.v_ivaAct = fl.iva
            If fl.vCostoBrutoSinBonifAct = 0 Then fl.vCostoBrutoSinBonifAct = fl.vCostoBrutoAct
            If Not fl.vLstNombresAdicionales.Contains("utilidad") Then fl.vAdicUtilidad = fl.v_utilidadAnt
            If Not fl.vLstNombresAdicionales.Contains("precio_calculado") Then fl.vTipoPrecioAct = fl.vTipoPrecioAnt
            If fl.vPrecioVtaAct = 0 Then fl.vPrecioVtaAct = fl.vPrecioAnt
            If fl.vFleteImpMonedaId = 0 Then fl.vFleteImpMonedaId = If(moneda Is Nothing OrElse moneda.id = 0, 1, moneda.id)
            fl.vSeleccionadoAct = True
        Next
        dgvProductos.AutoGenerateColumns = False
        bgsProducto = New BindingSource With {.DataSource = lineas}
        dgvProductos.DataSource = bgsProducto
        chkTodosTipoProdCalculo.Checked = True
    End Sub

    Private Function FilasSeleccionadas() As List(Of DataGridViewRow)
        Return dgvProductos.SelectedRows.Cast(Of DataGridViewRow).Where(Function(r) r.DataBoundItem IsNot Nothing).ToList
    End Function

    Private Function FilasTodas() As List(Of DataGridViewRow)
        Return dgvProductos.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.DataBoundItem IsNot Nothing).ToList
    End Function

    Private Shared Function Leer(fila As DataGridViewRow, propiedad As String) As Object
        Return CallByName(fila.DataBoundItem, propiedad, CallType.Get)
    End Function

    Private Shared Sub Escribir(fila As DataGridViewRow, propiedad As String, valor As Object)
        CallByName(fila.DataBoundItem, propiedad, CallType.Let, valor)
    End Sub

    ''' <summary>A row changed when any current value differs from the previous one (as values: 1000 and 1000.000000 are equal).</summary>
    Private Shared Function TieneCambios(fila As DataGridViewRow) As Boolean
        For Each par In {({"vCostoBrutoAct", "vCostoBrutoAnt"}), ({"vPrecioVtaAct", "vPrecioAnt"}), ({"vFletePorcAct", "vFletePorcAnt"}),
                         ({"vFleteImpAct", "vFleteImpAnt"}), ({"vIvaActStr", "v_ivaAntString"}), ({"vTipoPrecioAct", "vTipoPrecioAnt"})}
            If Not Equals(Leer(fila, par(0)), Leer(fila, par(1))) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The legend's colours: previous values, current values, and a current value that differs from
    ''' its previous one.
    ''' </summary>
    Private Sub dgvProductos_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvProductos.CellFormatting
        Dim nombre = dgvProductos.Columns(e.ColumnIndex).Name
        If nombre.EndsWith("Ant") Then e.CellStyle.BackColor = pnlValAnt.BackColor
        If nombre.EndsWith("Act") Then e.CellStyle.BackColor = If(Equals(e.Value, dgvProductos(nombre.Replace("Act", "Ant"), e.RowIndex).Value), pnlValAct.BackColor, pnlRefVerde.BackColor)
    End Sub

    ''' <summary>Marks rows per the choice: Todos, Ninguno or Solo Cambios.</summary>
    Private Sub Marcar(propiedad As String, opcion As String)
        For Each fila In FilasTodas()
            Select Case opcion
                Case "Todos" : Escribir(fila, propiedad, True)
                Case "Ninguno" : Escribir(fila, propiedad, False)
                Case "Solo Cambios" : Escribir(fila, propiedad, TieneCambios(fila))
            End Select
        Next
        dgvProductos.Refresh()
    End Sub

    Private Sub btnAplicarActualizar_Click(sender As Object, e As EventArgs) Handles btnAplicarActualizar.Click
        Marcar("vSeleccionadoAct", cbxActualizar.Text)
    End Sub

    Private Sub btnAplicarTipoProdCalculo_Click(sender As Object, e As EventArgs) Handles btnAplicarTipoProdCalculo.Click
        Marcar("vSeleccAplicarTipoProdCalculo", cbxTipoProdCalculo.Text)
    End Sub

    Private Sub cbxTipoProdCalculo_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxTipoProdCalculo.SelectedValueChanged
        btnAplicarTipoProdCalculo.Enabled = cbxTipoProdCalculo.SelectedItem IsNot Nothing
    End Sub

    Private Sub chkTodosTipoProdCalculo_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodosTipoProdCalculo.CheckedChanged
        Marcar("vSeleccAplicarTipoProdCalculo", If(chkTodosTipoProdCalculo.Checked, "Todos", "Ninguno"))
    End Sub

    Private Sub chkAplicarBonif_CheckedChanged(sender As Object, e As EventArgs) Handles chkAplicarBonif.CheckedChanged
        Marcar("vSeleccAplicarBonif", If(chkAplicarBonif.Checked, "Todos", "Ninguno"))
    End Sub

    ''' <summary>The price type chosen goes to the selected rows.</summary>
    Private Sub btnAplicarTipoPrecio_Click(sender As Object, e As EventArgs) Handles btnAplicarTipoPrecio.Click
        If cbxTipoPrecio.Text = "" Then Exit Sub
        For Each fila In FilasSeleccionadas()
            Escribir(fila, "vTipoPrecioAct", cbxTipoPrecio.Text)
        Next
        dgvProductos.Refresh()
    End Sub

    Private Sub DefinirTipoPrecio(tipo As String)
        For Each fila In FilasSeleccionadas()
            Escribir(fila, "vTipoPrecioAct", If(tipo Is Nothing, Leer(fila, "vTipoPrecioAnt"), tipo))
        Next
        dgvProductos.Refresh()
    End Sub

    Private Sub btnDefinirCalculado_Click(sender As Object, e As EventArgs) Handles btnDefinirCalculado.Click
        DefinirTipoPrecio(TIPO_PRECIO_CALCULADO)
    End Sub

    Private Sub btnDefinirFijo_Click(sender As Object, e As EventArgs) Handles btnDefinirFijo.Click
        DefinirTipoPrecio(TIPO_PRECIO_FIJO)
    End Sub

    ''' <summary>Original: each row goes back to the price type it had.</summary>
    Private Sub btnDefinirOriginal_Click(sender As Object, e As EventArgs) Handles btnDefinirOriginal.Click
        DefinirTipoPrecio(Nothing)
    End Sub

    Private Function PedirImporte(titulo As String, actual As Object, ByRef valor As Decimal) As Boolean
        Dim txt = InputBox(titulo, "Productos", CStr(actual))
        If txt = "" Then Return False
        If Not Decimal.TryParse(txt, valor) OrElse valor < 0 Then
            MessageBox.Show("Ingrese un importe válido.", "Atención")
            Return False
        End If
        Return True
    End Function

    ''' <summary>A fixed sale price for the selected rows.</summary>
    Private Sub btnDefinirPrecio_Click(sender As Object, e As EventArgs) Handles btnDefinirPrecio.Click
        Dim filas = FilasSeleccionadas()
        If Not filas.Any Then Exit Sub
        Dim valor As Decimal
        If Not PedirImporte("Precio de venta:", Leer(filas(0), "vPrecioVtaAct"), valor) Then Exit Sub
        For Each fila In filas
            Escribir(fila, "vPrecioVtaAct", valor)
            Escribir(fila, "vTipoPrecioAct", TIPO_PRECIO_FIJO)
        Next
        dgvProductos.Refresh()
    End Sub

    ''' <summary>A margin (%) for the selected rows, whose price is then calculated.</summary>
    Private Sub btnDefinirUtilidad_Click(sender As Object, e As EventArgs) Handles btnDefinirUtilidad.Click
        Dim filas = FilasSeleccionadas()
        If Not filas.Any Then Exit Sub
        Dim valor As Decimal
        If Not PedirImporte("Utilidad (%):", Leer(filas(0), "vAdicUtilidad"), valor) Then Exit Sub
        For Each fila In filas
            Escribir(fila, "vAdicUtilidad", valor)
            Escribir(fila, "vTipoPrecioAct", TIPO_PRECIO_CALCULADO)
        Next
        dgvProductos.Refresh()
    End Sub

    ''' <summary>Puts the products of the selected rows in the group chosen.</summary>
    Private Sub btnAsignarGrupo_Click(sender As Object, e As EventArgs) Handles btnAsignarGrupo.Click
        Dim ids = FilasSeleccionadas().Select(Function(f) CInt(f.Cells(colid.Index).Value)).Where(Function(id) id > 0).Distinct.ToList
        If Not ids.Any Then Exit Sub
        Dim conn = ClsVariablesSesion.Instancia.getConn
        Dim grupos = EntidadBase.Listar(Of producto_grupo)("SELECT * FROM producto_grupo ORDER BY nombre", conn)
        If Not grupos.Any Then
            MessageBox.Show("No hay grupos de productos definidos.", "Atención")
            Exit Sub
        End If
        Dim grupo As producto_grupo
        Using frm As New FrmIngresar("Seleccione el grupo", "Grupo", grupos, "id", "nombre", "")
            If frm.ShowDialog(Me) <> DialogResult.OK OrElse frm.Tag Is Nothing Then Exit Sub
            grupo = frm.Tag
        End Using
        Dim existentes = producto_grupo_linea.FillListByParameters(conn, New List(Of Integer) From {grupo.id}, ids).Select(Function(l) l.producto_id).ToList
        Dim trn = ClsVariablesSesion.Instancia.IniciarTrn()
        Try
            For Each id In ids.Except(existentes)
                Dim linea As New producto_grupo_linea With {.producto_grupo_id = grupo.id, .producto_id = id, .activo = True}
                linea.Insert(conn, trn)
            Next
            trn.Commit()
        Catch ex As Exception
            trn.Rollback()
            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
            Exit Sub
        End Try
        MessageBox.Show("Se asignaron los productos al grupo " & grupo.nombre & ".", "Asignar Grupo")
    End Sub

    Private Sub cmsProductos_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsProductos.Opening
        If Not FilasSeleccionadas().Any Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Hands back to each line what ActualizarComponentesCosto reads: the lists checked, the
    ''' components checked (those the product has, for a row that does not apply them) and, for a fixed price, the new price.
    ''' </summary>
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        dgvProductos.EndEdit()
        Dim tipos = cbxRadComponentesAct.CheckedItems.Select(Function(i) CType(i.DataBoundItem, tipo_producto_calculo)).ToList
        Dim listas = cbxRadListasDePrecio.CheckedItems.Select(Function(i) CType(i.DataBoundItem, lista_precio)).ToList
        For Each fila In FilasTodas()
            Dim fl = CType(fila.DataBoundItem, factura_linea)
            fl.vListaPrecioActualizar = New List(Of lista_precio)(listas)
            ' A row that does not apply the components chosen updates only those the product has.
            Dim propios = fl.Producto.lstProductoCalculo.Select(Function(pc) pc.tipo_producto_calculo_id).ToList
            fl.vListaTipoProdCalculoActualizar = tipos.Where(Function(t) fl.vSeleccAplicarTipoProdCalculo OrElse propios.Contains(t.id)).ToList
            If fl.vTipoPrecioAct = TIPO_PRECIO_FIJO Then fl.vAdicPrecioFijoNuevo = fl.vPrecioVtaAct
        Next
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
