' FrmFacturaCompra: the purchase-invoice screen under the name Form1 uses. It is
' FrmRegistracionProv_2015 (register a supplier's invoice: lines, concepts, expenses, taxes,
' extras; accept saves it with its journal entries), opened for a new invoice of the supplier,
' or on the invoice handed over when there is one.
Imports modEntities

Public Class FrmFacturaCompra

    Public Sub New(sesion As ClsVariablesSesion, factura As factura, proveedor As proveedor)
        MyBase.New(proveedor, "COMPRA")
        InitializeComponent()
        ' An invoice handed over is shown (and modified) instead of a new one: a copy, with its
        ' own supplier, as FrmRegistracionProv_2015(factura) opens it.
        If factura IsNot Nothing Then
            Cls.Factura = factura.Clone
            Cls.Proveedor = Cls.Factura.Entidad.lst_Proveedor.First
            Cls.Factura.v_real = Cls.Factura.EsReal
            With Cls.Factura
                If .id > 0 Then Cls.descripcionLog = "MODIFICACION FACTURA Nro: " & .nro_factura & " " & .fecha.ToShortDateString & ". Proveedor: " & Cls.Proveedor.v_ProveedorAyN & ". Importe: $" & .v_TotalFactura.ToString & ". Observ: " & .observacion
            End With
        End If
    End Sub

End Class
