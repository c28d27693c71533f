Imports System.Windows.Forms
Imports modCompras

''' <summary>
''' Payments to suppliers on the demo rows of the pagos section: supplier 991 owes
''' invoices of 1000 and 800, has a credit note of 150 and an advance of 200; supplier 1 has the
''' confirmed order 40001 (800 of an invoice of 1200). Tests that save roll back at their end.
''' </summary>
Public Class PagosTests
    Implements IClassFixture(Of BaseDatos)

    ''' <summary>
    ''' This runs before every test and sets the same session branch 3, user 1 and company that the
    ''' liquidation and payment classes read.
    ''' </summary>
    Public Sub New(bd As BaseDatos)
        With ClsVariablesSesion.Instancia
            .Sucursal.FillBysucursal(3, .getConn)
            .Usuario.FillByUsuario(1, .getConn)
            .Empresa.FillByempresa(.Sucursal.empresa_id, .getConn)
        End With
    End Sub

    ''' <summary>
    ''' Returns a fresh supplier filled from the given row on the session connection.
    ''' </summary>
    Private Shared Function Proveedor(id As Integer) As proveedor
        Dim p As New proveedor
        p.FillByproveedor(id, ClsVariablesSesion.Instancia.getConn)
        Return p
    End Function

    Private Shared Function Pago(formaPagoId As Integer, importe As Decimal) As pago_prov
        ' Find returns Nothing for an id that is not among the loaded payment forms. The date is
        ' always today.
        Dim pp As New pago_prov With {.Forma_pago = ClsEnumerados.Instancia.Formas_Pago.Find(Function(f) f.id = formaPagoId), .importe = importe, .fecha = ClsMain.FechaHoy}
        ' The forma_pago_id key is also set on its own, beside the Forma_pago object given in the
        ' initializer.
        pp.forma_pago_id = formaPagoId
        Return pp
    End Function

    Private Shared Function Numero(sql As String, ParamArray pars As Object()) As Decimal
        ' This runs on the session's connection and transaction, with the parameters given as name
        ' and value pairs.
        Dim v = EntidadBase.Escalar(sql, ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn, pars)
        ' A SUM over no rows comes back as DBNull, and that is read as 0 so that the sums can be
        ' compared.
        Return If(v Is Nothing OrElse IsDBNull(v), 0D, CDec(v))
    End Function

    ''' <summary>What Pago Simple (FrmLiquidacionSimple) does on Seleccionar and Confirmar, inside a transaction left open.</summary>
    Private Shared Function Liquidar(proveedorId As Integer, monto As Decimal, ParamArray pagos As pago_prov()) As ClsLiquidacionProv
        ' The order's supplier must be the same as the liquidation's before any vouchers are
        ' loaded.
        Dim liq As New ClsLiquidacionProv With {.Proveedor = Proveedor(proveedorId)}
        liq.OrdenPago.Proveedor = liq.Proveedor
        ' All of the supplier's vouchers from the year 2000 up to today are loaded, so every debt
        ' of the seeded data is available.
        liq.CargarComprobantesDisponibles(New Date(2000, 1, 1), ClsMain.FechaHoy)
        ' The amount chooses which vouchers are paid and how much of each. For example, with 1300
        ' the choice is -150 for the credit note, 1000 and 450.
        liq.SeleccionarComprobantes(monto)
        liq.OrdenPago.lst_PagoProv.AddRange(pagos)
        liq.CrearOrdenPagoSeleccion()
        ' Each selected entry becomes a copy whose sign decides its side. A negative amount goes
        ' to debe: for example, -150 gives debe 150 and haber 0. A positive amount goes to haber.
        liq.lstLibroDiario = liq.lstLibroDiarioSel.Select(Function(l)
                                                              Dim ld As libro_diario = l.Clone
                                                              ld.debe = If(l.vImporteModificado < 0, -l.vImporteModificado, 0)
                                                              ld.haber = If(l.vImporteModificado > 0, l.vImporteModificado, 0)
                                                              Return ld
                                                          End Function).ToList
        ' The next order number is taken before the transaction is opened.
        liq.OrdenPago.nro_orden = orden_pago.ReturnLastNro(0)
        ' The transaction must be open before the payments are linked. It is returned still open,
        ' and every caller rolls it back in Finally.
        liq.IniciarTrn()
        For Each pp In liq.OrdenPago.lst_PagoProv
            ' Each payment is linked to the debts it will pay. This must happen before Confirmar,
            ' which saves the links.
            liq.VincularPagoADedua(pp)
        Next
        Return liq
    End Function

    Private Shared Sub Confirmar(liq As ClsLiquidacionProv)
        ' The pending order is preserved first, and then the liquidation is confirmed with three
        ' null arguments and False.
        liq.PreservarOrdenPagoPendiente(False)
        liq.ConfirmarLiquidacion(Nothing, Nothing, Nothing, False)
    End Sub

    Private Shared Function Pendiente(entidadId As Integer) As Decimal
        ' The whole date range is used, so the sum of v_ImporteAcreedor is all that the entity is
        ' still owed.
        Return libro_diario.FillListDeudaPendienteProv(entidadId, Date.MinValue, Date.MaxValue, Nothing, Nothing, 0).Sum(Function(l) l.v_ImporteAcreedor)
    End Function

    ' ---- DlgPagoProveedor specifies a payment and saves nothing ----

    <Fact>
    Public Sub PagoProveedor_DevuelveElPagoYRechazaImporteCero()
        Dim antes = Numero("SELECT COUNT(*) FROM pago_prov")
        ' The dialog only specifies payments: Tag holds the list on success and stays Nothing
        ' while the input is refused.
        Using dlg As New DlgPagoProveedor(New orden_pago, Nothing)
            dlg.Show()
            Dim importe = dlg.Controls.Find("txtImporte", True)(0)
            Dim aceptar = CType(dlg.Controls.Find("btnAceptar", True)(0), Button)
            importe.Text = "0"
            ' An amount of 0 is refused, so no list is set in Tag.
            aceptar.PerformClick()
            Assert.Null(dlg.Tag)
            importe.Text = "250"
            aceptar.PerformClick()
            Dim pagos = CType(dlg.Tag, List(Of pago_prov))
            Assert.Equal(250D, pagos.Single.importe)
            ' With no form of payment chosen, the dialog's payment is cash.
            Assert.Equal("EFECTIVO", pagos.Single.Forma_pago.tipo)
        End Using
        ' The unchanged pago_prov count shows that the dialog saves nothing itself.
        Assert.Equal(antes, Numero("SELECT COUNT(*) FROM pago_prov"))
    End Sub

    <Fact>
    Public Sub PagoProveedor_LaGrillaMuestraLosChequesPropios()
        Using dlg As New DlgPagoProveedor(New orden_pago, Nothing)
            dlg.Show()
            Dim forma = CType(dlg.Controls.Find("cbxFormaPago", True)(0), ComboBox)
            forma.SelectedItem = forma.Items.Cast(Of forma_pago).First(Function(f) f.tipo = "CHEQUE PROPIO")
            dlg.Controls.Find("txtImporte", True)(0).Text = "150"
            ' Choosing CHEQUE PROPIO and clicking btnAgregarCheque adds a row to the cheque grid
            ' for the typed amount, dated today.
            CType(dlg.Controls.Find("btnAgregarCheque", True)(0), Button).PerformClick()
            Dim fila = CType(dlg.Controls.Find("dgvPagoProvCheques", True)(0), DataGridView).Rows(0)
            Assert.Equal(150D, CDec(fila.Cells("colChImporte").Value))
            Assert.Equal("Banco de la Nación Argentina", fila.Cells("colChBanco").Value)
            Assert.Equal(ClsMain.FechaHoy, CDate(fila.Cells("colChPago").Value))
        End Using
    End Sub

    ''' <summary>
    ''' Order 40001 already holds a transfer: with cheques the dialog still asks for a cheque, and the
    ''' deposit box's data goes to the cheque alone, leaving the transfer's reference as it was.
    ''' </summary>
    <Fact>
    Public Sub PagoProveedor_ChequeConOtroPagoEnLaOrden_PideElChequeYSoloEsteTomaElDeposito()
        Dim op As New orden_pago
        ' Order 40001 already holds an 800 transfer with reference TRF-0100, and this is passed to
        ' the dialog as its order.
        op.FillByorden_pago(40001, ClsVariablesSesion.Instancia.getConn)
        Using dlg As New DlgPagoProveedor(ClsVariablesSesion.Instancia, op)
            dlg.Show()
            Dim forma = CType(dlg.Controls.Find("cbxFormaPago", True)(0), ComboBox)
            forma.SelectedItem = forma.Items.Cast(Of forma_pago).First(Function(f) f.tipo = "CHEQUE PROPIO")
            dlg.Controls.Find("txtImporte", True)(0).Text = "150"
            CType(dlg.Controls.Find("chkDeposito", True)(0), CheckBox).Checked = True
            dlg.Controls.Find("txtNroReferencia", True)(0).Text = "DEP-7"
            Dim aceptar = CType(dlg.Controls.Find("btnAceptar", True)(0), Button)
            aceptar.PerformClick()
            ' Aceptar with a cheque form but no cheque added is refused, even though the order
            ' already has another payment.
            Assert.Null(dlg.Tag)
            CType(dlg.Controls.Find("btnAgregarCheque", True)(0), Button).PerformClick()
            aceptar.PerformClick()
            Dim pagos = CType(dlg.Tag, List(Of pago_prov))
            ' The existing transfer comes first and keeps its own reference. Only the new cheque
            ' takes the deposit reference DEP-7.
            Assert.Equal({"TRANSFERENCIA|TRF-0100", "CHEQUE PROPIO|DEP-7"}, pagos.Select(Function(p) p.Forma_pago.tipo & "|" & p.Pago_prov_cuenta.nro_referencia).ToArray)
        End Using
    End Sub

    ' ---- FrmPagosProv loads the payments of the order ----

    <Fact>
    Public Sub PagosProv_CargaLosPagosDeLaOrden()
        Dim op As New orden_pago
        op.FillByorden_pago(40001, ClsVariablesSesion.Instancia.getConn)
        Dim cls As New ClsPagosProveedores With {.OrdenPago = op, .Proveedor = op.Proveedor}
        ' This loads the payments of the order set above: the single 800 transfer with reference
        ' TRF-0100.
        cls.getPagosOrden()
        Assert.Equal(800D, cls.lst_PagoProv.Single.importe)
        Assert.Equal("TRF-0100", cls.lst_PagoProv.Single.Pago_prov_cuenta.nro_referencia)
    End Sub

    ''' <summary>
    ''' Clicks the screen's buttons in turn: DlgPagoProveedor gets the cash amount and Aceptar; each
    ''' message is kept and answered Yes where it asks. Returns the messages.
    ''' </summary>
    Private Shared Function PagarEnPantalla(f As Form, importe As String, ParamArray botones() As String) As List(Of String)
        Dim mensajes As New List(Of String)
        ' The buttons are clicked in the order given, inside ConDialogos, so every dialog they
        ' open passes through the handler.
        ConDialogos(Sub()
                        For Each b In botones
                            CType(f.Controls.Find(b, True)(0), Button).PerformClick()
                        Next
                    End Sub,
                    Sub(d)
                        If TypeOf d Is DlgPagoProveedor Then
                            d.Controls.Find("txtImporte", True)(0).Text = importe
                            CType(d.Controls.Find("btnAceptar", True)(0), Button).PerformClick()
                        Else
                            mensajes.Add(Texto(d))
                            ' Questions are answered Yes so that the flow goes on. Plain notices
                            ' are closed, and their texts are still collected.
                            Dim si = d.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Yes")
                            If si Is Nothing Then d.Close() Else si.PerformClick()
                        End If
                    End Sub)
        Return mensajes
    End Function

    ''' <summary>Supplier 21 owes 1,200: a payment of 1,300 is refused with a message and nothing is written.</summary>
    <Fact>
    Public Sub PagosProv_NoConfirmaPagosMayoresQueLaDeuda()
        ' The orders and ledger rows are counted together, so a write to either table makes the
        ' final check fail.
        Dim antes = Numero("SELECT COUNT(*) FROM orden_pago") + Numero("SELECT COUNT(*) FROM libro_diario")
        Using f As New FrmPagosProv(New orden_pago With {.Proveedor = Proveedor(21)})
            f.Show()
            Dim mensajes = PagarEnPantalla(f, "1300", "btnAgregar", "btnConfirmar")
            ' The first message is the confirmation question, answered Yes. The second is the
            ' refusal, with 1300 against the 1200 owed.
            Assert.Equal({"¿Confirma los pagos?", "Los pagos (" & 1300D.ToString("N2") & ") superan lo pendiente del proveedor (" & 1200D.ToString("N2") & ")."}, mensajes)
        End Using
        Assert.Equal(antes, Numero("SELECT COUNT(*) FROM orden_pago") + Numero("SELECT COUNT(*) FROM libro_diario"))
    End Sub

    ' ---- FrmOrdenesDePago lists, voids and deletes an order ----

    <Fact>
    Public Sub OrdenesDePago_AnularYEliminarDeshacenLaOrden()
        Dim cls As New ClsOrdenesDePago With {.Proveedor = Proveedor(1)}
        ' The date range must return exactly one order for supplier 1, and it is checked to be
        ' 40001.
        Dim op = cls.getOrdenesDePago(New Date(2026, 12, 1), ClsMain.FechaHoy).Single
        Assert.Equal(40001, op.id)
        ' The pending debt and the supplier account balance are captured first, so the annulment's
        ' effect can be measured as a difference of 800.
        Dim antes = Pendiente(1001)
        Dim saldo = Numero("SELECT SUM(haber - debe) FROM libro_diario WHERE cuenta_id = 21100101")
        Dim liq As New ClsLiquidacionProv With {.OrdenPago = op, .Proveedor = cls.Proveedor}
        liq.IniciarTrn()
        Try
            ' Annulling writes inside the transaction opened above. The Finally block rolls back
            ' everything, including the deletion.
            liq.AnularOrdenPago()
            Assert.True(op.anulado > 0)
            ' The 800 it paid is owed again, in the pending list and in the supplier's account.
            Assert.Equal(antes + 800D, Pendiente(1001))
            Assert.Equal(saldo + 800D, Numero("SELECT SUM(haber - debe) FROM libro_diario WHERE cuenta_id = 21100101"))
            ' The value of anulado is kept because the deletion check uses it as the process id of
            ' the annulment entries.
            Dim anulado = op.anulado
            cls.OrdenPago = op
            Assert.True(cls.EliminarOrdenDePago())
            ' After deletion, nothing with this order remains: no order, payments, lines, process
            ' links, or ledger rows of process 40008 or of the annulment.
            Assert.Equal(0D, Numero("SELECT COUNT(*) FROM orden_pago WHERE id = 40001") + Numero("SELECT COUNT(*) FROM pago_prov WHERE orden_pago_id = 40001") +
                              Numero("SELECT COUNT(*) FROM orden_pago_linea WHERE orden_pago_id = 40001") + Numero("SELECT COUNT(*) FROM pago_prov_proceso WHERE pago_prov_id = 40001") +
                              Numero("SELECT COUNT(*) FROM libro_diario WHERE proceso_id IN (40008, @a)", "@a", anulado))
        Finally
            liq.getTrn.Rollback()
        End Try
    End Sub

    ' ---- Pago Simple (FrmLiquidacionSimple): debts, selection, two payments, lines, confirmation ----

    <Fact>
    Public Sub LiquidacionSimple_ConfirmaLaOrdenConSusLineasPagosYAsientos()
        ' A transfer of 800 (form 5) and cash of 500 (form 1) pay 1300 against the -150 + 1000 +
        ' 450 that is selected.
        Dim liq = Liquidar(991, 1300D, Pago(5, 800D), Pago(1, 500D))
        Try
            Confirmar(liq)
            Dim op = liq.OrdenPago
            Assert.True(op.confirmado > ClsMain.FechaHoy.AddDays(-1))
            ' The lines follow the selection: the credit note first, then the older invoice in
            ' full, then 450 of the 800 invoice.
            Assert.Equal({-150D, 1000D, 450D}, orden_pago_linea.FillListByOrden_pago(op.id, Nothing).Select(Function(l) l.importe).ToArray)
            Assert.Equal(2D, Numero("SELECT COUNT(*) FROM pago_prov WHERE orden_pago_id = @op AND proceso_id = @p", "@op", op.id, "@p", op.proceso_id))
            ' The transfer (a conciliado form) is linked to the oldest conciliado invoice.
            Assert.Equal(800D, Numero("SELECT SUM(apagar) FROM pago_prov_proceso WHERE proceso_id = 40001"))
            ' The supplier account's debe for this process is the 1300 selected, which is the
            ' total of both payments.
            Assert.Equal(1300D, Numero("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21100991", "@p", op.proceso_id))
        Finally
            liq.getTrn.Rollback()
        End Try
    End Sub

    ''' <summary>
    ''' Pago Simple proposes what the pending debts come to (the credit note included), and refuses
    ''' payments that don't add up to the amount selected, writing nothing.
    ''' </summary>
    <Fact>
    Public Sub LiquidacionSimple_ProponeLaDeudaYNoConfirmaPagosDistintosDeLoSeleccionado()
        Dim antes = Numero("SELECT COUNT(*) FROM orden_pago")
        Using f As New FrmLiquidacionSimple(Proveedor(991))
            f.Show()
            Dim monto = f.Controls.Find("txtMonto", True)(0)
            ' The proposed amount is the two invoices less the credit note: 1000 + 800 - 150 =
            ' 1650. The advance is not taken off.
            Assert.Equal(1650D, CDec(monto.Text))
            monto.Text = "150"
            CType(f.Controls.Find("btnSeleccionar", True)(0), Button).PerformClick()
            ' A payment of 100 against a selection of 150 is refused after Confirmar, and the
            ' unchanged orden_pago count shows that nothing was written.
            Dim mensajes = PagarEnPantalla(f, "100", "btnAgregarPago", "btnConfirmar")
            Assert.Equal({"Los pagos (" & 100D.ToString("N2") & ") deben sumar el importe seleccionado (" & 150D.ToString("N2") & ")."}, mensajes)
        End Using
        Assert.Equal(antes, Numero("SELECT COUNT(*) FROM orden_pago"))
    End Sub

    <Fact>
    Public Sub LiquidacionSimple_ElAnticipoAplicadoNoSeOfreceDeNuevo()
        ' Form 8 is the one whose account is checked below: the whole advance of 200 is applied to
        ' a selection of 200.
        Dim liq = Liquidar(991, 200D, Pago(8, 200D))
        Try
            Confirmar(liq)
            ' Once all 200 is applied, the debe - haber of that account for entity 1991 is 0.
            Assert.Equal(0D, Numero("SELECT SUM(debe - haber) FROM libro_diario WHERE cuenta_id = 11400001 AND entidad_id = 1991"))
            Dim cls As New ClsPagosProveedores With {.Proveedor = Proveedor(991)}
            ' The advances are loaded again from the ANTICIPO form's account, and none is offered
            ' because none is left.
            cls.CargarAnticipos(ClsEnumerados.Instancia.Formas_Pago.Find(Function(f) f.tipo = "ANTICIPO").Cuenta, True, True)
            Assert.Empty(cls.lst_LibroDiario)
        Finally
            liq.getTrn.Rollback()
        End Try
    End Sub

    <Fact>
    Public Sub LiquidacionSimple_NoAplicaMasQueLoQueQuedaDeLosAnticipos()
        ' Only 200 of advance exists, so applying 300 makes Confirmar throw. ThrowsAny accepts any
        ' exception type.
        Dim liq = Liquidar(991, 300D, Pago(8, 300D))
        Try
            Assert.ThrowsAny(Of Exception)(Sub() Confirmar(liq))
        Finally
            liq.getTrn.Rollback()
        End Try
    End Sub

    ' ---- DlgAnticiposProv lists the supplier's advances ----

    <Fact>
    Public Sub AnticiposProv_ListaElAnticipoDelProveedor()
        Dim cls As New ClsPagosProveedores With {.Proveedor = Proveedor(991)}
        ' The supplier's advances are read from the ANTICIPO form's account, and the single row is
        ' the advance of 200.
        cls.CargarAnticipos(ClsEnumerados.Instancia.Formas_Pago.Find(Function(f) f.tipo = "ANTICIPO").Cuenta, True, True)
        Assert.Equal(200D, cls.lst_LibroDiario.Single.v_Importe)
    End Sub

    ' FrmCuentaProveedor and FrmGestionBanco: the statement is the account's movements with the balance.

    Private Shared Function Estado(frm As Control) As System.Data.DataTable
        ' The statement is read straight from the DataTable bound to the rvCuenta report viewer.
        ' The search also goes into child controls, so a tab page works as well as a form.
        Return CType(CType(frm.Controls.Find("rvCuenta", True)(0), Telerik.ReportViewer.WinForms.ReportViewer).Report.DataSource, System.Data.DataTable)
    End Function

    <Fact>
    Public Sub CuentaProveedor_MuestraLosMovimientosConElSaldo()
        Using frm As New FrmCuentaProveedor(ClsVariablesSesion.Instancia, Proveedor(991), New Date(2026, 11, 21), New Date(2026, 12, 31))
            ' CargarReporte builds the statement without the form being shown.
            frm.CargarReporte()
            ' Only the credit note falls in the dates; the balance counts the two invoices before them.
            Dim fila = Estado(frm).Rows.Cast(Of System.Data.DataRow).Single
            Assert.Equal("NC A 0001-00000401", fila("Comprobante"))
            ' The balance is the two earlier invoices less the credit note: 1000 + 800 - 150 =
            ' 1650.
            Assert.Equal(1650D, CDec(fila("Saldo")))
        End Using
    End Sub

    <Fact>
    Public Sub GestionBanco_MuestraLaCuentaDelBancoComoProveedor()
        Dim cuenta As New banco_sucursal_cuenta
        cuenta.FillBybanco_sucursal_cuenta(1, ClsVariablesSesion.Instancia.getConn)
        Using frm As New FrmGestionBanco(cuenta)
            frm.Show()
            Dim tbc = CType(frm.Controls.Find("tbcBanco", True)(0), TabControl)
            ' The statement is on the last tab, and selecting it is what fills that tab's viewer.
            tbc.SelectedIndex = tbc.TabCount - 1
            Dim fila = Estado(tbc.SelectedTab).Rows.Cast(Of System.Data.DataRow).Single
            Assert.Equal("ND A 0001-00001501", fila("Comprobante"))
            Assert.Equal(350D, CDec(fila("Haber")))
        End Using
    End Sub

    ' ---- the rules ----

    <Fact>
    Public Sub SeleccionarComprobantes_NotaDeCreditoEnteraYLaDeudaMasViejaPrimero()
        Dim liq As New ClsLiquidacionProv With {.Proveedor = Proveedor(991)}
        liq.CargarComprobantesDisponibles(New Date(2000, 1, 1), ClsMain.FechaHoy)
        liq.SeleccionarComprobantes(900D)
        ' The credit note is taken whole, then the oldest debt. For 900: -150 + 1000 = 850, and
        ' the next invoice supplies the remaining 50.
        Assert.Equal({-150D, 1000D, 50D}, liq.lstLibroDiarioSel.Select(Function(l) CDec(l.vImporteModificado)).ToArray)
    End Sub

    <Fact>
    Public Sub DeudaPendiente_EsLaDeudaMenosLoPagadoYNoCuentaOrdenesAnuladas()
        ' A single transfer pays the full 1300 selected.
        Dim liq = Liquidar(991, 1300D, Pago(5, 1300D))
        Try
            Confirmar(liq)
            ' After the payment, the pending debt is 1650 - 1300 = 350.
            Assert.Equal(350D, Pendiente(1991))
            ' The supplier's account says the same as the pending list.
            Assert.Equal(350D, Numero("SELECT SUM(haber - debe) FROM libro_diario WHERE cuenta_id = 21100991"))
            ' Annulling the order inside the same transaction brings the whole 1650 back to
            ' pending.
            liq.AnularOrdenPago()
            Assert.Equal(1650D, Pendiente(1991))
        Finally
            liq.getTrn.Rollback()
        End Try
    End Sub

    <Fact>
    Public Sub VincularPago_CadaFormaPagaLasDeudasDeSuTipoHastaSuSaldo()
        ' Supplier 21: a B invoice of 500 (conciliado) and an X invoice of 700 (not conciliado).
        Dim liq = Liquidar(21, 1200D, Pago(1, 900D), Pago(5, 900D))
        Try
            ' Each form pays only the debts of its own kind, up to the smaller of its amount and
            ' the debt. The cash of 900 pays the 700 X invoice, and the transfer of 900 pays the
            ' 500 B invoice.
            Dim efectivo = liq.OrdenPago.lst_PagoProv(0).lst_PagoProvProceso.Single
            Dim transferencia = liq.OrdenPago.lst_PagoProv(1).lst_PagoProvProceso.Single
            Assert.Equal({700D, 40005D}, {efectivo.apagar, CDec(efectivo.proceso_id)})
            Assert.Equal({500D, 40004D}, {transferencia.apagar, CDec(transferencia.proceso_id)})
        Finally
            liq.getTrn.Rollback()
        End Try
    End Sub

    <Fact>
    Public Sub Retencion_SeGuardaVinculadaYElAsientoBalancea()
        Dim liq = Liquidar(991, 1000D, Pago(5, 900D))
        Try
            ' A retention of 100 together with a transfer of 900 covers the 1000 selected. The
            ' retention is linked to the debt before Confirmar saves it.
            Dim ret As New orden_pago_retencion With {.retencion_id = 1, .importe_retenido = 100D, .fecha = ClsMain.FechaHoy}
            liq.lstOrdenPagoRetencion.Add(ret)
            liq.VincularRetencionADeuda(ret)
            Confirmar(liq)
            Dim p = liq.OrdenPago.proceso_id
            Assert.Equal(100D, Numero("SELECT SUM(apagar) FROM pago_prov_proceso WHERE retencion_id = 1 AND orden_pago_id = @op", "@op", liq.OrdenPago.id))
            ' The retention goes to haber in its own account, while the debe side is the full 1000
            ' paid to the supplier.
            Assert.Equal(100D, Numero("SELECT SUM(haber) FROM libro_diario WHERE proceso_id = @p AND cuenta_id = 21400001", "@p", p))
            ' The process's entry balances: total debe equals total haber.
            Assert.Equal(0D, Numero("SELECT SUM(debe) - SUM(haber) FROM libro_diario WHERE proceso_id = @p", "@p", p))
            Assert.Equal(1000D, Numero("SELECT SUM(debe) FROM libro_diario WHERE proceso_id = @p", "@p", p))
        Finally
            liq.getTrn.Rollback()
        End Try
    End Sub

    <Fact>
    Public Sub TomarPagosAnticipados_AplicaElAnticipoALaDeudaMasVieja()
        Dim liq As New ClsLiquidacionProv With {.Proveedor = Proveedor(991)}
        ' TomarPagosAnticipados works on lstLibroDiario. Here it is filled with the supplier's
        ' full pending list (entity 1991) rather than a selection.
        liq.lstLibroDiario = libro_diario.FillListDeudaPendienteProv(1991, Date.MinValue, Date.MaxValue, Nothing, Nothing, 0)
        liq.TomarPagosAnticipados()
        ' getSourceDeuda takes the advance off the debt: 1000 + 800 - 150 - 200.
        Dim deuda As Decimal = 0
        For Each d In liq.getSourceDeuda()
            deuda += d.deuda
        Next
        Assert.Equal(1450D, deuda)
    End Sub

End Class
