Imports modEntidad.ClsPersona
Imports modEntities
Imports modEntities.clsPersona
Imports modEntities.clsProyecto
Imports modEntities.clsCaja
Imports modEntities.clsChequeRecibidoVenta
Imports modEntidad.frmAdministrarChequeRecibidoVenta
Imports modStock.ClsStock
Imports modStock
Imports modEntities.clsRemito
Imports modFiscal.ClsFiscal
Imports modStock.ClsDeposito
Imports modFunciones.ClsRegistrarGasto
Imports modEntities.clsItemPedido
Imports modEntities.clsListaPrecio
Imports modFiscal.ClsBaseImponible
Imports modFiscal
Imports modCandado
Imports modEntities.clsSucursal
Imports modFiscal.clsIvaConcepto
Imports modFiscal.clsBonificacion
Imports System
Imports modCuentas.ClsComprobanteCompra
Imports System.Math
Imports modArmaRoll
Imports modEntities.clsLibroIva
Imports modComunicacion
Imports modEntities.clsTipoDolar
Imports modEntities.frmTipoCambioMonedaVenta
Imports modEntities.clsSubRubroGasto
Imports modEntidad.frmAdministrarConceptoGastos
Imports modEntities.clsTipoComprobante
Imports modEntities.TiposFactura
Imports modEntidad.FrmOrdenPago

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer


#Region "Variables"



#End Region

End Class
