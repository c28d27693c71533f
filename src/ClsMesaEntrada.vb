' Saves an incoming-goods entry with its lines, per-currency amounts and tracking rows, and builds
' the DataTable behind its entry grid. PersistirMesaEntrada writes the header first, then deletes
' queued lines with their children, then saves the remaining lines with child rows carrying the
' new parent ids. It ends by creating one follow-up task per supplier whose quantities differ. All
' writes go through getConn and gettrn, so they share one transaction that is not committed here.
' The grid methods share the table field, whose last row is always the totals row.
Imports MySql.Data.MySqlClient
Imports modEntities
Imports System.Windows.Forms

Public Class ClsMesaEntrada
    Inherits ClsMain

    ''' <summary>
    ''' Each lazy property below builds an empty instance on first read, so its getter never returns
    ''' Nothing, even after being set to Nothing.
    ''' </summary>
    Private _MesaEntrada As mesa_entrada
    Private _MesaEntradaLinea As mesa_entrada_linea
    Private _MesaEntradaMoneda As mesa_entrada_moneda
    Private _MesaEntradaSeguimiento As mesa_entrada_seguimiento
    Private _Proveedor As proveedor

    ''' <summary>
    ''' Currencies that already have an amount column in the table and grid; ActualizarSource uses
    ''' it to avoid adding the same column twice.
    ''' </summary>
    Private _lstMoneda As List(Of moneda)
    ''' <summary>
    ''' Lines queued for deletion; PersistirMesaEntrada removes them and their child rows before
    ''' saving the remaining lines.
    ''' </summary>
    Private _lstLineasEliminar As List(Of mesa_entrada_linea)

    ''' <summary>
    ''' Free text written to the change log when an existing entry is saved.
    ''' </summary>
    Private _descripcionLog As String

    ''' <summary>
    ''' Shared source for the grid: base columns from MesaEntradaSource, one amount column per
    ''' currency, and a totals row kept last.
    ''' </summary>
    Private table As DataTable = New DataTable()

    Public Property MesaEntrada As mesa_entrada
        Get
            If _MesaEntrada Is Nothing Then
                _MesaEntrada = New mesa_entrada
            End If
            Return _MesaEntrada
        End Get
        Set(value As mesa_entrada)
            _MesaEntrada = value
        End Set
    End Property

    Public Property MesaEntradaLinea As mesa_entrada_linea
        Get
            If _MesaEntradaLinea Is Nothing Then
                _MesaEntradaLinea = New mesa_entrada_linea
            End If
            Return _MesaEntradaLinea
        End Get
        Set(value As mesa_entrada_linea)
            _MesaEntradaLinea = value
        End Set
    End Property

    Public Property MesaEntradaMoneda As mesa_entrada_moneda
        Get
            If _MesaEntradaMoneda Is Nothing Then
                _MesaEntradaMoneda = New mesa_entrada_moneda
            End If
            Return _MesaEntradaMoneda
        End Get
        Set(value As mesa_entrada_moneda)
            _MesaEntradaMoneda = value
        End Set
    End Property

    Public Property MesaEntradaSeguimiento As mesa_entrada_seguimiento
        Get
            If _MesaEntradaSeguimiento Is Nothing Then
                _MesaEntradaSeguimiento = New mesa_entrada_seguimiento
            End If
            Return _MesaEntradaSeguimiento
        End Get
        Set(value As mesa_entrada_seguimiento)
            _MesaEntradaSeguimiento = value
        End Set
    End Property

    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Public Property lstMoneda As List(Of moneda)
        Get
            If _lstMoneda Is Nothing Then
                _lstMoneda = New List(Of moneda)
            End If
            Return _lstMoneda
        End Get
        Set(value As List(Of moneda))
            _lstMoneda = value
        End Set
    End Property

    Public Property lstLineasEliminar As List(Of mesa_entrada_linea)
        Get
            If _lstLineasEliminar Is Nothing Then
                _lstLineasEliminar = New List(Of mesa_entrada_linea)
            End If
            Return _lstLineasEliminar
        End Get
        Set(value As List(Of mesa_entrada_linea))
            _lstLineasEliminar = value
        End Set
    End Property

    Public Property descripcionLog As String
        Get
            Return _descripcionLog
        End Get
        Set(value As String)
            _descripcionLog = value
        End Set
    End Property

    Function PersistirMesaEntrada() As Boolean
        Try
            With MesaEntrada

                ' An id above zero means the header already exists, so it is flagged "U" and the
                ' save becomes an update.
                If .id > 0 Then
                    .EstadoFila = "U"c
                End If

                .InsertUpdate(getConn, gettrn)

                ' Only updates are logged; a new header gets no log row here.
                If .EstadoFila = "U" Then
                    Dim log As New modEntities.log("MODIFICACION ENTRADA MERCADERIAS", "mesa_entrada", .id, descripcionLog)
                    log.Insert(getConn, gettrn)
                End If

                ' Amount and tracking rows are deleted before their line, so no child row is left
                ' pointing at a removed line.
                For Each mesaEntrLin As mesa_entrada_linea In lstLineasEliminar
                    For Each mesaEntrMon As mesa_entrada_moneda In mesaEntrLin.lst_MesaEntradaMoneda
                        mesaEntrMon.Delete(getConn, gettrn)
                    Next
                    For Each mesaEntrSegui As mesa_entrada_seguimiento In mesaEntrLin.lst_MesaEntradaSeguimiento
                        mesaEntrSegui.Delete(getConn, gettrn)
                    Next
                    mesaEntrLin.Delete(getConn, gettrn)
                Next

                For Each mesaEntrLin As mesa_entrada_linea In MesaEntrada.lst_MesaEntradaLinea
                    ' The header id is set only now, because a new header has its id only after
                    ' the InsertUpdate above.
                    mesaEntrLin.mesa_entrada_id = MesaEntrada.id
                    mesaEntrLin.InsertUpdate(getConn, gettrn)

                    For Each mesaEntrMon As mesa_entrada_moneda In mesaEntrLin.lst_MesaEntradaMoneda
                        mesaEntrMon.mesa_entrada_linea_id = mesaEntrLin.id
                        mesaEntrMon.InsertUpdate(getConn, gettrn)
                    Next

                    ' Tracking rows marked NUEVO are created only while the header is still in
                    ' state "N", so an update does not add new ones.
                    If .EstadoFila = "N" Then
                        Dim seguimiento As New mesa_entrada_seguimiento
                        seguimiento.estado = "NUEVO"
                        seguimiento.comunicacion_linea_id = MesaEntrada.comunicacion_linea_id
                        seguimiento.mesa_entrada_linea_id = mesaEntrLin.id
                        seguimiento.usuario_id = CType(ClsVariablesSesion.Instancia.Usuario, entidad).id
                        seguimiento.Insert(getConn, gettrn)
                    End If
                Next
            End With

            'SE CREAN LAS TAREAS PARA INFORMAR DIFERENCIAS EN CANTIDADES
            CrearTareasDiferenciaCantidades()

            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Function PersistirSeguimiento() As Boolean
        Try
            With MesaEntradaSeguimiento
                ' The value returned by Insert becomes the row's id, so later code can refer to
                ' the saved row.
                .id = MesaEntradaSeguimiento.Insert(getConn, gettrn)
            End With
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Sub CrearTareasDiferenciaCantidades()

        ' Keeps only lines whose real quantity differs from the registered one and groups them by
        ' supplier. Lines A (supplier 1, 10 vs 8), B (supplier 1, 5 vs 5) and C (supplier 2, 3 vs
        ' 4) give two tasks, one listing A and one listing C.
        For Each lineasDelProv As List(Of mesa_entrada_linea) In (From mel As mesa_entrada_linea In MesaEntrada.lst_MesaEntradaLinea
                                                                  Where mel.cantidad_real <> mel.cantidad_registrada
                                                                  Group By mel.proveedor_id Into Group Select Group.ToList).ToList
            Dim tarea As New tarea
            tarea.descripcion = "Informar diferencia en cantidades de ingreso de mercadería, Guía Nro " & MesaEntrada.nro_guia & "." & vbNewLine
            For Each mel As mesa_entrada_linea In lineasDelProv
                tarea.descripcion += "Comprob " & mel.nro_comprobante & " " & mel.mercaderia & " - Cantidad Registrada: " & mel.cantidad_registrada & " Cantidad Real:" & mel.cantidad_real & vbNewLine
            Next
            tarea.prioridad = 5
            tarea.fecha_hora = FechaHora
            ' The task is scheduled one hour after the current time and ends thirty minutes after
            ' that.
            tarea.fecha_hora_tarea = FechaHora.AddHours(1)
            tarea.fecha_hora_fin = tarea.fecha_hora_tarea.AddMinutes(30)
            ' Every line in a group shares proveedor_id, so the first line's supplier stands for
            ' the whole group.
            tarea.Entidad = lineasDelProv.First.Proveedor.Entidad
            tarea.entidad_id = tarea.Entidad.id
            tarea.telefono_contacto = tarea.Entidad.v_telefonos
            tarea.observaciones = ""
            tarea.estado = "INICIADA"
            tarea.comunicacion_linea_id = MesaEntrada.Comunicacion_Linea.id
            tarea.usuario_id_registro = CType(ClsVariablesSesion.Instancia.Usuario, entidad).id
            tarea.usuario_id_responsable = CType(ClsVariablesSesion.Instancia.Usuario, entidad).id
            tarea.tarea_categoria_id = tarea_categoria.getTareaCategoriaId("LLAMAR A PROVEEDOR", "E/S MERCADERIAS")

            ' A missing category stops the loop before any insert, so tasks already inserted for
            ' earlier suppliers stay in the open transaction.
            If tarea.tarea_categoria_id = 0 Then
                Throw New Exception("No se encontró la categoría E/S MERCADERIAS --> LLAMAR A PROVEEDOR")
            End If

            Try
                tarea.Insert(getConn, gettrn)
            Catch ex As Exception
                Throw New Exception("Ocurrió un error al intentar crear una tarea para el ingreso de mercaderías. " & vbNewLine & ex.Message)
            End Try

        Next
    End Sub

    Function MesaEntradaSource() As DataTable
        ' Defines only the fixed columns; amount columns are added later by ActualizarSource, one
        ' for each currency.
        table.Columns.Add("v_RazonSocial", GetType(String))
        table.Columns.Add("cantidad_registrada", GetType(Integer))
        table.Columns.Add("cantidad_real", GetType(Integer))
        table.Columns.Add("nro_comprobante", GetType(String))
        table.Columns.Add("mercaderia", GetType(String))
        table.Columns.Add("observaciones", GetType(String))

        Return table
    End Function

    Private Sub AgregarFilaTotales(ByRef grilla As DataGridView)
        ' The totals row is added only while the grid is empty, so it becomes the first and then
        ' always the last row.
        If grilla.RowCount = 0 Then
            Dim newRow As DataRow

            newRow = table.NewRow()
            newRow("v_RazonSocial") = "---- TOTALES ----"
            table.Rows.Add(newRow)

            ' Grid row indexes are used as table row indexes, so the grid is treated as showing
            ' this table's rows one to one.
            With grilla.Rows(grilla.RowCount - 1).DefaultCellStyle
                .Font = New Drawing.Font("Verdana", 8, Drawing.FontStyle.Bold)
                .BackColor = Drawing.Color.DarkSlateGray
            End With
        End If
    End Sub

    Function ActualizarSource(ByRef grilla As DataGridView, mesaEntrMoneda As mesa_entrada_moneda, Optional ByVal i As Integer = -1) As DataTable
        Dim newRow As DataRow

        AgregarFilaTotales(grilla)

        ' Column key derived from the currency name: "Dolar Americano" gives
        ' "v_importe_dolaramericano".
        Dim nombreMoneda = mesaEntrMoneda.Moneda.nombre.ToLower.Replace(" ", "")

        If lstMoneda.Find(Function(x) x.id = mesaEntrMoneda.moneda_id) Is Nothing Then
            lstMoneda.Add(mesaEntrMoneda.Moneda)
            table.Columns.Add("v_importe_" & nombreMoneda, GetType(Decimal))

            Dim col As New DataGridViewColumn

            col.DataPropertyName = "v_importe_" & nombreMoneda
            col.Name = "colImporte_" & nombreMoneda
            col.HeaderText = mesaEntrMoneda.Moneda.nombre
            col.CellTemplate = grilla.Columns(1).CellTemplate
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            col.DefaultCellStyle = grilla.DefaultCellStyle

            ' Inserted before the grid's last column, reusing the cell template of column 1.
            grilla.Columns.Insert(grilla.Columns.Count - 1, col)
        End If

        ' A non-negative i updates the amount on an existing row; otherwise a new row is built
        ' from the amount's line.
        If i > -1 Then
            'ES UN EDITAR
            newRow = table.Rows(i)
            If Not newRow Is Nothing Then
                newRow("v_importe_" & nombreMoneda) = mesaEntrMoneda.importe
            End If
        Else
            'ES UN INSERT
            With mesaEntrMoneda.Mesa_entrada_linea
                newRow = table.NewRow()

                newRow("v_RazonSocial") = .Proveedor.razon_social
                newRow("cantidad_registrada") = .cantidad_registrada
                newRow("cantidad_real") = .cantidad_real
                newRow("nro_comprobante") = .nro_comprobante
                newRow("mercaderia") = .mercaderia
                newRow("observaciones") = .observaciones
            End With

            newRow("v_importe_" & nombreMoneda) = mesaEntrMoneda.importe
            ' Inserted at grilla.RowCount - 1, which puts it just above the totals row.
            table.Rows.InsertAt(newRow, grilla.RowCount - 1)
        End If

        ' Totals are recomputed after every single amount change.
        ActualizarTotalesGrilla(grilla)

        Return table
    End Function

    Function ActualizarSource(ByRef grilla As DataGridView, ByVal i As Integer) As DataTable
        Dim newRow As DataRow

        ' Fills the fixed columns of row i from the MesaEntradaLinea property, so callers must set
        ' that property to the line first.
        newRow = table.Rows(i)
        If Not newRow Is Nothing Then
            With MesaEntradaLinea
                newRow("v_RazonSocial") = .Proveedor.razon_social
                newRow("cantidad_registrada") = .cantidad_registrada
                newRow("cantidad_real") = .cantidad_real
                newRow("nro_comprobante") = .nro_comprobante
                newRow("mercaderia") = .mercaderia
                newRow("observaciones") = .observaciones
            End With
        End If

        Return table
    End Function

    Private Sub ActualizarTotalesGrilla(ByRef grilla As DataGridView)
        Dim newRow As DataRow

        ' Totals are summed from MesaEntrada's lines, not from the table cells, so rows the table
        ' has but the entry lacks are not counted.
        newRow = table.Rows(grilla.RowCount - 1)
        If Not newRow Is Nothing Then
            With MesaEntrada
                For Each column As DataColumn In table.Columns
                    If column.ColumnName.ToLower.Contains("v_importe_") Then
                        ' Each amount column sums the amounts whose currency name maps to that
                        ' column's key. Two lines with 100 and 50 in one currency give 150.
                        newRow(column) = .lst_MesaEntradaLinea.Sum(Function(x) x.lst_MesaEntradaMoneda.Where(Function(m) column.ColumnName = "v_importe_" & m.Moneda.nombre.ToLower.Replace(" ", "")).Sum(Function(m) m.importe))
                    ElseIf column.ColumnName.ToLower.Contains("cantidad_registrada") Then
                        newRow(column) = .lst_MesaEntradaLinea.Sum(Function(x) x.cantidad_registrada)
                    ElseIf column.ColumnName.ToLower.Contains("cantidad_real") Then
                        newRow(column) = .lst_MesaEntradaLinea.Sum(Function(x) x.cantidad_real)
                    End If
                Next
            End With

            With grilla.Rows(grilla.RowCount - 1).DefaultCellStyle
                .Font = New Drawing.Font("Verdana", 8, Drawing.FontStyle.Bold)
                .BackColor = Drawing.Color.DarkSlateGray
            End With
        End If
    End Sub

    Function ActualizarSource(ByRef grilla As DataGridView) As DataTable
        Dim i As Integer

        AgregarFilaTotales(grilla)

        For Each mesaEntrLin As mesa_entrada_linea In MesaEntrada.lst_MesaEntradaLinea
            ' Makes this line the current one for the two-argument ActualizarSource, which reads
            ' from the MesaEntradaLinea property.
            MesaEntradaLinea = mesaEntrLin
            i = MesaEntrada.lst_MesaEntradaLinea.IndexOf(mesaEntrLin)
            ' An index below Rows.Count - 1 is an existing data row above the totals row, so that
            ' row is refreshed in place.
            If i < table.Rows.Count - 1 Then
                ActualizarSource(grilla, i)

                For Each mesaEntrMon As mesa_entrada_moneda In mesaEntrLin.lst_MesaEntradaMoneda
                    ActualizarSource(grilla, mesaEntrMon, i)
                Next
            Else
                table.Rows.InsertAt(table.NewRow(), grilla.RowCount - 1)
                ActualizarSource(grilla, table.Rows.Count - 2)

                For Each mesaEntrMon As mesa_entrada_moneda In mesaEntrLin.lst_MesaEntradaMoneda
                    ActualizarSource(grilla, mesaEntrMon, table.Rows.Count - 2)
                Next
            End If
        Next

        ' Recomputed once more after all lines so the totals row matches the complete entry.
        ActualizarTotalesGrilla(grilla)

        Return table
    End Function

End Class
