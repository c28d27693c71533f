''' <summary>
''' The system's configuration: each Param_* reads its setting from parametro (created with its
''' default the first time it is read).
''' </summary>
Public Class cfg_Configuracion

    ''' <summary>Which kind of product the stock works with.</summary>
    Public Enum cfg_tipoDeProducto
        ''' <summary>
        ''' Stock by individual product (producto_stk); the result when neither flag is "1".
        ''' </summary>
        PRODUCTO_STK
        ''' <summary>
        ''' Stock by quantity (producto_cantidad).
        ''' </summary>
        PRODUCTO_CANTIDAD
        ''' <summary>
        ''' Both kinds at once.
        ''' </summary>
        PRODUCTO_STK_Y_CANTIDAD
    End Enum

    ''' <summary>The kind of product from USA PRODUCTO CANTIDAD and COMBINA PRODUCTO STOCK Y CANTIDAD.</summary>
    Public ReadOnly Property tipoDeProducto As cfg_tipoDeProducto
        Get
            ' The combined flag is checked first, so it wins over USA PRODUCTO CANTIDAD; both are
            ' compared with "1" exactly, so "SI" or " 1" fall through to PRODUCTO_STK, unlike the
            ' flags read through Si.
            If Param_COMBINA_PRODUCTO_STOCK_Y_CANTIDAD = "1" Then Return cfg_tipoDeProducto.PRODUCTO_STK_Y_CANTIDAD
            If Param_USA_PRODUCTO_CANTIDAD = "1" Then Return cfg_tipoDeProducto.PRODUCTO_CANTIDAD
            Return cfg_tipoDeProducto.PRODUCTO_STK
        End Get
    End Property

    ''' <summary>
    ''' After trimming and upper-casing, "1", "SI" and "TRUE" are true; Nothing, "" and anything
    ''' else are false, so " si " gives True and "S" gives False.
    ''' </summary>
    Private Shared Function Si(v As String) As Boolean
        v = If(v, "").Trim.ToUpper
        Return v = "1" OrElse v = "SI" OrElse v = "TRUE"
    End Function

    Public Shared ReadOnly Property Param_ACTUALIZA_COSTOS_FACTURA As Boolean
        Get
            ' Every Param_ property calls parametro.GetValor on each read with key, default,
            ' description, access level and group; this class keeps no copy of the values.
            Return Si(parametro.GetValor("ACTUALIZA COSTOS FACTURA", "1", "1=Al registrar una factura de compra se ofrece actualizar los costos de los productos. 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS As Boolean
        Get
            Return Si(parametro.GetValor("ACTUALIZA COSTOS PRODUCTOS FABRICADOS", "0", "1=Al cambiar el costo de un componente se actualiza el costo de los productos fabricados con él. 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_CANTIDAD_DECIMALES_A_MOSTRAR_EN_CALCULOS As Integer
        Get
            Dim v = parametro.GetValor("CANTIDAD DECIMALES A MOSTRAR EN CALCULOS", "2", "Cantidad de decimales que se muestran en los cálculos de costos y precios.", ClsEnumerados.Acceso.Sistema, "SISTEMA")
            ' Non-numeric text falls back to 2; a decimal value that IsNumeric accepts is rounded
            ' by CInt.
            Return If(IsNumeric(v), CInt(v), 2)
        End Get
    End Property

    Public Shared ReadOnly Property Param_COMBINA_PRODUCTO_STOCK_Y_CANTIDAD As String
        Get
            ' Returned as raw text; tipoDeProducto compares it with "1".
            Return parametro.GetValor("COMBINA PRODUCTO STOCK Y CANTIDAD", "0", "1=El sistema usa productos con stock individual y productos por cantidad a la vez. 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA")
        End Get
    End Property

    Public Shared ReadOnly Property Param_ES_AGENTE_DE_PERCEPCION As Boolean
        Get
            ' Grouped under CONTABLE, as are REGISTRA FACTURA COMPRA EXPORTACION and USA
            ' COTIZACION FACTURA COMPRA; the other parameters use SISTEMA.
            Return Si(parametro.GetValor("ES AGENTE DE PERCEPCION", "0", "1=La empresa es agente de percepción. 0=No.", ClsEnumerados.Acceso.Sistema, "CONTABLE"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_ID_SUCURSAL_GALLENIA As Integer
        Get
            Dim v = parametro.GetValor("ID SUCURSAL GALLENIA", "0", "Id de la sucursal a la que se emiten los remitos de Gallenia.", ClsEnumerados.Acceso.Sistema, "SISTEMA")
            ' The default and any non-numeric value give 0.
            Return If(IsNumeric(v), CInt(v), 0)
        End Get
    End Property

    Public Shared ReadOnly Property Param_ID_SUCURSAL_VNL As Integer
        Get
            Dim v = parametro.GetValor("ID SUCURSAL VNL", "0", "Id de la sucursal que emite los remitos VNL.", ClsEnumerados.Acceso.Sistema, "SISTEMA")
            ' Same fallback to 0 as ID SUCURSAL GALLENIA.
            Return If(IsNumeric(v), CInt(v), 0)
        End Get
    End Property

    ''' <summary>The price list named by LISTA PRECIO DEFECTO (an empty one when the id does not exist).</summary>
    Public Shared ReadOnly Property Param_LISTA_PRECIO_DEFECTO As lista_precio
        Get
            Dim v = parametro.GetValor("LISTA PRECIO DEFECTO", "1", "Id de la lista de precios que se usa por defecto.", ClsEnumerados.Acceso.Sistema, "SISTEMA")
            Dim lp As New lista_precio
            ' A new lista_precio on each read: a numeric value loads that id on the session
            ' connection, and a missing id or non-numeric value leaves the list with its initial
            ' values.
            If IsNumeric(v) Then lp.Cargar(CInt(v), Nothing)
            Return lp
        End Get
    End Property

    Public Shared ReadOnly Property Param_PRECARGAR_CODIGO_EN_BUSCADOR_PRODUCTO As Boolean
        Get
            Return Si(parametro.GetValor("PRECARGAR CODIGO EN BUSCADOR PRODUCTO", "1", "1=El texto escrito se pasa al buscador de productos como código. 0=Como descripción.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_REGISTRA_FACTURA_COMPRA_EXPORTACION As Boolean
        Get
            Return Si(parametro.GetValor("REGISTRA FACTURA COMPRA EXPORTACION", "0", "1=Permite registrar facturas de compra de exportación (tipo E). 0=No.", ClsEnumerados.Acceso.Sistema, "CONTABLE"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_REPORTE_COMPROBANTE_REMITO As String
        Get
            ' Empty by default; callers get the raw report name.
            Return parametro.GetValor("REPORTE COMPROBANTE REMITO", "", "Nombre del reporte con que se imprime un remito.", ClsEnumerados.Acceso.Sistema, "SISTEMA")
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_CATALAGO_PROVEEDOR As Boolean
        Get
            ' The stored key is spelled USA CATALOGO PROVEEDOR, not as the property name.
            Return Si(parametro.GetValor("USA CATALOGO PROVEEDOR", "0", "1=El sistema guarda en la tabla producto_calculo la relación entre productos y proveedores, con los costos y códigos que éstos manejan. 0=No lo usa, y el código de proveedor se toma de la tabla Producto.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_CONTROL_LOTE As Boolean
        Get
            Return Si(parametro.GetValor("USA CONTROL LOTE", "0", "1=Los productos se controlan por lote y vencimiento. 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_COTIZACION_FACTURA_COMPRA As Boolean
        Get
            Return Si(parametro.GetValor("USA COTIZACION FACTURA COMPRA", "0", "1=Las facturas de compra en moneda extranjera guardan su cotización. 0=No.", ClsEnumerados.Acceso.Sistema, "CONTABLE"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_FORMATO_IMPRESION_OC_MINISTERIO As Boolean
        Get
            Return Si(parametro.GetValor("USA FORMATO IMPRESION OC MINISTERIO", "0", "1=Las órdenes de compra se imprimen en el formato del ministerio, con datos de contratación y sellado. 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_ORDEN_COMPRA_GASTO As Boolean
        Get
            Return Si(parametro.GetValor("USA ORDEN COMPRA GASTO", "0", "1=Las órdenes de compra pueden registrarse como gasto. 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_PRODUCTO_CANTIDAD As String
        Get
            ' Raw text like the combined flag, read by tipoDeProducto.
            Return parametro.GetValor("USA PRODUCTO CANTIDAD", "0", "1=El stock se maneja por cantidad (producto_cantidad). 0=Por producto individual (producto_stk).", ClsEnumerados.Acceso.Sistema, "SISTEMA")
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_PROPIEDAD_PRODUCTO As Boolean
        Get
            Return Si(parametro.GetValor("USA PROPIEDAD PRODUCTO", "0", "1=Los productos tienen propiedades (talle, color...). 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

    Public Shared ReadOnly Property Param_USA_VENTA_WEB_SIMPLECOMMERCE As Boolean
        Get
            ' Like the other Boolean flags, "1", "SI" or "TRUE" turn it on.
            Return Si(parametro.GetValor("USA VENTA WEB SIMPLECOMMERCE", "0", "1=Se publican los productos en la tienda web SimpleCommerce. 0=No.", ClsEnumerados.Acceso.Sistema, "SISTEMA"))
        End Get
    End Property

End Class
