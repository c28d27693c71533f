' Sends invoice files, as base64 strings, to an extraction service and turns the answer into an
' fc_compra_json purchase invoice, or into just its lines when another page is added. Lazily built
' lists supply the context sent with each request: VAT rates from ClsFacturaCompraCantidad and the
' allowed invoice types. The types come either from AFIP tables filtered by the supplier's and the
' company's VAT condition, or from a fixed test list. Two routes exist: api_ia returns JSON text
' that is deserialized here, while api_openai returns the object itself plus a calculation warning
' kept in strAdvertencia. Errors come back through the ByRef strError.
Imports Newtonsoft.Json
Imports modWebServices
Imports modEntities
Imports modFunciones.FuncUtiles

Public Class ClsImportarFacturaCompra
    Private WithEvents _Proveedor As proveedor
    Public Property Proveedor As proveedor
        Get
            ' Created on first read, so callers never get Nothing, even right after the property
            ' is set to Nothing.
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private WithEvents _JsonFacCompra As fc_compra_json
    Public Property JsonFacCompra As fc_compra_json
        Get
            If _JsonFacCompra Is Nothing Then
                _JsonFacCompra = New fc_compra_json
            End If
            Return _JsonFacCompra
        End Get
        Set(value As fc_compra_json)
            _JsonFacCompra = value
        End Set
    End Property

    Private WithEvents _lstImpIvasProducto As List(Of impuesto)
    Public Property lstImpIvasProducto As List(Of impuesto)
        Get
            If _lstImpIvasProducto Is Nothing Then
                ' The empty list is replaced at once by ListaIvaCompra(True); it is loaded only
                ' once per instance unless the property is reset to Nothing.
                _lstImpIvasProducto = New List(Of impuesto)
                Dim ojb As New ClsFacturaCompraCantidad
                _lstImpIvasProducto = ojb.ListaIvaCompra(True)
            End If
            Return _lstImpIvasProducto
        End Get
        Set(value As List(Of impuesto))
            _lstImpIvasProducto = value
        End Set
    End Property

    Private WithEvents _lstTiposFacConciliado As List(Of afip_tablas)
    Public Property lstTiposFacConciliado As List(Of afip_tablas)
        Get
            If _lstTiposFacConciliado Is Nothing Then
                _lstTiposFacConciliado = New List(Of afip_tablas)
                ' Filtering uses this class's Proveedor property, not the supplier passed to the
                ' Get methods. The result is cached, so a later change of Proveedor has no effect
                ' until this list is set to Nothing.
                Dim lstNumTiposPermitidos As List(Of String) = factura.getTipoDeFactura(Proveedor.condicioniva, ClsVariablesSesion.Instancia.Empresa.condicion_iva, False, False, False, True, False)

                _lstTiposFacConciliado = afip_tablas.GetListaComprobantesCompra("COMPRA", lstNumTiposPermitidos)
            End If
            Return _lstTiposFacConciliado
        End Get
        Set(value As List(Of afip_tablas))
            _lstTiposFacConciliado = value
        End Set
    End Property
    Private WithEvents _lstTiposFacPrueba As List(Of String)
    Public Property lstTiposFacPrueba As List(Of String)
        Get
            If _lstTiposFacPrueba Is Nothing Then
                _lstTiposFacPrueba = New List(Of String)
                _lstTiposFacPrueba = ClsEnumerados.Instancia.lst_FacturaTipoCompraPrueba
            End If
            Return _lstTiposFacPrueba
        End Get
        Set(value As List(Of String))
            _lstTiposFacPrueba = value
        End Set
    End Property
    ''' <summary>
    ''' Default indexed property, so obj(True) returns the comma-separated type names sent to the
    ''' extractor. When conciliado is False, the test list is used instead.
    ''' </summary>
    Default Public ReadOnly Property vTipoFac(conciliado As Boolean) As String
        Get
            Dim retorno As String
            If conciliado Then
                Dim lstTiposFac As New List(Of String)
                For Each fac_tipo As afip_tablas In lstTiposFacConciliado
                    lstTiposFac.Add(afip_tablas.GetFacturaTipo(fac_tipo.codigo))
                Next
                ' Several AFIP codes can map to the same type name. For example, codes mapping to
                ' A, A and B yield "A, B".
                retorno = String.Join(", ", lstTiposFac.Distinct.ToList)
            Else
                retorno = String.Join(", ", lstTiposFacPrueba.Select(Function(x) x).ToList)
            End If
            Return retorno
        End Get
    End Property
    Private WithEvents _lstTipoBonif As List(Of datoCadena)
    Public Property lstTipoBonif As List(Of datoCadena)
        Get
            If _lstTipoBonif Is Nothing Then
                _lstTipoBonif = New List(Of datoCadena)
                _lstTipoBonif.Add(New datoCadena("Porcentaje", "PORCENTAJE"))
                _lstTipoBonif.Add(New datoCadena("Importe", "IMPORTE"))
            End If
            Return _lstTipoBonif
        End Get
        Set(value As List(Of datoCadena))
            _lstTipoBonif = value
        End Set
    End Property
    Public ReadOnly Property vTiposIvaProducto As String
        Get
            Dim retorno As String
            Dim lstRetorno As New List(Of String)
            ' Rates are passed as they stand, joined with ", ", for the api_ia route.
            lstRetorno = lstImpIvasProducto.Select(Function(x) x.vImporteIva).ToList
            retorno = String.Join(", ", lstRetorno)
            Return retorno
        End Get
    End Property
    Public ReadOnly Property vTiposIvaProductoIA As String
        Get
            Dim retorno As String
            Dim sep = "; "
            ' Each rate goes through CDec, which throws if the value can't be converted. It is
            ' then written with at most two decimals in invariant culture, and duplicates are
            ' removed after formatting. For example, 21, 21.00 and 10.5 give "21; 10.5".
            retorno = String.Join(sep, lstImpIvasProducto.Select(Function(x) CDec(x.vImporteIva).ToString("0.##", Globalization.CultureInfo.InvariantCulture)).Distinct)
            Return retorno
        End Get
    End Property
    Public Function GetDataFacturaCompra(lstFileBase64 As List(Of String),
                                         Proveedor As proveedor,
                                         Optional conciliado As Boolean = False,
                                         Optional ByRef strError As String = "") As fc_compra_json
        ' Clearing the result before the call keeps an earlier invoice from surviving a new
        ' request.
        JsonFacCompra = Nothing
        Dim tipo As String = vTipoFac(conciliado)
        Dim strJson As String = api_ia.ExtractDataFromFcCompra(lstFileBase64, Proveedor, Nothing, vTiposIvaProducto, tipo, strError)
        If String.IsNullOrWhiteSpace(strError) Then
            JsonFacCompra = JsonConvert.DeserializeObject(Of fc_compra_json)(strJson)
        End If
        ' Return reads through the lazy getter, so on error the caller gets a fresh empty
        ' fc_compra_json rather than Nothing.
        Return JsonFacCompra
    End Function
    Public Property strAdvertencia As String = ""
    Public Function GetDataFacturaCompraAsync(lstFileBase64 As List(Of String),
                                         Proveedor As proveedor,
                                         Optional conciliado As Boolean = False,
                                         Optional ByRef strError As String = "") As fc_compra_json
        JsonFacCompra = Nothing
        Dim tipo As String = vTipoFac(conciliado)
        Dim AdvCalculos As String = ""
        Dim ojbFacturaJson = api_openai.ExtraerFacturaCompra(lstFileBase64, Proveedor, vTiposIvaProductoIA, vTipoFac(conciliado), strError, AdvCalculos)
        ' The warning is overwritten on every call, including failed ones, so it always belongs to
        ' the latest extraction.
        strAdvertencia = AdvCalculos
        If String.IsNullOrWhiteSpace(strError) Then
            ' On error, the getter at return time yields an empty invoice, as in the api_ia route.
            JsonFacCompra = ojbFacturaJson
        End If
        Return JsonFacCompra
    End Function
    Public Function GetNuevaPagina(lstFileBase64 As List(Of String),
                                         Proveedor As proveedor,
                                         Optional conciliado As Boolean = False,
                                         Optional ByRef strError As String = "") As List(Of fc_compra_json.ln_fc_compra)
        ' Starting from a new object means that on error lineas is Nothing and an empty list is
        ' returned, not an exception.
        Dim JsonCompre As New fc_compra_json
        Dim tipo As String = vTipoFac(conciliado)
        Dim strJson As String = api_ia.ExtractDataFromFcCompra(lstFileBase64, Proveedor, Nothing, vTiposIvaProducto, tipo, strError)
        If String.IsNullOrWhiteSpace(strError) Then
            JsonCompre = JsonConvert.DeserializeObject(Of fc_compra_json)(strJson)
        End If
        ' Callers can append the returned lines to the current invoice without checking for
        ' Nothing.
        If JsonCompre.lineas Is Nothing Then
            JsonCompre.lineas = New List(Of fc_compra_json.ln_fc_compra)
        End If
        Return JsonCompre.lineas
    End Function
    Public Function GetNuevaPaginaAsync(lstFileBase64 As List(Of String),
                                         Proveedor As proveedor,
                                         Optional conciliado As Boolean = False,
                                         Optional ByRef strError As String = "") As List(Of fc_compra_json.ln_fc_compra)
        Dim AdvCalculos As String = ""
        Dim ojbFacturaJson = api_openai.ExtraerFacturaCompra(lstFileBase64, Proveedor, vTiposIvaProductoIA, vTipoFac(conciliado), strError, AdvCalculos)
        strAdvertencia = AdvCalculos
        ' A missing object or missing lines both give an empty list, matching GetNuevaPagina.
        If ojbFacturaJson Is Nothing OrElse ojbFacturaJson.lineas Is Nothing Then
            Return New List(Of fc_compra_json.ln_fc_compra)
        End If
        Return ojbFacturaJson.lineas
    End Function
End Class
