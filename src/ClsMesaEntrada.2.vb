' Saves a goods-receipt header with its lines, per-currency amounts and tracking entries on the
' inherited connection and transaction, then opens supplier-call tasks for lines whose counted and
' registered quantities differ. It also keeps a DataTable that mirrors the receipt lines for a
' DataGridView. That table gains one decimal column per currency as currencies appear, and its
' last row holds totals. Row positions are read from grilla.RowCount and used as table indexes, so
' the code relies on the grid showing exactly the table's rows. The shared table, lstMoneda and
' the current-line property carry state between calls, so MesaEntradaSource must run once before
' any ActualizarSource overload.
Imports System.Drawing
Imports System.Windows.Forms
Imports modEntities
Imports MySql.Data.MySqlClient

Public Class ClsMesaEntrada
    Inherits ClsMain
    ''' <summary>
    ''' Each entity and list property below creates an empty instance on first read, so its getter
    ''' never returns Nothing; setting Nothing makes the next read create a fresh one.
    ''' </summary>
    Private _MesaEntrada As mesa_entrada
    Public Property MesaEntrada() As mesa_entrada
        Get
            If _MesaEntrada Is Nothing Then _MesaEntrada = New mesa_entrada
            Return _MesaEntrada
        End Get
        Set(ByVal _Value As mesa_entrada)
            _MesaEntrada = _Value
        End Set
    End Property

    Private _MesaEntradaLinea As mesa_entrada_linea
    Public Property MesaEntradaLinea() As mesa_entrada_linea
        Get
            If _MesaEntradaLinea Is Nothing Then _MesaEntradaLinea = New mesa_entrada_linea
            Return _MesaEntradaLinea
        End Get
        Set(ByVal _Value As mesa_entrada_linea)
            _MesaEntradaLinea = _Value
        End Set
    End Property

    Private _MesaEntradaMoneda As mesa_entrada_moneda
    Public Property MesaEntradaMoneda() As mesa_entrada_moneda
        Get
            If _MesaEntradaMoneda Is Nothing Then _MesaEntradaMoneda = New mesa_entrada_moneda
            Return _MesaEntradaMoneda
        End Get
        Set(ByVal _Value As mesa_entrada_moneda)
            _MesaEntradaMoneda = _Value
        End Set
    End Property

    Private _MesaEntradaSeguimiento As mesa_entrada_seguimiento
    Public Property MesaEntradaSeguimiento() As mesa_entrada_seguimiento
        Get
            If _MesaEntradaSeguimiento Is Nothing Then _MesaEntradaSeguimiento = New mesa_entrada_seguimiento
            Return _MesaEntradaSeguimiento
        End Get
        Set(ByVal _Value As mesa_entrada_seguimiento)
            _MesaEntradaSeguimiento = _Value
        End Set
    End Property

    Private _Proveedor As proveedor
    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(ByVal _Value As proveedor)
            _Proveedor = _Value
        End Set
    End Property

    ''' <summary>
    ''' Currencies that already have a column in the table. ActualizarSource checks it by id, so
    ''' each currency adds its column only once per instance.
    ''' </summary>
    Private _lstMoneda As List(Of moneda)
    Public Property lstMoneda() As List(Of moneda)
        Get
            If _lstMoneda Is Nothing Then _lstMoneda = New List(Of moneda)
            Return _lstMoneda
        End Get
        Set(ByVal _Value As List(Of moneda))
            _lstMoneda = _Value
        End Set
    End Property

    ''' <summary>
    ''' Lines to delete on the next PersistirMesaEntrada call, together with their currency amounts
    ''' and tracking entries.
    ''' </summary>
    Private _lstLineasEliminar As List(Of mesa_entrada_linea)
    Public Property lstLineasEliminar() As List(Of mesa_entrada_linea)
        Get
            If _lstLineasEliminar Is Nothing Then _lstLineasEliminar = New List(Of mesa_entrada_linea)
            Return _lstLineasEliminar
        End Get
        Set(ByVal _Value As List(Of mesa_entrada_linea))
            _lstLineasEliminar = _Value
        End Set
    End Property

    ''' <summary>
    ''' Text stored in the log entry that is written when an existing receipt is updated.
    ''' </summary>
    Private _descripcionLog As String
    Public Property descripcionLog() As String
        Get
            Return _descripcionLog
        End Get
        Set(ByVal _Value As String)
            _descripcionLog = _Value
        End Set
    End Property

    ''' <summary>
    ''' Saves the header first, because lines take MesaEntrada.id after its InsertUpdate, and lines
    ''' are saved before their amounts for the same reason. Any failure is rethrown as a plain
    ''' Exception carrying only the message. Commit or rollback of the transaction is not done here.
    ''' </summary>
    Public Function PersistirMesaEntrada() As Boolean
        Try
            With MesaEntrada
                If .id > 0 Then .EstadoFila = "U"
                .InsertUpdate(getConn, gettrn)
                If .EstadoFila = "U" Then
                    Dim log As New modEntities.log("MODIFICACION ENTRADA MERCADERIAS", "mesa_entrada", .id, descripcionLog)
                    log.Insert(getConn, gettrn)
                End If

                ' Amounts and tracking rows are deleted before the line that their
                ' mesa_entrada_linea_id points to.
                For Each entradaLinea In lstLineasEliminar
                    For Each entradaMoneda In entradaLinea.lst_MesaEntradaMoneda
                        entradaMoneda.Delete(getConn, gettrn)
                    Next
                    For Each tareas In entradaLinea.lst_MesaEntradaSeguimiento
                        tareas.Delete(getConn, gettrn)
                    Next
                    entradaLinea.Delete(getConn, gettrn)
                Next

                For Each entradaLinea In MesaEntrada.lst_MesaEntradaLinea
                    entradaLinea.mesa_entrada_id = MesaEntrada.id
                    entradaLinea.InsertUpdate(getConn, gettrn)

                    For Each entradaMoneda In entradaLinea.lst_MesaEntradaMoneda
                        entradaMoneda.mesa_entrada_linea_id = entradaLinea.id
                        entradaMoneda.InsertUpdate(getConn, gettrn)
                    Next

                    ' This tests the header's EstadoFila, since it sits inside With MesaEntrada.
                    ' Only a new receipt gets tracking rows: one "NUEVO" entry per line, for the
                    ' session user. For example, a new receipt with three lines gets three
                    ' entries.
                    If .EstadoFila = "N" Then
                        Dim NEW_entradaTarea As New mesa_entrada_seguimiento
                        With NEW_entradaTarea
                            .estado = "NUEVO"
                            .comunicacion_linea_id = MesaEntrada.comunicacion_linea_id
                            .mesa_entrada_linea_id = entradaLinea.id
                            .usuario_id = ClsVariablesSesion.Instancia.Usuario.id
                            .Insert(getConn, gettrn)
                        End With
                    End If
                Next
            End With
            ' Runs on every successful save, for new and updated receipts alike, after all lines
            ' hold their ids.
            CrearTareasDiferenciaCantidades()
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Inserts the current MesaEntradaSeguimiento and stores the id that Insert returns back on it.
    ''' </summary>
    Public Function PersistirSeguimiento() As Boolean
        Try
            With MesaEntradaSeguimiento
                .id = .Insert(getConn, gettrn)
            End With
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lines whose real and registered quantities differ are grouped by proveedor_id, and each
    ''' group gets one task listing its lines. For example, lines A (supplier 4, 10 vs 8), B
    ''' (supplier 4, 5 vs 5) and C (supplier 7, 2 vs 3) give two tasks: one for supplier 4 listing
    ''' only A, and one for supplier 7 listing C. With no differences, no task is created.
    ''' </summary>
    Public Sub CrearTareasDiferenciaCantidades()
        For Each entradaLineas In MesaEntrada.lst_MesaEntradaLinea.Where(Function(mel) mel.cantidad_real <> mel.cantidad_registrada).GroupBy(Function(mel) mel.proveedor_id, Function(proveedor_id, b) New With {proveedor_id, .Group = b}).Select(Function(b) b.Group.ToList).ToList
            Dim NEW_Tarea As New tarea
            With NEW_Tarea
                .descripcion = "Informar diferencia en cantidades de ingreso de mercadería, Guía Nro " & MesaEntrada.nro_guia & "." & vbCrLf
                For Each entradaLinea In entradaLineas
                    .descripcion &= "Comprob " & entradaLinea.nro_comprobante &
                                    " " & entradaLinea.mercaderia &
                                    " - Cantidad Registrada: " & entradaLinea.cantidad_registrada &
                                    " Cantidad Real:" & entradaLinea.cantidad_real & vbCrLf
                Next
                ' The task is scheduled one hour after FechaHora and lasts 30 minutes.
                .prioridad = 5
                .fecha_hora = FechaHora
                .fecha_hora_tarea = FechaHora.AddHours(1)
                .fecha_hora_fin = .fecha_hora_tarea.AddMinutes(30)
                ' Every line in the group shares the same proveedor_id, so the entity is taken
                ' from the first line.
                .Entidad = entradaLineas.First.Proveedor.Entidad
                .entidad_id = .Entidad.id
                .telefono_contacto = .Entidad.v_telefonos
                .observaciones = ""
                .estado = "INICIADA"
                .comunicacion_linea_id = MesaEntrada.Comunicacion_Linea.id
                .usuario_id_registro = ClsVariablesSesion.Instancia.Usuario.id
                .usuario_id_responsable = ClsVariablesSesion.Instancia.Usuario.id
                .tarea_categoria_id = tarea_categoria.getTareaCategoriaId("LLAMAR A PROVEEDOR", "E/S MERCADERIAS")
                ' A missing category aborts before this task is inserted. Tasks for earlier groups
                ' are already inserted in the same transaction.
                If .tarea_categoria_id = 0 Then Throw New Exception("No se encontró la categoría E/S MERCADERIAS --> LLAMAR A PROVEEDOR")

                Try
                    .Insert(getConn, gettrn)
                Catch ex As Exception
                    Throw New Exception("Ocurrió un error al intentar crear una tarea para el ingreso de mercaderías. " & vbCrLf & ex.Message)
                End Try
            End With
        Next
    End Sub

    ''' <summary>
    ''' Shared by every grid method. MesaEntradaSource adds its fixed columns, and ActualizarSource
    ''' adds one column per currency.
    ''' </summary>
    Dim table As New DataTable

    ''' <summary>
    ''' Adds the fixed columns. A second call on the same instance fails, because a DataTable
    ''' rejects duplicate column names.
    ''' </summary>
    Public Function MesaEntradaSource() As DataTable
        table.Columns.Add("v_RazonSocial", GetType(String))
        table.Columns.Add("cantidad_registrada", GetType(Integer))
        table.Columns.Add("cantidad_real", GetType(Integer))
        table.Columns.Add("nro_comprobante", GetType(String))
        table.Columns.Add("mercaderia", GetType(String))
        table.Columns.Add("observaciones", GetType(String))

        Return table
    End Function

    ''' <summary>
    ''' Adds the totals row only while the grid is empty. It then styles grid row RowCount - 1,
    ''' which needs the new table row to already appear in the grid.
    ''' </summary>
    Private Sub AgregarFilaTotales(ByRef grilla As DataGridView)
        If grilla.RowCount = 0 Then
            Dim row = table.NewRow
            row("v_RazonSocial") = "---- TOTALES ----"
            table.Rows.Add(row)
            With grilla.Rows(grilla.RowCount - 1).DefaultCellStyle
                .Font = New Font("Verdana", 8, FontStyle.Bold)
                .BackColor = Color.DarkSlateGray
            End With
        End If
    End Sub

    ''' <summary>
    ''' The column name comes from the currency name lowercased with spaces removed, so "Peso
    ''' Uruguayo" maps to "v_importe_pesouruguayo". A new currency's grid column copies column 1's
    ''' cell template and is inserted before the grid's last column.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, mesaEntrMoneda As mesa_entrada_moneda, Optional i As Integer = -1) As DataTable
        AgregarFilaTotales(grilla)
        With mesaEntrMoneda
            Dim c_nombre = .Moneda.nombre.ToLower.Replace(" ", "")
            If lstMoneda.Find(Function(x) x.id = .moneda_id) Is Nothing Then
                lstMoneda.Add(.Moneda)
                table.Columns.Add("v_importe_" & c_nombre, GetType(Decimal))

                Dim NEW_Col = New DataGridViewColumn
                With NEW_Col
                    .DataPropertyName = "v_importe_" & c_nombre
                    .Name = "colImporte_" & c_nombre
                    .HeaderText = mesaEntrMoneda.Moneda.nombre
                    .CellTemplate = grilla.Columns(1).CellTemplate
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    .DefaultCellStyle = grilla.DefaultCellStyle
                End With

                Dim col_index = grilla.Columns.Count - 1
                grilla.Columns.Insert(col_index, NEW_Col)
            End If

            ' A row index updates that row's amount for this currency. Otherwise a new row is
            ' built from the amount's line.
            If i > -1 Then
                Dim row = table.Rows(i)

                If Not row Is Nothing Then
                    row("v_importe_" & c_nombre) = .importe
                End If

            Else
                Dim row As DataRow
                With .Mesa_entrada_linea
                    row = table.NewRow
                    row("v_RazonSocial") = .Proveedor.razon_social
                    row("cantidad_registrada") = .cantidad_registrada
                    row("cantidad_real") = .cantidad_real
                    row("nro_comprobante") = .nro_comprobante
                    row("mercaderia") = .mercaderia
                    row("observaciones") = .observaciones
                End With
                row("v_importe_" & c_nombre) = .importe
                ' Inserted just before the totals row. With 3 grid rows (2 lines plus totals), the
                ' new row goes to index 2 and totals move to index 3.
                table.Rows.InsertAt(row, grilla.RowCount - 1)
            End If
            ' Totals are recomputed after every amount change.
            ActualizarTotalesGrilla(grilla)
        End With
        Return table
    End Function

    ''' <summary>
    ''' Copies fields from the MesaEntradaLinea property, not from a parameter, so callers must set
    ''' that property first, as the full rebuild does.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView, i As Integer) As DataTable
        Dim row = table.Rows(i)
        If Not row Is Nothing Then
            With MesaEntradaLinea
                row("v_RazonSocial") = .Proveedor.razon_social
                row("cantidad_registrada") = .cantidad_registrada
                row("cantidad_real") = .cantidad_real
                row("nro_comprobante") = .nro_comprobante
                row("mercaderia") = .mercaderia
                row("observaciones") = .observaciones
            End With
        End If
        Return table
    End Function

    ''' <summary>
    ''' The totals row is taken at the grid's last index. Each currency column sums importe over
    ''' every line's amounts whose normalized currency name matches the column. For example, amounts
    ''' of 100 and 50 in the same currency give 150. The quantity columns are plain sums, so lines
    ''' with real quantities 10 and 3 give 13.
    ''' </summary>
    Private Sub ActualizarTotalesGrilla(ByRef grilla As DataGridView)
        Dim rowT = table.Rows(grilla.RowCount - 1)
        If Not rowT Is Nothing Then
            With MesaEntrada.lst_MesaEntradaLinea
                For Each col As DataColumn In table.Columns
                    If col.ColumnName.ToLower.Contains("v_importe_") Then
                        rowT(col) = MesaEntrada.lst_MesaEntradaLinea.Sum(Function(x) x.lst_MesaEntradaMoneda.Where(Function(m) col.ColumnName = "v_importe_" & m.Moneda.nombre.ToLower.Replace(" ", "")).Sum(Function(m) m.importe))
                    ElseIf col.ColumnName.ToLower.Contains("cantidad_registrada") Then
                        rowT(col) = MesaEntrada.lst_MesaEntradaLinea.Sum(Function(x) x.cantidad_registrada)
                    ElseIf col.ColumnName.ToLower.Contains("cantidad_real") Then
                        rowT(col) = MesaEntrada.lst_MesaEntradaLinea.Sum(Function(x) x.cantidad_real)
                    End If
                Next
            End With
            With grilla.Rows(grilla.RowCount - 1).DefaultCellStyle
                .Font = New Font("Verdana", 8, FontStyle.Bold)
                .BackColor = Color.DarkSlateGray
            End With
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the table from MesaEntrada.lst_MesaEntradaLinea, matching each line to the table
    ''' row at the line's list index.
    ''' </summary>
    Public Function ActualizarSource(ByRef grilla As DataGridView) As DataTable
        AgregarFilaTotales(grilla)
        For Each el In MesaEntrada.lst_MesaEntradaLinea
            MesaEntradaLinea = el
            Dim i = MesaEntrada.lst_MesaEntradaLinea.IndexOf(el)
            ' An index below Rows.Count - 1 already has a data row before totals, so that row is
            ' overwritten.
            If i < table.Rows.Count - 1 Then
                ActualizarSource(grilla, i)
                For Each em In el.lst_MesaEntradaMoneda
                    ActualizarSource(grilla, em, i)
                Next
            Else
                table.Rows.InsertAt(table.NewRow, grilla.RowCount - 1)
                ActualizarSource(grilla, table.Rows.Count - 2)
                For Each em In el.lst_MesaEntradaMoneda
                    ActualizarSource(grilla, em, table.Rows.Count - 2)
                Next
            End If
        Next
        ' Recomputed once more to cover the quantity totals when a line has no amounts.
        ActualizarTotalesGrilla(grilla)

        Return table
    End Function

End Class
