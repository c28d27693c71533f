''' <summary>
''' The AFIP code tables: nombre is the table (COMPROBANTES_COMPRAS, ...), codigo and descripcion
''' an entry. adicionales holds, for vouchers, TIPO (the letter) and TIPO_FACTURA (COMPRA,
''' NC COMPRA, ND COMPRA...).
''' </summary>
Public Class afip_tablas
    Inherits EntidadBase

    Public Const TABLA_COMPROBANTES_COMPRAS As String = "COMPROBANTES_COMPRAS"

    Public Property id As Integer
    Public Property nombre As String = ""
    Public Property codigo As String = ""
    Public Property descripcion As String = ""
    Public Property adicionales As String = ""

    Public Function getAdicional(clave As String) As String
        Return Adic.Leer(adicionales, clave)
    End Function

    ''' <summary>The purchase voucher codes (the session's shared list, so that items compare by reference).</summary>
    Private Shared Function ComprobantesCompra() As List(Of afip_tablas)
        Return ClsEnumerados.Instancia.lstAfipTablas.FindAll(Function(x) If(x.nombre, "").Trim.ToUpper = TABLA_COMPROBANTES_COMPRAS)
    End Function

    ''' <summary>The purchase vouchers of that kind whose letter is one of lstTipos.</summary>
    Public Shared Function GetListaComprobantesCompra(tipo_factura As String, lstTipos As List(Of String)) As List(Of afip_tablas)
        Return ComprobantesCompra().FindAll(Function(x) x.getAdicional("TIPO_FACTURA").ToUpper = If(tipo_factura, "").ToUpper AndAlso
                                                (lstTipos Is Nothing OrElse lstTipos.Contains(x.getAdicional("TIPO"))))
    End Function

    ''' <summary>The letter of the purchase voucher with that code.</summary>
    Public Shared Function GetFacturaTipo(codigo As String) As String
        Dim c = ComprobantesCompra().Find(Function(x) x.codigo = codigo)
        Return If(c Is Nothing, "", c.getAdicional("TIPO"))
    End Function

    ''' <summary>
    ''' The purchase voucher entry of an invoice: the AFIP code it was imported with, else the
    ''' entry of its kind and letter. Nothing when there is none.
    ''' </summary>
    Public Shared Function GetComprobanteCompra(f As factura) As afip_tablas
        Dim lst = ComprobantesCompra()
        Dim cod = f.getAdicional("afip_codigo_comprobante")
        If cod <> "" Then
            Dim c = lst.Find(Function(x) x.codigo = cod)
            If c IsNot Nothing Then Return c
        End If
        Return lst.Find(Function(x) x.getAdicional("TIPO_FACTURA").ToUpper = If(f.tipo_factura, "").ToUpper AndAlso x.getAdicional("TIPO") = f.tipo)
    End Function

    Public Shared Function GetCodigoComprobante(f As factura) As String
        Dim c = GetComprobanteCompra(f)
        Return If(c Is Nothing, "", c.codigo)
    End Function

End Class
