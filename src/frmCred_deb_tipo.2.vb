' Lets the user browse, search, create, edit and delete credit/debit type records held in the
' shared list ClsEnumerados.Instancia.lst_credDebTipo. The grid is bound through bgsCredDebTipo.
' Selecting a row puts its item into Cls.CredDebTipo and copies its fields into the editor
' controls. Habilitar switches between browse mode (grid, search and action buttons active) and
' edit mode (editor group, Guardar and Cancelar active). Nuevo, Modificar and Eliminar set
' EstadoFila to N, U or D. Guardar copies the editor back and calls PersistirCreDeb inside a
' transaction, while Eliminar calls it directly.
Imports modEntities
Imports modFunciones
Imports modEstilos

Public Class frmCred_deb_tipo
    ''' <summary>
    ''' Holds the record being shown or edited in CredDebTipo and supplies the transaction and
    ''' persistence calls used by Guardar and Eliminar.
    ''' </summary>
    Dim Cls As New ClsFacturaCompraCantidad
    Dim bgsCredDebTipo As New BindingSource
    Dim bandera As Boolean = True ' esta variable se usa para saber si vienen del metodo cargarGrilla, me sirve para ejecutar el evento CelValueChange

    Private Sub frmCred_deb_tipo_Load(sender As Object, e As EventArgs) Handles Me.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        Icon = FuncUtiles.Bytes2Icon(ClsVariablesSesion.Instancia.Sucursal.pic_icon)
        Text = "Administrar Crédito/Débito"

        dgvCredDebTipo.AutoGenerateColumns = False
        cbxTipoNota.DataSource = ClsEnumerados.Instancia.lst_tipoImpuesto
        cbxAplicable.DataSource = ClsEnumerados.Instancia.lst_Cred_Deb_Tipo_Aplicable

        ' Mono maps the grid's columns only when its BindingSource already holds the list.
        bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo

        dgvCredDebTipo.DataSource = bgsCredDebTipo

        ' Starts in browse mode; the call below then binds the grid according to whatever the
        ' search box holds.
        Habilitar(False)

        btnBuscar_Click(Nothing, Nothing)
    End Sub

    Public Sub New()
        InitializeComponent()
        Cls.CredDebTipo = Nothing
    End Sub

    Private Sub CargarCredDeb()
        ' With no current record the editor controls keep their previous values rather than being
        ' cleared.
        If Cls.CredDebTipo Is Nothing Then Exit Sub
        With Cls.CredDebTipo
            txtDescripcion.Text = .descripcion
            cbxAplicable.SelectedItem = .aplicable
            cbxTipoNota.SelectedItem = .tipo_nota
            chbxGasto.Checked = Cls.CredDebTipo.tiene_gastos
            cbxtipo.SelectedItem = Cls.CredDebTipo.tipo
        End With
    End Sub

    Private Sub cargarGrilla()

    End Sub

    ''' <summary>
    ''' True enters edit mode and False enters browse mode. btnGuardar is assigned twice; the later
    ''' assignment wins, so Guardar is enabled exactly when Cancelar is.
    ''' </summary>
    Private Sub Habilitar(ByVal valor As Boolean)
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

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        Filtrar()
    End Sub

    Private Sub Filtrar()
        Dim texto = txtBuscar.Text
        ' A non-empty search builds a new filtered list with ToList, so the grid shows a snapshot;
        ' an empty search binds the shared list itself. ResetBindings(False) makes the grid reread
        ' the items without rereading the column schema.
        If txtBuscar.TextLength > 0 Then
            bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo.Where(Function(s) FuncUtiles.ContienePalabras(s.descripcion, txtBuscar.Text)).ToList
        Else
            bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo
        End If
        bgsCredDebTipo.ResetBindings(False)
    End Sub

    Private Sub txtBuscar_TextChanged(sender As Object, e As EventArgs) Handles txtBuscar.TextChanged
        Filtrar()
    End Sub

    Private Sub btnBuscarCuenta_Click(sender As Object, e As EventArgs) Handles btnBuscarCuenta.Click
        Dim dlg As New modCuentas.DlgCuenta(ClsVariablesSesion.Instancia)
        If dlg.ShowDialog = DialogResult.OK Then
            Cls.CredDebTipo.Cuenta = dlg.Tag
            ' An id of 0 shows the placeholder text; any other id, for example 15, shows 15.
            lblNroCuenta.Text = IIf(Cls.CredDebTipo.Cuenta.id = 0, "(Seleccione una cuenta)", Cls.CredDebTipo.Cuenta.id)
        End If
    End Sub

    Private Sub btnNuevo_Click(sender As Object, e As EventArgs) Handles btnNuevo.Click
        Habilitar(True)
        dgvCredDebTipo.Enabled = False


        Cls.CredDebTipo = New cred_deb_tipo
        txtDescripcion.Text = ""
        lblNroCuenta.Text = "0"

        ' Marks the record as new; Modificar and Eliminar set U and D the same way.
        Cls.CredDebTipo.EstadoFila = "N"

        CargarCredDeb()
    End Sub

    Private Sub btnModificar_Click(sender As Object, e As EventArgs) Handles btnModificar.Click
        Cls.CredDebTipo.EstadoFila = "U"
        Habilitar(True)
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' Nothing is copied or saved when any child control fails validation.
        If Me.ValidateChildren Then
            With Cls.CredDebTipo
                .descripcion = txtDescripcion.Text
                .aplicable = cbxAplicable.Text
                .tipo_nota = cbxTipoNota.Text
                .cuenta_id = .Cuenta.id
                .tipo = cbxtipo.Text
                .tiene_gastos = chbxGasto.Checked
            End With

            Cls.IniciarTrn()
            Dim exito As Boolean = False
            Try
                Cls.PersistirCreDeb()
                Cls.gettrn.Commit()
                exito = True
            Catch ex As Exception
                Cls.gettrn.Rollback()
                MessageBox.Show("Ha ocurrido un error. " & vbNewLine & ex.Message)
            End Try

            If exito = True Then
                dgvCredDebTipo.Enabled = True
                Filtrar()
                ' Returning to browse mode also clears Cls.CredDebTipo. Clearing the search fires
                ' TextChanged only when the box held text, so the list is rebound below in either
                ' case.
                btnCancelar_Click(Nothing, Nothing)
                txtBuscar.Text = ""

                ' Runs only after a successful save, rebinding the grid to the full list.
                bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo
                bgsCredDebTipo.ResetBindings(False)
            End If
        End If
    End Sub

    Private Sub dgvCredDebTipo_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCredDebTipo.SelectionChanged
        If dgvCredDebTipo.CurrentRow IsNot Nothing Then
            ' The grid's current row becomes the record being edited, and the label shows its
            ' stored cuenta_id.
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
        Cls.CredDebTipo.EstadoFila = "D"
        Cls.PersistirCreDeb()
        ' Mono's grid fails when the current row lies past the end of the new list.
        bgsCredDebTipo.Position = 0
        ' Clearing the search and rebinding to the shared list shows every record again, whether
        ' or not TextChanged fires.
        txtBuscar.Text = ""

        bgsCredDebTipo.DataSource = ClsEnumerados.Instancia.lst_credDebTipo
        bgsCredDebTipo.ResetBindings(False)
    End Sub
End Class
