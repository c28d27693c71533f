' Drives a purchase-invoice tab form: constructors store the session in the shared
' ClsVariablesSesion.Instancia, and Iniciar runs the Load handler on demand. setFechas fills the
' date range before loading. UbicarFactura narrows the search to one invoice's date, reruns it,
' then selects that invoice's row and fires the selection handler.
Imports modCompras.ClsEstados
Imports modEntities
Imports MySql.Data.MySqlClient
Imports Telerik.WinControls.UI
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports modEstilos
Imports Telerik.WinControls
Imports modCompras.ClsFacturasCompra
Imports modCompras.ClsFacturasCompra.FacturaDetalle
Imports modReportes
Partial Public Class FrmFacturasCompra
    Inherits System.Windows.Forms.Form

    Public Sub New(Proveedor As proveedor, VariableDeSesion As ClsVariablesSesion)
        InitializeComponent()
        ' Both constructors overwrite the shared ClsVariablesSesion.Instancia, so the most
        ' recently built form sets the session for all code reading it.
        ClsVariablesSesion.Instancia = VariableDeSesion
        Cls.Proveedor = Proveedor
    End Sub
    Public Sub New(VariableDeSesion As ClsVariablesSesion)
        InitializeComponent()
        ClsVariablesSesion.Instancia = VariableDeSesion
    End Sub

    Public Sub Iniciar()
        FrmFacturasCompra_Load(Me, Nothing)
    End Sub

    Dim ClsEst As New ClsEstilo(Nothing)
    Dim marcaAzul As String = "*"

    Public ReadOnly Property Pestaña As TabPage
        Get
            Return tbpFacturasCompra
        End Get
    End Property

    Public Sub RefrescarOrdenesEntrega()
        btnBuscarFacturas_Click(Nothing, Nothing)
    End Sub

    Public Sub setFechas(desde As DateTime, hasta As DateTime)
        ' Nothing for a DateTime is its default value, so an unset start date replaces both bounds
        ' and the passed hasta is ignored.
        If desde = Nothing Then
            desde = Cls.FirstDay(ClsMain.FechaHoy.AddMonths(-2))
            hasta = Cls.LastDay(ClsMain.FechaHoy.AddMonths(1))
            dtpDesde.Value = desde
            dtpHasta.Value = hasta
        Else
            dtpDesde.Value = desde
            dtpHasta.Value = hasta
        End If
    End Sub
    Public Sub Iniciar(desde As DateTime, hasta As DateTime)
        setFechas(desde, hasta)
        FrmFacturasCompra_Load(Me, Nothing)
    End Sub

    Public Sub UbicarFactura(unaFactura As factura)
        dtpDesde.Value = unaFactura.fecha
        dtpHasta.Value = unaFactura.fecha
        cbxSucursales.SelectedValue = 0
        btnBuscarFacturas_Click(Nothing, Nothing)


        ' Clears selections left by the search so only the matching invoice ends up selected.
        For Each fila As DataGridViewRow In dgvFacturas.SelectedRows
            fila.Selected = False
        Next

        For Each fila As DataGridViewRow In dgvFacturas.Rows
            Dim ef As factura = DirectCast(fila.DataBoundItem, factura)
            If ef.id = unaFactura.id Then
                fila.Selected = True
                dgvFacturas.CurrentCell = fila.Cells(colTipo.Index)
                Exit For
            End If
        Next

        ' Called directly so the selection logic runs for the row chosen here, or with nothing
        ' selected if no row matched.
        dgvFacturas_SelectionChanged(Nothing, Nothing)
    End Sub

End Class
