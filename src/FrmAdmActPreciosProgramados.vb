Imports modEntities
Imports modEstilos

''' <summary>
''' The scheduled price updates (producto_calculo_programacion) through ClsProducto: list them by
''' date and state, delete them, and apply the ones pending up to today. FrmActualizacionPreciosProd
''' shows its tab (Pestania) beside its own.
''' </summary>
Public Class FrmAdmActPreciosProgramados
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cls keeps the scheduled updates read by Buscar in lstProductoCalculoProgramacion, so the
    ''' delete handler can map selected rows back to those same entities, and it also opens the
    ''' transaction used when applying them.
    ''' </summary>
    Private Cls As New ClsProducto

    ''' <summary>
    ''' FrmActualizacionPreciosProd adds this tab page to its own tab control and calls Buscar when
    ''' the tab is selected, because this form's Load handler does not run when only its page is
    ''' hosted elsewhere.
    ''' </summary>
    Public ReadOnly Property Pestania As TabPage
        Get
            Return tbpActProgramadas
        End Get
    End Property

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Dim hoy = ClsMain.FechaHoy
        ' The default range runs from one month before today to one month after.
        dtpDesde.Value = hoy.AddMonths(-1)
        dtpHasta.Value = hoy.AddMonths(1)
        cbxEstado.SelectedIndex = 0
    End Sub

    Private Sub FrmAdmActPreciosProgramados_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        Buscar()
    End Sub

    Private Sub btnBuscar_Click(sender As Object, e As EventArgs) Handles btnBuscar.Click
        Buscar()
    End Sub

    Public Sub Buscar()
        Dim estado = If(cbxEstado.Text = "TODOS", "", cbxEstado.Text)
        Cls.lstProductoCalculoProgramacion = producto_calculo_programacion.FillListByFilter(ClsVariablesSesion.Instancia.getConn, dtpDesde.Value.Date, dtpHasta.Value.Date, estado)
        dgvProgramadas.DataSource = Cls.ProductoCalculoProgramacionSource(dgvProgramadas)
        ' Id columns are only hidden, not removed, so btnEliminar can still read
        ' producto_calculo_programacion_id from the selected rows.
        For Each c As DataGridViewColumn In dgvProgramadas.Columns
            c.Visible = Not c.Name.EndsWith("_id")
        Next
    End Sub

    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
        Dim ids As New List(Of Integer)
        For Each row As DataGridViewRow In dgvProgramadas.SelectedRows
            ids.Add(CInt(row.Cells("producto_calculo_programacion_id").Value))
        Next
        ' With no rows selected, nothing is asked or deleted.
        If Not ids.Any Then Exit Sub
        If MessageBox.Show("¿Eliminar las " & ids.Count & " actualizaciones programadas seleccionadas?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        ' The grid is refreshed only when EliminarProductoCalculoProgramacion returns True.
        If Cls.EliminarProductoCalculoProgramacion(Cls.lstProductoCalculoProgramacion.FindAll(Function(x) ids.Contains(x.id))) Then Buscar()
    End Sub

    Private Sub btnAplicarPendientes_Click(sender As Object, e As EventArgs) Handles btnAplicarPendientes.Click
        If MessageBox.Show("¿Aplicar ahora las actualizaciones pendientes programadas hasta hoy?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Dim errores As String = ""
        Cls.IniciarTrn()
        Try
            ' Commit happens only if applying raises no exception; either way Buscar then re-reads
            ' the list, so the grid shows the stored state.
            Cls.ActualizarProductosCalculoProgramacion(errores)
            Cls.getTrn.Commit()
        Catch ex As Exception
            Cls.getTrn.Rollback()
            MessageBox.Show("Ha ocurrido un error." & vbNewLine & ex.Message)
        End Try
        Buscar()
    End Sub

End Class
