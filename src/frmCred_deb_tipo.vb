' Lists credit/debit note types in a grid bound to a BindingSource over the shared list
' ClsEnumerados.Instancia.lst_credDebTipo, and lets the user create, edit or delete them. The grid
' row the user selects becomes Cls.CredDebTipo, and CargarCredDeb copies its fields into the edit
' controls. New and Modify set EstadoFila to "N" or "U" and unlock the edit group through
' Habilitar. Save copies the controls back and calls PersistirCreDeb between IniciarTrn and Commit
' or Rollback on Cls.gettrn. Delete marks the row "D" before persisting.
Imports modEntities
Imports modEstilos
Imports modFunciones
Imports modCuentas

Public Class frmCred_deb_tipo
    ''' <summary>
    ''' Holds the record being shown or edited, and owns the transaction used when saving.
    ''' </summary>
    Dim Cls As New ClsFacturaCompraCantidad
    Dim bgsCredDebTipo As New BindingSource
    Private Sub frmCred_deb_tipo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        Me.Icon = FuncUtiles.Bytes2Icon(ClsVariablesSesion.Instancia.Sucursal.pic_icon)
        Me.Text = "Administrar Crédito/Débito"
        dgvCredDebTipo.AutoGenerateColumns = False
        cbxTipoNota.DataSource = ClsEnumerados.Instancia.lst_tipoImpuesto
        cbxAplicable.DataSource = ClsEnumerados.Instancia.lst_Cred_Deb_Tipo_Aplicable
        ' The grid binds to the BindingSource, so Filtrar only has to swap the source's
        ' DataSource.
        dgvCredDebTipo.DataSource = bgsCredDebTipo

        bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo
        Habilitar(False)
        ' Applies the current search text; with an empty box this binds the full list.
        btnBuscar_Click(Nothing, Nothing)
    End Sub

    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        Cls.CredDebTipo = Nothing

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub CargarCredDeb()

        With Cls.CredDebTipo
            txtDescripcion.Text = .descripcion
            cbxAplicable.SelectedItem = .aplicable
            cbxTipoNota.SelectedItem = .tipo_nota
        End With
        chbxGasto.Checked = Cls.CredDebTipo.tiene_gastos
        cbxtipo.SelectedItem = Cls.CredDebTipo.tipo

    End Sub

    Private Sub cargarGrilla()

    End Sub

    ''' <summary>
    ''' With True, the grid, search and row-action buttons are disabled and Cancel and GroupBox1 are
    ''' enabled. Because the last line overrides the earlier one, Guardar ends up enabled; with
    ''' False the result is the reverse.
    ''' </summary>
    Private Sub Habilitar(valor As Boolean)
        dgvCredDebTipo.Enabled = Not valor
        btnBuscar.Enabled = Not valor
        btnNuevo.Enabled = Not valor
        btnModificar.Enabled = Not valor
        btnGuardar.Enabled = Not valor
        btnEliminar.Enabled = Not valor
        txtBuscar.Enabled = Not valor
        btnCancelar.Enabled = valor
        GroupBox1.Enabled = valor
        btnGuardar.Enabled = valor
    End Sub
    Private bandera As Boolean = True
    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        Filtrar()

    End Sub

    Private Sub Filtrar()
        Dim sFiltro As String = txtBuscar.Text
        ' A non-empty search binds a new list of matching items, while an empty search binds the
        ' shared list itself.
        If txtBuscar.TextLength > 0 Then
            bgsCredDebTipo.DataSource =
                ClsEnumerados.Instancia.lst_credDebTipo.Where(
                Function(s) FuncUtiles.ContienePalabras(s.descripcion, txtBuscar.Text)).ToList
        Else
            bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo
        End If
        ' False means only the data changed, not the schema, so the grid redraws its rows without
        ' rebuilding its columns.
        bgsCredDebTipo.ResetBindings(False)
    End Sub

    Private Sub txtBuscar_TextChanged(sender As Object, e As EventArgs) Handles txtBuscar.TextChanged
        Filtrar()
    End Sub

    Private Sub btnBuscarCuenta_Click(sender As Object, e As EventArgs) Handles btnBuscarCuenta.Click
        Dim dlg As New DlgCuenta(ClsVariablesSesion.Instancia)
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Cls.CredDebTipo.Cuenta = dlg.Tag
            ' IIf picks the prompt text for account id 0 and the id itself otherwise, so id 15
            ' shows "15".
            lblNroCuenta.Text = IIf(Cls.CredDebTipo.Cuenta.id = 0, "(Seleccione una cuenta)", Cls.CredDebTipo.Cuenta.id)
        End If
    End Sub

    Private Sub btnNuevo_Click(sender As Object, e As EventArgs) Handles btnNuevo.Click
        Habilitar(True)
        dgvCredDebTipo.Enabled = False
        Cls.CredDebTipo = Nothing
        txtDescripcion.Text = ""
        lblNroCuenta.Text = 0
        Cls.CredDebTipo.EstadoFila = "N"c
        CargarCredDeb()
    End Sub

    Private Sub btnModificar_Click(sender As Object, e As EventArgs) Handles btnModificar.Click
        Cls.CredDebTipo.EstadoFila = "U"c
        Habilitar(True)
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' Fields are copied back only when every child control passes validation.
        If ValidateChildren() Then
            With Cls.CredDebTipo
                .descripcion = txtDescripcion.Text
                ' The combo values are saved from their Text but loaded through SelectedItem, so
                ' the stored values must match the combo items' text.
                .aplicable = cbxAplicable.Text
                .tipo_nota = cbxTipoNota.Text
                .cuenta_id = .Cuenta.id
                .tipo = cbxtipo.Text
            End With
            Cls.IniciarTrn()
            Dim bExito As Boolean = False
            Try
                Cls.PersistirCreDeb()
                Cls.gettrn.Commit()
                bExito = True
            Catch ex As Exception
                Cls.gettrn.Rollback()
                MessageBox.Show("Ha ocurrido un error. " & vbNewLine & ex.Message)
            End Try
            If bExito Then
                Filtrar()
                btnCancelar_Click(Nothing, Nothing)
                ' Clearing the box raises TextChanged, which filters again; the next two lines
                ' then rebind the full list explicitly.
                txtBuscar.Text = ""
                bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo
                bgsCredDebTipo.ResetBindings(False)
            End If
        End If

    End Sub

    Private Sub dgvCredDebTipo_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCredDebTipo.SelectionChanged

        If dgvCredDebTipo.CurrentRow IsNot Nothing Then
            ' The edited record is the object the selected row is bound to.
            Cls.CredDebTipo = dgvCredDebTipo.CurrentRow.DataBoundItem
            lblNroCuenta.Text = Cls.CredDebTipo.cuenta_id
        Else
            Cls.CredDebTipo = Nothing
        End If
        CargarCredDeb()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        dgvCredDebTipo.Enabled = True
        Habilitar(False)
        Cls.CredDebTipo = Nothing
        Filtrar()
    End Sub

    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
        If Cls.CredDebTipo Is Nothing Then Exit Sub
        Cls.CredDebTipo.EstadoFila = "D"c
        Cls.PersistirCreDeb()
        txtBuscar.Text = ""
        bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo
        bgsCredDebTipo.ResetBindings(False)
    End Sub
End Class
