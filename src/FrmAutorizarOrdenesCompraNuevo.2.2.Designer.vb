Partial Class FrmAutorizarOrdenesCompraNuevo
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Cls = New ClsAutorizarOrdenesCompra()
        bgsOrdenesCompra = New System.Windows.Forms.BindingSource()
        bgsOrdenesCompraLinea = New System.Windows.Forms.BindingSource()
        bgsGastoLinea = New System.Windows.Forms.BindingSource()
        bgsImpuestos = New System.Windows.Forms.BindingSource()
        heredado = False
        ResetProv = False
        InitializeComponent()
    End Sub

End Class
