Imports System.Globalization
Imports Newtonsoft.Json

''' <summary>
''' A purchase invoice read from a document (by the invoice reading service or a PDF reader): its
''' header and lines as texts, as the service writes them, with the typed values the import needs.
''' </summary>
Public Class fc_compra_json

    Public Property nro_factura As String
    ''' <summary>Issue date, yyyy-MM-dd.</summary>
    Public Property fecha As String
    ''' <summary>Due date, yyyy-MM-dd (empty when the document has none).</summary>
    Public Property vencimiento As String
    ''' <summary>Letter of the invoice (A, B, C ...).</summary>
    Public Property tipo As String
    Public Property total As String
    Public Property lineas As List(Of ln_fc_compra)

    ''' <summary>The issue date as a date (Nothing when it does not read).</summary>
    <JsonIgnore>
    Public ReadOnly Property vFecha As Date
        Get
            Return ADate(fecha)
        End Get
    End Property

    Private _MonedaCarga As moneda
    ''' <summary>The currency the invoice is loaded in: the local one (id 1) unless the import sets another.</summary>
    <JsonIgnore>
    Public Property MonedaCarga As moneda
        Get
            If _MonedaCarga Is Nothing Then
                _MonedaCarga = New moneda
                _MonedaCarga.FillBymoneda(1, Nothing)
            End If
            Return _MonedaCarga
        End Get
        Set(value As moneda)
            _MonedaCarga = value
        End Set
    End Property

    ''' <summary>A number written either way: "1234.56", "1.234,56" or "1234,56".</summary>
    Friend Shared Function ADecimal(s As String) As Decimal
        If String.IsNullOrWhiteSpace(s) Then Return 0D
        s = s.Trim().Replace(" ", "").Replace("$", "").Replace("%", "")
        Dim ultPunto = s.LastIndexOf("."c)
        Dim ultComa = s.LastIndexOf(","c)
        If ultComa > ultPunto Then
            s = s.Replace(".", "").Replace(",", ".")
        ElseIf ultPunto > ultComa AndAlso ultComa >= 0 Then
            s = s.Replace(",", "")
        End If
        Dim d As Decimal
        If Decimal.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then Return d
        Return 0D
    End Function

    Friend Shared Function ADate(s As String) As Date
        Dim d As Date
        If String.IsNullOrWhiteSpace(s) Then Return Nothing
        If Date.TryParseExact(s.Trim(), {"yyyy-MM-dd", "dd/MM/yyyy", "d/M/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        If Date.TryParse(s, d) Then Return d
        Return Nothing
    End Function

    ''' <summary>A line of the invoice: texts as read, and the product, expense and VAT they map to.</summary>
    Public Class ln_fc_compra
        Public Property codigo As String
        Public Property descripcion As String
        Public Property cantidad As String
        ''' <summary>Unit price before the discount.</summary>
        Public Property importe As String
        Public Property bonificacion As String
        ''' <summary>"Porcentaje" or "Importe".</summary>
        Public Property tipo_bonificacion As String = "Porcentaje"
        ''' <summary>VAT rate (%).</summary>
        Public Property iva As String
        Public Property subtotal As String

        <JsonIgnore> Public ReadOnly Property vCantDecimal As Decimal
            Get
                Return ADecimal(cantidad)
            End Get
        End Property

        <JsonIgnore> Public ReadOnly Property vImporteSinBonificacionDec As Decimal
            Get
                Return ADecimal(importe)
            End Get
        End Property

        <JsonIgnore> Public ReadOnly Property vBonificacionDec As Decimal
            Get
                Return ADecimal(bonificacion)
            End Get
        End Property

        Private _npProducto As producto
        Private _productoBuscado As Boolean
        ''' <summary>The product whose bar code (or supplier code) is the line's code; Nothing when none.</summary>
        <JsonIgnore> Public Property npProducto As producto
            Get
                If _npProducto Is Nothing AndAlso Not _productoBuscado AndAlso Not String.IsNullOrWhiteSpace(codigo) Then
                    _productoBuscado = True
                    _npProducto = EntidadBase.Listar(Of producto)("SELECT * FROM producto WHERE cod_bar = @c OR cod_bar_proveedor = @c ORDER BY (cod_bar = @c) DESC, id LIMIT 1",
                                                                 Nothing, "@c", codigo.Trim()).FirstOrDefault()
                End If
                Return _npProducto
            End Get
            Set(value As producto)
                _npProducto = value
            End Set
        End Property

        Private _producto_id As Integer?
        <JsonIgnore> Public Property producto_id As Integer
            Get
                If _producto_id.HasValue Then Return _producto_id.Value
                Return If(npProducto Is Nothing, 0, npProducto.id)
            End Get
            Set(value As Integer)
                _producto_id = value
            End Set
        End Property

        ''' <summary>Expense the line is loaded as (set by the import when the line is an expense).</summary>
        <JsonIgnore> Public Property npGastoTipo As gasto_tipo
        <JsonIgnore> Public Property npVencimientoGasto As Date
        <JsonIgnore> Public Property npSucursalGastoId As Integer

        <JsonIgnore> Public Property gasto_tipo_id As Integer

        Private _npImpIva As impuesto
        ''' <summary>The VAT tax of the line's rate (the purchase, CREDITO, one first).</summary>
        <JsonIgnore> Public Property npImpIva As impuesto
            Get
                If _npImpIva Is Nothing Then
                    _npImpIva = EntidadBase.Listar(Of impuesto)("SELECT * FROM impuesto WHERE grupo = 'IVA' AND valor = @v ORDER BY (tipo = 'CREDITO') DESC, id LIMIT 1",
                                                                Nothing, "@v", ADecimal(iva)).FirstOrDefault()
                    If _npImpIva Is Nothing Then _npImpIva = New impuesto With {.grupo = "IVA", .valor = ADecimal(iva)}
                End If
                Return _npImpIva
            End Get
            Set(value As impuesto)
                _npImpIva = value
            End Set
        End Property
    End Class

End Class
