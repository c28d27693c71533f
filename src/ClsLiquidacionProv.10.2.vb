' Builds journal entries for a supplier payment order and shows them as a grid of debt rows, one
' row per process, installment and voucher, with amount columns added as currencies appear. The
' posting methods read the shared OrdenPago and lstPagoProvProceso and append entries to a
' caller's list. LiquidacionSource creates the fixed table columns once, then fills each row
' through CargarDatosFijos and three ColumnasDeudas calls. ColumnasDeudas adds each new table
' column to the DataGridView as it goes. RegistrarValoresPagosPendientes sets OrdenPago for each
' pending order before posting, all inside one transaction.
Imports System.Windows.Forms
Imports modEntities
Imports modFunciones
Imports modTesoreria
Imports MySql.Data.MySqlClient
Partial Public Class ClsLiquidacionProv
    Inherits ClsMain
    Public Property Proveedor As proveedor
    Property OrdenPago As orden_pago
    Public Property OrdenPagoRetencion As orden_pago_retencion
    Public Property Proceso As proceso
    ''' <summary>
    ''' Entry list LiquidacionSource uses when no list is passed.
    ''' </summary>
    Public Property lstLibroDiario As List(Of libro_diario)
    ''' <summary>
    ''' Links payments and retentions to processes. AsentarDeuda filters it by the current order,
    ''' and ColumnasDeudas sums its apagar values.
    ''' </summary>
    Public Property lstPagoProvProceso As List(Of pago_prov_proceso)

    ''' <summary>
    ''' Adds one entry on the payment account, in currency M, for each process link of the current
    ''' order. Entries whose amount works out to zero are not added.
    ''' </summary>
    Protected Sub AsentarDeuda(ByVal M As moneda, ByRef LstDiario As List(Of libro_diario))
        Dim L As New libro_diario, importe As Decimal = 0, fecha As Date = OrdenPago.confirmado, Comprobante As String = OrdenPago.nro_orden, Cuota As Integer = 0
        ' A link is kept if it matches either a payment or a retention of the order; Or evaluates
        ' both Exists calls.
        For Each pg In lstPagoProvProceso.FindAll(Function(p) OrdenPago.lst_PagoProv.Exists(Function(x) x.id = p.pago_prov_id) Or OrdenPago.lst_OrdenPagoRetencion.Exists(Function(x) x.id = p.orden_pago_retencion_id))
            importe = 0
            Cuota = 0
            ' The date comes from the payment when it has an id, otherwise from the retention. If
            ' neither applies, fecha keeps the value it had before this step.
            If pg.Pago_prov.id > 0 Then
                fecha = pg.Pago_prov.fecha
            ElseIf pg.OrdenPagoRetencion.retencion_id > 0 Then
                fecha = pg.OrdenPagoRetencion.fecha
            End If
            Comprobante = OrdenPago.nro_orden
            Dim cta_pago_id As Integer
            If pg.cuenta_id <> 0 Then
                cta_pago_id = pg.cuenta_id
            Else
                ' Without an explicit account, the account named "CAJA EFECTIVO" is used; First
                ' throws if no such account exists.
                cta_pago_id = ClsEnumerados.Instancia.Cuentas.Where(Function(c) c.denominacion = "CAJA EFECTIVO").ToList.First.id
            End If
            Dim NroProceso = 0
            ' Swaps in the order's own payment or retention object and blanks the other side, so
            ' the currency checks below read the payment side. NroProceso stays 0 if neither
            ' matches.
            Dim PPP = OrdenPago.lst_PagoProv.Find(Function(p) p.id = pg.pago_prov_id)
            If Not (PPP Is Nothing) Then
                pg.Pago_prov = PPP
                pg.OrdenPagoRetencion = New orden_pago_retencion
                NroProceso = PPP.proceso_id
            Else
                Dim OPR = OrdenPago.lst_OrdenPagoRetencion.Find(Function(p) p.id = pg.orden_pago_retencion_id)
                If Not (OPR Is Nothing) Then
                    pg.OrdenPagoRetencion = OPR
                    pg.Pago_prov = New pago_prov
                    NroProceso = OPR.proceso_id
                End If
            End If
            ' A process entry on the same account overrides the date, voucher and installment
            ' count.
            Dim LD = pg.Proceso.lst_libro_diario.Find(Function(x) x.cuenta_id = cta_pago_id)
            If Not (LD Is Nothing) Then
                fecha = LD.vencimiento
                Comprobante = LD.comprobante
                Cuota = LD.cuotas
            End If
            ' Currency 1 uses the payment's own amount when its currency shares a base with M.
            ' Otherwise it uses the peso value, so importe 100 with v_APagarPeso 95000 records
            ' 95000.
            If M.id = 1 Then
                importe = IIf(pg.Pago_prov.Forma_pago.Moneda.TienenMismaBase(M), pg.importe, pg.v_APagarPeso)
            Else
                'el importe a pagar en la OP para la misma Moneda
                If pg.Pago_prov.Forma_pago.moneda_id = M.id And Not pg.Pago_prov.Forma_pago.Moneda.TienenMismaBase(pg.APagarMoneda) Then
                    importe = pg.importe
                ElseIf pg.apagar_moneda_id = M.id Then
                    'el importe a pagar en la OP que se realizo con una Moneda diferente
                    importe = pg.apagar
                End If
            End If
            L = New libro_diario(cta_pago_id, importe, 0, pg.conciliado, fecha, NroProceso, OrdenPago.Proveedor.entidad_id, M.id, pg.reg_real, Comprobante, pg.cuota, Cuota)
            If importe <> Decimal.Zero Then LstDiario.Add(L)
        Next
    End Sub

    ''' <summary>
    ''' Reposts each order line's entry with debit and credit swapped, so debe 500 and haber 0
    ''' become debe 0 and haber 500. Currency 1 takes every line; other currencies take only lines
    ''' in that currency.
    ''' </summary>
    Private Sub AsentarDeudaCancelada(M As moneda, ByRef LstDiario As List(Of libro_diario))
        Dim L = New libro_diario
        For Each Pg In OrdenPago.lst_OrdenPagoLinea
            If M.id = 1 OrElse Pg.vMonedaId = M.id Then
                L = Pg.crearLibroDiario()
                L.entidad_id = OrdenPago.Proveedor.entidad_id
                Dim debe As Decimal = L.debe
                Dim haber As Decimal = L.haber
                L.debe = haber
                L.haber = debe
                L.proceso_id = OrdenPago.proceso_id
                LstDiario.Add(L)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rows are cleared on each call. Amount columns added by earlier calls stay in the table.
    ''' </summary>
    Public Function LiquidacionSource(ByRef grilla As DataGridView, Optional lista As List(Of libro_diario) = Nothing) As DataTable

        If table.Columns.Count = 0 Then CrearColumnasFijas()
        table.Rows.Clear()

        If lista Is Nothing Then lista = lstLibroDiario

        ' Entries are sorted by due date before grouping. Groups keep the order of their first
        ' entry, so rows run by earliest due date, and each group's first entry is its earliest.
        For Each Search In lista.OrderBy(Function(l) l.vencimiento).GroupBy(Function(l) New With {Key .proceso_id = l.proceso_id, Key .cuota = l.cuota, Key .comprobante = l.comprobante}).ToList

            Dim r As DataRow = table.NewRow()

            CargarDatosFijos(Search.ToList, r)

            ' The three calls fill the real and conciliated, real and unconciliated, and non-real
            ' conciliated columns, in that order.
            ColumnasDeudas(grilla, r, Search.ToList, True)
            ColumnasDeudas(grilla, r, Search.ToList, True, False)
            ColumnasDeudas(grilla, r, Search.ToList, False)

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
    ''' Fixed values come from the group's first entry. The detail text names an invoice if the
    ''' voucher matches one, otherwise an expense, otherwise the raw voucher.
    ''' </summary>
    Protected Sub CargarDatosFijos(lstLd As List(Of libro_diario), r As DataRow)
        r.Item("libro_diario") = lstLd.First 'libro_diario
        r.Item("proceso_id") = lstLd.First.proceso_id
        r.Item("vencimiento") = lstLd.First.vencimiento
        r.Item("cuota") = lstLd.First.cuota
        r.Item("cuota_cuotas") = lstLd.First.cuota_cuotas
        Dim Fc = lstFacturas.Find(Function(f) f.nro_factura = lstLd.First.comprobante)
        If Fc IsNot Nothing Then
            r.Item("v_detalle") = Fc.v_PrefijoTipo & " " & Fc.nro_factura
            r.Item("factura_id") = Fc.id
            For Each LD In lstLd
                LD.comprobante = Fc.nro_factura
            Next
        Else
            Dim Gasto = lstGastos.Find(Function(f) f.comprobante = lstLd.First.comprobante)
            If Gasto IsNot Nothing Then
                r.Item("v_detalle") = "Fc " & Gasto.tipo & " " & Gasto.comprobante
                r.Item("gasto_id") = Gasto.id
            Else
                r.Item("v_detalle") = lstLd.First.comprobante
            End If
        End If
        'Agregar razón social si es CC de PROVEEDOR-CLIENTE:
        If lstLd.First.entidad_id <> Proveedor.entidad_id Then r.Item("v_detalle") &= " " & lstLd.First.Entidad.ApeyNom
    End Sub

    ''' <summary>
    ''' Uses only currency ids up to 2 that match the real and concil flags. Creditor amounts are
    ''' summed per currency, and zero totals are dropped.
    ''' </summary>
    Public Sub ColumnasDeudas(ByRef grilla As DataGridView, ByRef r As DataRow, lstLD As List(Of libro_diario), real As Boolean, Optional concil As Boolean = True)
        Dim prefIdMon As String
        Dim prefNom As String

        For Each Search In lstLD.Where(Function(l) l.moneda_id <= 2 And l.reg_real = real And l.conciliado = concil).GroupBy(Function(l) New With {Key .moneda_id = l.moneda_id, Key .conciliado = l.conciliado, Key .reg_real = l.reg_real}).Select(Function(b) New With {.importe = b.ToList.Sum(Function(x) x.v_ImporteAcreedor), .DB = b.First}).Where(Function(l) l.importe <> 0).ToList

            ' The column name joins a flag prefix, the currency id and the upper-cased name with
            ' underscores. For example, real, conciliated currency 2 named "dolar x" gives
            ' "DRC2__DOLAR_X".
            prefIdMon = Search.DB.moneda_id.ToString & "__" & Search.DB.Moneda.nombre.ToUpper.Replace(" ", "_")
            prefNom = IIf(real, "DR", "DF") & IIf(concil, "C", "N")

            If table.Columns.IndexOf(prefNom & prefIdMon) < 0 Then
                table.Columns.Add(prefNom & prefIdMon, GetType(String))
            End If

            Dim importeAP As Decimal = 0
            ' Sums apagar over all of lstPagoProvProceso for this currency and these flags, not
            ' only this row's entries. The cell reads as "150 | 1234.57".
            importeAP = lstPagoProvProceso.Where(Function(ppp) ppp.libro_diario.moneda_id = Search.DB.moneda_id And ppp.libro_diario.conciliado = concil And ppp.libro_diario.reg_real = real).Select(Function(ppp) ppp.apagar).Sum
            r.Item(prefNom & prefIdMon) = importeAP & " | " & Math.Round(Search.importe, 2)
            AgregarColumnaGrilla(grilla, prefNom & prefIdMon, Search.DB.v_Moneda.ToUpper)

        Next

    End Sub

    ''' <summary>
    ''' The column binds to the table column of the same name. It copies the template and style of
    ''' grid column 0, so the grid needs at least one column.
    ''' </summary>
    Protected Sub AgregarColumnaGrilla(ByRef grilla As DataGridView, PrefNombre As String, Header As String)
        Dim col As New DataGridViewColumn
        With col
            .DataPropertyName = PrefNombre
            .HeaderText = Header
            .Name = PrefNombre
            .CellTemplate = grilla.Columns(0).CellTemplate
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .DefaultCellStyle = grilla.DefaultCellStyle
        End With
        ' The name check means repeated calls for later rows add the column only once.
        If grilla.Columns(col.Name) Is Nothing Then grilla.Columns.Add(col)
    End Sub

    ''' <summary>
    ''' Posts all pending unaccredited payments after the user confirms; the dialog defaults to No.
    ''' </summary>
    Public Sub RegistrarValoresPagosPendientes()
        Dim pPend = pago_prov.FillListNoAcreditados_Temp(ClsVariablesSesion.Instancia.getConn)
        Dim OPs As List(Of orden_pago)
        If pPend.Count > 0 Then
            OPs = orden_pago.FillListByIds(pPend.Select(Function(x) x.orden_pago_id).Distinct.ToList, ClsVariablesSesion.Instancia.getConn)
            If MessageBox.Show("¿Está seguro de que desea registrar los valores de " & OPs.Count.ToString & " órdenes de pago?", "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Dim todoOK As Boolean = False
                ' Every order shares one transaction. Any exception rolls back all of them and
                ' shows the message.
                IniciarTrn()
                Try
                    For Each oP In OPs
                        OrdenPago = oP
                        'FILTRAR A LAS qUE TIENEN ProcesoId <> 0
                        Dim lstMon As New List(Of moneda)
                        lstMon.Add(New moneda(1))
                        ' Only pending payments of this order that have no process yet are posted.
                        OrdenPago.lst_PagoProv = pPend.FindAll(Function(x) x.orden_pago_id = OrdenPago.id And x.proceso_id = 0)
                        lstMon.AddRange(OrdenPago.lst_PagoProv.Select(Function(x) x.Forma_pago.Moneda))
                        ' Duplicate currencies are removed by id, keeping the first, so currency 1
                        ' is always posted first.
                        For Each Mon In lstMon.GroupBy(Function(m) m.id).Select(Function(b) b.First).ToList()
                            ContableLiquidacion(Mon, True, True)
                        Next
                        Dim LG As New log("REG DE VALORES ORDENES DE PAGO PENDIENTES", "orden_pago", oP.id, "Orden de Pago Nro: " & oP.nro_orden & " Prov: " & oP.Proveedor.v_ProveedorAyN)
                        LG.Insert(getConn, gettrn)
                    Next
                    ' The commit happens only after every order and its log entry succeed.
                    gettrn.Commit()
                    todoOK = True
                Catch ex As Exception
                    gettrn.Rollback()
                    MessageBox.Show("Ha ocurrido un error." & vbCrLf & ex.Message, "Error")
                End Try
                If todoOK Then MessageBox.Show("Se registraron los valores de las órdenes de pago pendientes.")
            End If
        End If
    End Sub

End Class
