' Turns a supplier payment order into ledger entries (libro_diario) and turns ledger entries into
' a settlement table for display in a grid. AsentarDeuda and AsentarDeudaCancelada append entries
' for one currency to a list the caller passes in, working from the shared OrdenPago and
' lstPagoProvProceso. LiquidacionSource reuses the shared table: CargarDatosFijos fills the fixed
' columns, and ColumnasDeudas adds currency columns to both the table and the grid as it goes.
' RegistrarValoresPagosPendientes runs ContableLiquidacion for every pending order inside one
' transaction, so any exception rolls back all of them.
Imports MySql.Data.MySqlClient
Imports modEntities

Partial Public Class ClsLiquidacionProv
    Inherits ClsMain

#Region "Variables"

#End Region

#Region "Metodos"


#Region "Obtención de Saldos"

    ''' <summary>
    ''' For each process row linked to this order, works out the account, date, voucher prefix,
    ''' installment count and amount for currency M. It adds an entry only when the amount is
    ''' nonzero.
    ''' </summary>
    Protected Sub AsentarDeuda(ByVal M As moneda, ByRef LstDiario As List(Of libro_diario))
        Dim ld As New libro_diario
        Dim importe As Decimal = 0
        Dim fecha As Date = OrdenPago.confirmado
        Dim prefijo As String = OrdenPago.nro_orden
        Dim Cuotas As Integer = 0

        ' Keeps rows whose payment belongs to the order or whose retention matches one of the
        ' order's retentions. Or evaluates both lambdas.
        For Each poProc As pago_prov_proceso In lstPagoProvProceso.FindAll(Function(p) OrdenPago.lst_PagoProv.Exists(Function(pp) pp.id = p.pago_prov_id) Or OrdenPago.lst_OrdenPagoRetencion.Exists(Function(por) por.retencion_id = p.retencion_id))
            importe = 0
            If poProc.Pago_prov.id > 0 Then
                fecha = poProc.Pago_prov.fecha
            ElseIf poProc.OrdenPagoRetencion.retencion_id > 0 Then
                fecha = poProc.OrdenPagoRetencion.fecha
            End If
            prefijo = OrdenPago.nro_orden
            Cuotas = 0

            ' An Integer compared with Nothing is compared with 0, so a zero cuenta_id falls back
            ' to the "CMPR-DZ" account. First throws if that code is missing.
            Dim cuenta_id As Integer = If(poProc.cuenta_id <> Nothing, poProc.cuenta_id, ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.cod = "CMPR-DZ").ToList.First.id)

            'Consultamos si se encuentra existe algún pago de proveedor por acá
            Dim pp = OrdenPago.lst_PagoProv.Find(Function(P) P.Forma_pago.moneda_id = M.id Or P.Forma_pago.es_cta_cte = True)
            ' Any payment in currency M, or any current-account payment, wins over retentions and
            ' overwrites poProc.Pago_prov. If neither a payment nor a retention matches, ProcId
            ' stays 0.
            Dim ret As orden_pago_retencion = Nothing
            Dim ProcId As Integer = 0
            If pp IsNot Nothing Then
                poProc.Pago_prov = pp
                poProc.OrdenPagoRetencion = New orden_pago_retencion
                ProcId = pp.proceso_id
            Else
                ret = OrdenPago.lst_OrdenPagoRetencion.Find(Function(r) r.Retencion.Forma_pago.moneda_id = M.id Or r.Retencion.Forma_pago.Moneda.TienenMismaBase(M))
                If ret IsNot Nothing Then
                    poProc.OrdenPagoRetencion = ret
                    poProc.Pago_prov = New pago_prov
                    ProcId = ret.proceso_id
                End If
            End If

            ' An existing entry of the process with the same currency, account and corte overrides
            ' the date, prefix and installment count.
            Dim l As libro_diario = poProc.Proceso.lst_libro_diario.Find(Function(ldx) ldx.moneda_id = M.id And ldx.cuenta_id = cuenta_id And ldx.corte = poProc.corte)

            If l IsNot Nothing Then
                fecha = l.vencimiento
                prefijo = l.comprobante
                Cuotas = l.cuotas
            End If

            ' For currency 1, the amount is importe when the payment's currency shares its base
            ' with M, otherwise v_APagarPeso. For other currencies, the amount is importe or
            ' apagar depending on which currency matches. If no branch applies, importe stays 0
            ' and the entry is dropped.
            If M.id = 1 Then
                importe = IIf(poProc.Pago_prov.Forma_pago.Moneda.TienenMismaBase(M), poProc.importe, poProc.v_APagarPeso)
            ElseIf poProc.Pago_prov.Forma_pago.moneda_id = M.id And poProc.Pago_prov.Forma_pago.Moneda.TienenMismaBase(poProc.APagarMoneda) = False Then
                importe = poProc.importe
            ElseIf poProc.apagar_moneda_id = M.id Then
                importe = poProc.apagar
            End If

            ld = New libro_diario(cuenta_id, importe, 0,
                                  poProc.conciliado, fecha,
                                  ProcId, OrdenPago.Proveedor.entidad_id, M.id, poProc.reg_real, prefijo, poProc.cuota, Cuotas)

            If importe <> 0 Then LstDiario.Add(ld)
        Next
    End Sub

    ''' <summary>
    ''' Builds a reversed entry for each order line in currency M, or for every line when M.id is 1.
    ''' It swaps debe and haber, then stamps the supplier entity and the order's process.
    ''' </summary>
    Private Sub AsentarDeudaCancelada(M As moneda, ByRef LstDiario As List(Of libro_diario))
        Dim ld As New libro_diario
        For Each olin In OrdenPago.lst_OrdenPagoLinea
            If M.id = 1 OrElse olin.vMonedaId = M.id Then
                ld = olin.crearLibroDiario
                ld.entidad_id = OrdenPago.Proveedor.entidad_id
                Dim debe As Decimal = ld.debe
                Dim haber As Decimal = ld.haber
                ld.debe = haber
                ld.haber = debe
                ld.proceso_id = OrdenPago.proceso_id
                LstDiario.Add(ld)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Columns are created only once and only the rows are cleared, so currency columns added by
    ''' earlier calls remain in the table.
    ''' </summary>
    Public Function LiquidacionSource(ByRef grilla As DataGridView, Optional ByVal lista As List(Of libro_diario) = Nothing) As DataTable
        If table.Columns.Count = 0 Then CrearColumnasFijas()
        table.Rows.Clear()

        If lista Is Nothing Then lista = lstLibroDiario

        ' Sorting precedes grouping, and groups keep order of first appearance, so rows come out
        ' by each group's earliest due date.
        For Each gp In (From l In lista Order By l.vencimiento Group By l.proceso_id, l.cuota, l.comprobante Into Group).ToList
            Dim r As DataRow = table.NewRow
            CargarDatosFijos(gp.Group.ToList, r)
            ' The three passes add columns prefixed DRC, DRN and DFC. The prefix letters come from
            ' the real and concil flags.
            ColumnasDeudas(grilla, r, gp.Group.ToList, True, True) 'R-C
            ColumnasDeudas(grilla, r, gp.Group.ToList, True, False) ''R-N
            ColumnasDeudas(grilla, r, gp.Group.ToList, False, True) ''D-C
            table.Rows.Add(r)
        Next

        Return table
    End Function

    Protected Sub CrearColumnasFijas()
        table.Columns.Add("libro_diario", GetType(libro_diario))
        table.Columns.Add("proceso_id", GetType(Integer))
        table.Columns.Add("factura_id", GetType(Integer))
        table.Columns.Add("gasto_id", GetType(Integer))
        table.Columns.Add("vencimiento", GetType(Date))
        table.Columns.Add("cuota", GetType(Integer))
        table.Columns.Add("cuota_cuotas", GetType(String))

        table.Columns.Add("v_detalle", GetType(String))
    End Sub

    ''' <summary>
    ''' Fixed values come from the group's first entry. Its comprobante_id is looked up among
    ''' invoices first, then expenses, and otherwise the raw comprobante is shown.
    ''' </summary>
    Protected Sub CargarDatosFijos(lstLd As List(Of libro_diario), r As DataRow)
        r("libro_diario") = lstLd.First
        r("proceso_id") = lstLd.First.proceso_id
        r("vencimiento") = lstLd.First.vencimiento
        r("cuota") = lstLd.First.cuota
        r("cuota_cuotas") = lstLd.First.cuota_cuotas

        Dim fc As factura = lstFacturas.Find(Function(f) f.id = lstLd.First.comprobante_id)
        If fc IsNot Nothing Then
            r("v_detalle") = fc.v_PrefijoTipo & " " & fc.nro_factura
            r("factura_id") = fc.id

            ' This changes the ledger entries themselves: every entry in the group gets the
            ' invoice number as its comprobante.
            For Each l In lstLd
                l.comprobante = fc.nro_factura
            Next
        Else
            Dim gst As gasto = lstGastos.Find(Function(f) f.id = lstLd.First.comprobante_id)
            If gst IsNot Nothing Then
                r("v_detalle") = "Fc " & gst.tipo & " " & gst.comprobante
                r("gasto_id") = gst.id
            Else
                r("v_detalle") = lstLd.First.comprobante
            End If
        End If
        ' Entries belonging to another entity get that entity's name appended, so they can be told
        ' apart.
        If lstLd.First.entidad_id <> Me.Proveedor.entidad_id Then
            r("v_detalle") &= " " & lstLd.First.Entidad.ApeyNom
        End If
    End Sub

    Public Sub ColumnasDeudas(ByRef grilla As DataGridView, ByRef r As DataRow, lstLD As List(Of libro_diario), real As Boolean, Optional ByVal concil As Boolean = True)
        Dim Cadena_Moneda As String
        Dim Cadena_Detalle As String

        ' The filter fixes reg_real and conciliado, so groups effectively split by currency. Each
        ' group sums v_ImporteAcreedor, and groups that total zero are dropped.
        Dim gs = From l In lstLD
                 Where l.reg_real = real And l.conciliado = concil
                 Group By l.moneda_id, l.conciliado, l.reg_real Into Group
                 Select importe = Group.ToList.Sum(Function(x) x.v_ImporteAcreedor), Group.First
                 Where importe <> 0

        For Each g In gs.ToList
            ' Example: moneda_id 2 named "otra moneda", with real and not conciliated, gives the
            ' column "DRN2__OTRA_MONEDA".
            Cadena_Moneda = g.First.moneda_id.ToString & "__" & g.First.Moneda.nombre.ToUpper.Replace(" ", "_")
            Cadena_Detalle = IIf(real, "DR", "DF") & IIf(concil, "C", "N")

            If table.Columns.IndexOf(Cadena_Detalle & Cadena_Moneda) < 0 Then table.Columns.Add(Cadena_Detalle & Cadena_Moneda, GetType(String))

            Dim pagado As Decimal = 0
            ' The paid amount counts only process rows pointing to the group's first entry.
            Dim tmp = lstPagoProvProceso.Where(Function(ppp) ppp.libro_diario_id = g.First.id).Select(Function(ppp) ppp.apagar)
            If tmp IsNot Nothing Then pagado = tmp.Sum


            ' The cell holds text such as "150 | 200.5": the paid amount, then the total rounded
            ' to 2 decimals.
            r(Cadena_Detalle & Cadena_Moneda) = pagado & " | " & Math.Round(g.importe, 2)
            AgregarColumnaGrilla(grilla, Cadena_Detalle & Cadena_Moneda, g.First.v_Moneda.ToUpper)
        Next
    End Sub

    ''' <summary>
    ''' Copies the cell template and style from the grid, so the grid needs at least one column. The
    ''' column is added only if its name is absent, so repeated calls add nothing new.
    ''' </summary>
    Protected Sub AgregarColumnaGrilla(ByRef grilla As DataGridView, ByVal PrefNombre As String, ByVal Header As String)
        Dim c As New DataGridViewColumn
        c.DataPropertyName = PrefNombre
        c.HeaderText = Header
        c.Name = PrefNombre
        c.CellTemplate = grilla.Columns(0).CellTemplate
        c.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        c.DefaultCellStyle = grilla.DefaultCellStyle
        If grilla.Columns(c.Name) Is Nothing Then grilla.Columns.Add(c)
    End Sub

#End Region


#End Region

#Region "Pagos Pendientes"
    Public Sub RegistrarValoresPagosPendientes()
        Dim lstPendientes As List(Of pago_prov) = pago_prov.FillListNoAcreditados_Temp(ClsVariablesSesion.Instancia.getConn)

        If lstPendientes.Count > 0 Then
            Dim lstOP As List(Of orden_pago) = orden_pago.FillListByIds(lstPendientes.Select(Function(x) x.orden_pago_id).Distinct.ToList, ClsVariablesSesion.Instancia.getConn)
            ' The default button is No, so pressing Enter cancels.
            If MessageBox.Show("¿Está seguro de que desea registrar los valores de " & lstOP.Count.ToString & " órdenes de pago?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                Dim pudoRegistrar As Boolean = False
                IniciarTrn()
                Try
                    For Each op In lstOP
                        Me.OrdenPago = op
                        Dim lstMoneda As New List(Of moneda)
                        ' Currency 1 is always processed, plus the currency of each pending
                        ' payment. Duplicates are removed by id below.
                        lstMoneda.Add(New moneda(1))

                        ' Only payments not yet tied to a process (proceso_id 0) are taken from
                        ' the pending list.
                        Me.OrdenPago.lst_PagoProv = lstPendientes.FindAll(Function(x) x.orden_pago_id = Me.OrdenPago.id And x.proceso_id = 0)
                        lstMoneda.AddRange(Me.OrdenPago.lst_PagoProv.Select(Function(x) x.Forma_pago.Moneda))

                        For Each mon In (From x In lstMoneda Group By x.id Into Group Select Group.First).ToList
                            Me.ContableLiquidacion(mon, True, True)
                        Next

                        Dim pLog As New log("REG DE VALORES ORDENES DE PAGO PENDIENTES", "orden_pago", op.id, "Orden de Pago Nro: " & op.nro_orden & " Prov: " & op.Proveedor.v_ProveedorAyN)
                        pLog.Insert(getConn, gettrn)
                    Next
                    ' A single commit after all orders: a failure in any order rolls back every
                    ' order's entries and logs.
                    gettrn.Commit()
                    pudoRegistrar = True
                Catch ex As Exception
                    gettrn.Rollback()
                    MessageBox.Show("Ha ocurrido un error." & vbCrLf & ex.Message, "Error")
                End Try
                If pudoRegistrar Then
                    MessageBox.Show("Se registraron los valores de las órdenes de pago pendientes.")
                End If
            End If
        End If

    End Sub
#End Region

End Class
