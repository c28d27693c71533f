Imports modEntities
Imports modEstilos

''' <summary>
''' Cost centres: list, add, rename and delete, saved through ClsCentroCostos.
''' </summary>
Public Class FrmCentroCostos
    ''' <summary>
    ''' Cls.CentroCostos is the single record being edited. The grid selection or btnNuevo sets it,
    ''' and both Guardar and Eliminar act on it.
    ''' </summary>
    Private Cls As New ClsCentroCostos

    Private Sub FrmCentroCostos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        Cargar()
    End Sub

    Private Sub Cargar()
        dgvCentroCostos.DataSource = EntidadBase.Listar(Of centro_costo)("SELECT * FROM centro_costo ORDER BY nombre", ClsVariablesSesion.Instancia.getConn)
        ' When the reloaded grid has no current row, a new blank record is started, so
        ' Cls.CentroCostos never keeps an entity that is no longer listed.
        If dgvCentroCostos.CurrentRow Is Nothing Then btnNuevo_Click(Nothing, Nothing)
    End Sub

    Private Sub dgvCentroCostos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCentroCostos.SelectionChanged
        If dgvCentroCostos.CurrentRow Is Nothing Then Exit Sub
        ' The record is the row's bound object, so Guardar sets the name directly on the listed
        ' entity.
        Cls.CentroCostos = CType(dgvCentroCostos.CurrentRow.DataBoundItem, centro_costo)
        txtNombre.Text = Cls.CentroCostos.nombre
    End Sub

    Private Sub btnNuevo_Click(sender As Object, e As EventArgs) Handles btnNuevo.Click
        dgvCentroCostos.ClearSelection()
        ' A new centro_costo has id 0, which btnEliminar treats as not yet saved.
        Cls.CentroCostos = New centro_costo
        txtNombre.Text = ""
        txtNombre.Focus()
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        ' A blank or spaces-only name is rejected; any other name is saved trimmed.
        If txtNombre.Text.Trim.Length = 0 Then
            MessageBox.Show("Ingrese el nombre del centro de costos.", "Atención")
            Exit Sub
        End If
        Cls.CentroCostos.nombre = txtNombre.Text.Trim
        Persistir()
    End Sub

    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
        If Cls.CentroCostos.id = 0 Then Exit Sub
        If MessageBox.Show("¿Eliminar el centro de costos " & Cls.CentroCostos.nombre & "?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        ' Marking EstadoFila "D" makes PersistirCentroCostos delete the record instead of saving
        ' it.
        Cls.CentroCostos.EstadoFila = "D"
        Persistir()
    End Sub

    Private Sub Persistir()
        Cls.IniciarTrn()
        Try
            Cls.PersistirCentroCostos()
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("No se pudo guardar: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The list is reloaded even after a rollback, so the grid reflects what is stored.
        Cargar()
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

End Class
