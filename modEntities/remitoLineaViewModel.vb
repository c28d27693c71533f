''' <summary>
''' One row of the remito detail grids of FrmRemitosProveedor (built by ClsRemitosProveedor from
''' the note's lines, or by remito.getRemitoLineaMovimientoProductoIngreso from its stock entries).
''' </summary>
Public Class remitoLineaViewModel
    Public Property cantidad As Decimal
    Public Property producto_id As Integer
    Public Property producto_stk_id As Integer
    Public Property gasto_tipo_id As Integer
    Public Property codigo As String = ""
    Public Property descripcion As String = ""
    Public Property costoUnitario As Decimal
    Public Property costoTotal As Decimal
    Public Property precioVenta As Decimal
    Public Property nroFactura As String = ""
    Public Property vDescripcionCompleta As String = ""
    Public Property v_CodProducto As String = ""
    Public Property v_CodigoBarra As String = ""
    Public Property vCodBarProvCatalogo As String = ""
    Public Property v_CantidadPendienteFacturaLinea As Decimal
    Public Property v_CantPendienteIngr As Decimal
    Public Property vAdicOrden As String = ""
    Public Property DepositoOrigenNombre As String = ""
    Public Property DepositoDestinoNombre As String = ""
End Class
