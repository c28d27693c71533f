Imports System.Configuration
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Where the web services are reached: appSettings keys url_api_ia and url_api_zalritix of the
''' application's .config, by default the local replacements on this machine (stubs,
''' ServiciosLocales), which are started in this process when nothing answers there yet.
''' </summary>
Friend Module ConfigServicios

    Public Function Url(clave As String, porDefecto As String) As String
        Dim v As String = Nothing
        Try
            v = ConfigurationManager.AppSettings(clave)
        Catch ex As ConfigurationErrorsException
        End Try
        If String.IsNullOrWhiteSpace(v) Then v = porDefecto
        If Not v.EndsWith("/") Then v &= "/"
        Return v
    End Function

    ''' <summary>POSTs the JSON to the service and returns its answer; a failure goes to <paramref name="strError"/>.</summary>
    Public Function Enviar(url As String, ruta As String, json As String, ByRef strError As String) As String
        Try
            ServiciosLocales.ServidorLocal.Asegurar(url)
            Using wc As New WebClient
                wc.Encoding = Encoding.UTF8
                wc.Headers(HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
                Return wc.UploadString(url & ruta, "POST", json)
            End Using
        Catch ex As WebException
            Dim detalle As String = ex.Message
            If ex.Response IsNot Nothing Then
                Using r As New IO.StreamReader(ex.Response.GetResponseStream())
                    Dim cuerpo = r.ReadToEnd()
                    Try
                        Dim o = JObject.Parse(cuerpo)
                        If o("error") IsNot Nothing Then detalle = o("error").ToString()
                    Catch
                        If cuerpo <> "" Then detalle = cuerpo
                    End Try
                End Using
            End If
            strError = detalle
            Return ""
        Catch ex As Exception
            strError = ex.Message
            Return ""
        End Try
    End Function

    ''' <summary>The reading request: the documents, the VAT rates and invoice letters the company uses, and the supplier.</summary>
    Public Function PedidoFactura(lstFileBase64 As List(Of String), proveedor As proveedor, tiposIva As String, tipos As String) As String
        Return JsonConvert.SerializeObject(New With {
            .archivos = If(lstFileBase64, New List(Of String)),
            .tipos_iva = If(tiposIva, "").Replace(",", ";"),
            .tipos = If(tipos, ""),
            .proveedor = If(proveedor Is Nothing, "", proveedor.razon_social)})
    End Function

End Module

''' <summary>The invoice reading service (AI): reads a purchase invoice from its documents.</summary>
Public Class api_ia

    Public Shared ReadOnly Property UrlServicio As String
        Get
            Return Url("url_api_ia", "http://127.0.0.1:8787/")
        End Get
    End Property

    ''' <summary>
    ''' The invoice read from the documents (PDFs in base64), as the JSON of a fc_compra_json.
    ''' <paramref name="tiposIva"/> lists the VAT rates that may be used, <paramref name="tipo"/> the
    ''' invoice letters allowed. On failure returns "" and <paramref name="strError"/> says why.
    ''' </summary>
    Public Shared Function ExtractDataFromFcCompra(lstFileBase64 As List(Of String), proveedor As proveedor, contexto As Object,
                                                   tiposIva As String, tipo As String, ByRef strError As String) As String
        strError = ""
        Dim resp = Enviar(UrlServicio, "factura-compra", PedidoFactura(lstFileBase64, proveedor, tiposIva, tipo), strError)
        If strError <> "" Then Return ""
        Dim o = JObject.Parse(resp)
        o.Remove("advertencias")
        Return o.ToString(Formatting.None)
    End Function

End Class

''' <summary>The invoice reading service through the OpenAI model: the invoice and a warning on its sums.</summary>
Public Class api_openai

    Public Shared ReadOnly Property UrlServicio As String
        Get
            Return Url("url_api_ia", "http://127.0.0.1:8787/")
        End Get
    End Property

    ''' <summary>
    ''' The invoice read from the documents. <paramref name="advertenciaCalculos"/> gets the
    ''' service's warning when the lines do not add up to the total. Nothing on failure, with
    ''' <paramref name="strError"/> saying why.
    ''' </summary>
    Public Shared Function ExtraerFacturaCompra(lstFileBase64 As List(Of String), proveedor As proveedor, tiposIva As String, tipo As String,
                                                ByRef strError As String, ByRef advertenciaCalculos As String) As fc_compra_json
        strError = ""
        advertenciaCalculos = ""
        Dim resp = Enviar(UrlServicio, "factura-compra", PedidoFactura(lstFileBase64, proveedor, tiposIva, tipo), strError)
        If strError <> "" Then Return Nothing
        Dim o = JObject.Parse(resp)
        If o("advertencias") IsNot Nothing Then advertenciaCalculos = o("advertencias").ToString()
        Return o.ToObject(Of fc_compra_json)()
    End Function

End Class

''' <summary>The web shop (Zalritix / SimpleCommerce): the products it sells are sent to it.</summary>
Public Class api_zalritix

    Public Shared ReadOnly Property UrlServicio As String
        Get
            Return Url("url_api_zalritix", "http://127.0.0.1:8787/")
        End Get
    End Property

    Private Shared Function Datos(p As producto) As Object
        Return New With {.id = p.id, .cod_bar = p.cod_bar, .descripcion = p.descripcion,
                         .padre_producto_id = p.padre_producto_id, .precio = p.vPrecioVta}
    End Function

    ''' <summary>Sends the products to the shop; what failed goes to <paramref name="mensajeError"/>.</summary>
    Public Shared Sub SendProducts(productos As List(Of producto), ByRef mensajeError As String)
        If productos Is Nothing OrElse productos.Count = 0 Then Return
        Dim err As String = ""
        Enviar(UrlServicio, "productos", JsonConvert.SerializeObject(productos.Where(Function(p) p IsNot Nothing).Select(AddressOf Datos).ToList()), err)
        If err <> "" Then mensajeError = If(String.IsNullOrEmpty(mensajeError), "", mensajeError & ControlChars.NewLine) & err
    End Sub

    ''' <summary>Sends one product to the shop.</summary>
    Public Shared Sub SendProduct(producto As producto, ByRef mensajeError As String)
        If producto Is Nothing Then Return
        SendProducts(New List(Of producto) From {producto}, mensajeError)
    End Sub

End Class
