Imports modFunciones.ConstantesGlobales
Imports modEntidad
Imports modFunciones.FuncionesGlobales

Partial Public Class FrmRegistracionProv_2015
    Inherits System.Windows.Forms.Form

    Friend WithEvents gbxComprobante As System.Windows.Forms.GroupBox
    Friend WithEvents chkVencimiento As System.Windows.Forms.CheckBox
    Friend WithEvents dtpVencimiento As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtObservaciones As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtComprobante2 As System.Windows.Forms.TextBox
    Friend WithEvents txtComprobante1 As System.Windows.Forms.TextBox
    Friend WithEvents dtpFecha As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxTipo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbaRazonSocial As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lbaTitular As System.Windows.Forms.Label
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents lbaLegajo As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lbaCuit As System.Windows.Forms.Label
    Friend WithEvents lbaCuentaCte As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbcLineas As System.Windows.Forms.TabControl
    Friend WithEvents tbpMercaderia As System.Windows.Forms.TabPage
    Friend WithEvents tbpConcepto As System.Windows.Forms.TabPage
    Friend WithEvents btnAgregarLinea As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents numCant As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtCodigoProducto As System.Windows.Forms.TextBox
    Friend WithEvents chkSuntuario As System.Windows.Forms.CheckBox
    Friend WithEvents txtDescProd As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnBuscarProducto As System.Windows.Forms.Button
    Friend WithEvents cbxIva As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancelarLinea As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbpGasto As System.Windows.Forms.TabPage
    Friend WithEvents tbpRemito As System.Windows.Forms.TabPage
    Friend WithEvents tbpChequeRech As System.Windows.Forms.TabPage
    Friend WithEvents tbpServicio As System.Windows.Forms.TabPage
    Friend WithEvents txtServicio As System.Windows.Forms.TextBox
    Friend WithEvents btnAgregarConcepto As System.Windows.Forms.Button
    Friend WithEvents cbxServicio As System.Windows.Forms.ComboBox
    Friend WithEvents lblConcepto As System.Windows.Forms.Label
    Friend WithEvents cbxIvaConcepto As System.Windows.Forms.ComboBox
    Friend WithEvents lblIvaConcepto As System.Windows.Forms.Label
    Friend WithEvents btnCancelarConcepto As System.Windows.Forms.Button
    Friend WithEvents txtGasto As System.Windows.Forms.TextBox
    Friend WithEvents btnAgregarGasto As System.Windows.Forms.Button
    Friend WithEvents cbxGasto As System.Windows.Forms.ComboBox
End Class
