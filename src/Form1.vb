' Serves as a launcher for trying out purchasing, payment and stock screens against a database
' chosen at run time. The constructor fills the connection fields from saved settings. The connect
' button saves those fields back and copies them into the shared session in ClsVariablesSesion. It
' then loads the branch, the user and the company into that session, and only then enables the
' action buttons. Most action handlers load a supplier or delivery note by a fixed or typed id
' through the session connection and open the matching form, modally or not.
Imports modEntities
Public Class Form1

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Restores the values saved by the last connect. The two id boxes keep their designer text
        ' when the stored setting is empty.
        With My.Settings
            txtHost.Text = .host
            txtDb.Text = .db
            txtUser.Text = .user
            ' Conectar saves the password protected for this user; the setting's default is plain
            ' text and is shown as it is.
            Try
                ' DPAPI with CurrentUser scope means only the same Windows account can reverse the
                ' value. On another account the Catch shows the stored Base64 text instead.
                txtPass.Text = System.Text.Encoding.UTF8.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(.pass), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
            Catch
                txtPass.Text = .pass
            End Try
            If .sucId <> "" Then txtSucId.Text = .sucId
            If .usuId <> "" Then txtUsuId.Text = .usuId
        End With
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub btnConectar_Click(sender As Object, e As EventArgs) Handles btnConectar.Click
        Try
            With My.Settings
                .host = txtHost.Text
                .db = txtDb.Text
                .user = txtUser.Text
                ' The setting keeps only the protected, Base64-encoded bytes. Settings are saved
                ' before any database call, so they persist even if the connection below fails.
                .pass = Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(txtPass.Text), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
                .usuId = txtUsuId.Text
                .sucId = txtSucId.Text
                .Save()
            End With

            ClsVariablesSesion.DbDomain = My.Settings.host
            ClsVariablesSesion.Db = My.Settings.db
            ClsVariablesSesion.DbUser = My.Settings.user
            ' Takes the password from the textbox, not from the setting, because the setting now
            ' holds ciphertext.
            ClsVariablesSesion.DbPass = txtPass.Text

            ' Order matters: the branch must be filled first, because the company load reads
            ' Sucursal.empresa_id. A non-numeric id box makes CInt throw, so the Catch shows the
            ' message and the buttons keep their state.
            ClsVariablesSesion.Instancia.Sucursal.FillBysucursal(CInt(txtSucId.Text), ClsVariablesSesion.Instancia.getConn)
            ClsVariablesSesion.Instancia.Usuario.FillByUsuario(CInt(txtUsuId.Text), ClsVariablesSesion.Instancia.getConn)
            ClsVariablesSesion.Instancia.Empresa.FillByempresa(ClsVariablesSesion.Instancia.Sucursal.empresa_id, ClsVariablesSesion.Instancia.getConn)

            ' These buttons change only after all three loads succeed.
            gbxAcciones.Enabled = True
            btnConectar.Enabled = False
            btnDesconectar.Enabled = True
        Catch ex As Exception
            MessageBox.Show("No se pudo abrir la conexion " & ex.Message)
        End Try
    End Sub

    Private Sub btnDesconectar_Click(sender As Object, e As EventArgs) Handles btnDesconectar.Click
        ' Only closes the shared connection. The session objects loaded on connect stay in
        ' ClsVariablesSesion.
        ClsVariablesSesion.Instancia.getConn.Close()
        gbxAcciones.Enabled = False
        btnConectar.Enabled = True
        btnDesconectar.Enabled = False
    End Sub

    Private Sub btnPagoProv_Click(sender As Object, e As EventArgs) Handles btnPagoProv.Click
        ' The payment dialog gets an empty order and Nothing. Dispose follows ShowDialog because a
        ' modal form is not disposed on close.
        Dim dlg As New DlgPagoProveedor(New orden_pago, Nothing)
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub btnPagosProv_Click(sender As Object, e As EventArgs) Handles btnPagosProv.Click
        Dim ordPag As New orden_pago
        Dim prv As New proveedor
        ' Loads a fixed supplier id and attaches it to a new, otherwise empty payment order.
        prv.FillByproveedor(21, ClsVariablesSesion.Instancia.getConn)
        ordPag.Proveedor = prv
        Dim frm As New FrmPagosProv(ordPag)
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles FacturaCompra.Click
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        ' Find returns Nothing when no invoice has tipo_factura "COMPRA", and that Nothing is
        ' passed on to the form.
        Dim fac As factura = factura.FillList(ClsVariablesSesion.Instancia.getConn).Find(Function(x) x.tipo_factura = "COMPRA")
        Dim form As New FrmFacturaCompra(ClsVariablesSesion.Instancia, fac, prv)
        form.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles FacturaCompraCantidad.Click
        Dim prv As New proveedor
        prv.FillByproveedor(25, ClsVariablesSesion.Instancia.getConn)
        Dim rem1 As New remito()
        rem1.FillByremito(372, ClsVariablesSesion.Instancia.getConn)
        ' Replaces the session user loaded on connect with a fixed id. Every later screen sees
        ' this user until the next connect.
        ClsVariablesSesion.Instancia.Usuario.FillByUsuario(4083, ClsVariablesSesion.Instancia.getConn)
        Dim lista As New List(Of remito)
        lista.Add(rem1)
        Dim fcc As New FrmFacturaCompraCantidad(prv, lista, True, ClsVariablesSesion.Instancia, False, False, False)
        fcc.Show()
    End Sub

    Private Sub btnActualizarPrecio_Click(sender As Object, e As EventArgs) Handles btnActualizarPrecio.Click
        Dim frm As New FrmActualizacionPreciosProd
        frm.Show()
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)
        Dim frm As New FrmOrdenCompra(prv, ClsVariablesSesion.Instancia)
        frm.Show()
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        Dim frm As New frmCred_deb_tipo
        frm.Show()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim prv As New proveedor
        prv.FillByproveedor(3846, ClsVariablesSesion.Instancia.getConn)
        Dim frm As New FrmNotaCredDebProv(ClsVariablesSesion.Instancia, prv, "C", True)
        frm.Show()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim frm As New frmCreditoDebito(ClsVariablesSesion.Instancia)
        frm.Show()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOrdenesDePago_Click(sender As Object, e As EventArgs) Handles btnOrdenesDePago.Click
        Dim prv As New proveedor
        prv.FillByproveedor(1, ClsVariablesSesion.Instancia.getConn)

        Dim frm As New FrmOrdenesDePago(prv, ClsVariablesSesion.Instancia)
        ' The payment-methods option is set to OCULTAR before Show, so the form has it when it
        ' loads.
        frm.cfg_mostrarFormasDePago = FrmOrdenesDePago.mostrarFormasDePago.OCULTAR
        frm.Show()
    End Sub

    Private Sub btnCentroCostos_Click(sender As Object, e As EventArgs) Handles btnCentroCostos.Click
        Dim frm As New FrmCentroCostos
        frm.Show()
    End Sub

    Private Sub btnPagoSimple_Click(sender As Object, e As EventArgs) Handles btnPagoSimple.Click
        Dim prv As New proveedor
        prv.FillByproveedor(991, ClsVariablesSesion.Instancia.getConn)

        Dim frm As New FrmLiquidacionSimple(prv)
        frm.Show()
    End Sub

    Private Sub btnAutorizarOC_Click(sender As Object, e As EventArgs) Handles btnAutorizarOC.Click
        Dim frm As New FrmAutorizarOrdenesCompraNuevo
        frm.Show()
    End Sub

    Private Sub btnImportarPreciosExcel_Click(sender As Object, e As EventArgs) Handles btnImportarPreciosExcel.Click

    End Sub

    Private Sub btnFrmRegInfCompVentas_Click(sender As Object, e As EventArgs) Handles btnFrmRegInfCompVentas.Click
        Dim frm As New FrmRegInfCompVentas
        frm.Show()
    End Sub

    ''' <summary>
    ''' One handler serves both buttons, and the sender decides whether the note is an intake or an
    ''' outflow.
    ''' </summary>
    Private Sub btnRemExProv_Click(sender As Object, e As EventArgs) Handles btnRemExEgrProv.Click, btnRemExIngProv.Click
        Dim prov As New proveedor
        ' The CDbl range test runs before CInt so an out-of-range value such as "3000000000" fails
        ' instead of overflowing. The trailing CInt is used as a Boolean, so an id of 0 takes the
        ' message branch. A decimal such as "12.7" passes and rounds to 13.
        If IsNumeric(txtId.Text) AndAlso CDbl(txtId.Text) >= Integer.MinValue AndAlso CDbl(txtId.Text) <= Integer.MaxValue AndAlso CInt(txtId.Text) Then
            Dim id As Integer = CInt(txtId.Text)
            Dim esIngreso As Boolean = (sender Is btnRemExIngProv)
            prov.FillByproveedor(id, ClsVariablesSesion.Instancia.getConn)
            ' A supplier whose id is still not positive after the fill is reported as not found.
            If prov.id > 0 Then
                Dim frm As New modStock.FrmRemitoExistencia(esIngreso, prov, Nothing, Nothing, Nothing, False)
                frm.ShowDialog()
                frm.Dispose()
            Else
                MessageBox.Show("No se encontro el proveedor de id=" & id)
            End If
        Else
            MessageBox.Show("Ingrese un ID de Proveedor en el textbox de la pantalla.")
        End If
    End Sub

    Private Sub btnRemExSuc_Click(sender As Object, e As EventArgs) Handles btnRemExEgrSuc.Click, btnRemExIngrSuc.Click
        ' The outflow button opens an empty note. The intake button first loads an existing
        ' delivery note by the typed id, using the same numeric check as the supplier handler.
        If (sender Is btnRemExEgrSuc) Then
            Dim frm As New modStock.FrmRemitoExistencia
            frm.ShowDialog()
            frm.Dispose()
        Else
            Dim rem1 As New remito
            If IsNumeric(txtId.Text) AndAlso CDbl(txtId.Text) >= Integer.MinValue AndAlso CDbl(txtId.Text) <= Integer.MaxValue AndAlso CInt(txtId.Text) Then
                Dim id As Integer = CInt(txtId.Text)
                rem1.FillByremito(id, ClsVariablesSesion.Instancia.getConn)
                Dim frm As New modStock.FrmRemitoExistencia(rem1, "", False, Nothing, False)
                frm.ShowDialog()
                frm.Dispose()
            Else
                MessageBox.Show("Ingrese un ID de Remito en el textbox de la pantalla.")
            End If
        End If

    End Sub

End Class
