' Sends supplier purchase-invoice files, as base64 strings, to api_ia.ExtractDataFromFcCompra and
' turns the returned JSON into fc_compra_json with Newtonsoft.Json. Each request carries two text
' hints built from cached lists: the IVA amounts from lstImpIvasProducto and the allowed invoice
' types from vTipoFac. GetDataFacturaCompra stores the whole result in JsonFacCompra.
' GetNuevaPagina returns only the lines of a further call and leaves that property unchanged. The
' lists are filled on first read and reused until a setter replaces them.
Imports modEntities
Imports modFunciones.FuncUtiles
Imports modWebServices
Imports Newtonsoft.Json

Public Class ClsImportarFacturaCompra


    Private Property _Proveedor As proveedor

    ''' <summary>
    ''' Reading this never returns Nothing, because an empty proveedor is created on first access;
    ''' lstTiposFacConciliado reads its condicioniva.
    ''' </summary>
    Public Property Proveedor As proveedor
        Get
            If (_Proveedor Is Nothing) Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private Property _JsonFacCompra As fc_compra_json

    Public Property JsonFacCompra As fc_compra_json
        Get
            If (_JsonFacCompra Is Nothing) Then
                _JsonFacCompra = New fc_compra_json
            End If
            Return _JsonFacCompra
        End Get
        Set(ByVal value As fc_compra_json)
            _JsonFacCompra = value
        End Set
    End Property

    Private Property _lstImpIvasProducto As List(Of impuesto)

    Public Property lstImpIvasProducto As List(Of impuesto)
        Get
            If (_lstImpIvasProducto Is Nothing) Then
                _lstImpIvasProducto = New List(Of impuesto)
                Dim clsComp As New ClsFacturaCompraCantidad
                ' Loaded once from ListaIvaCompra(True) and cached; vTiposIvaProducto turns it
                ' into the text sent with every extraction request.
                _lstImpIvasProducto = clsComp.ListaIvaCompra(True)
            End If
            Return _lstImpIvasProducto
        End Get
        Set(ByVal value As List(Of impuesto))
            _lstImpIvasProducto = value
        End Set
    End Property

    Private Property _lstTiposFacConciliado As List(Of afip_tablas)

    Public Property lstTiposFacConciliado As List(Of afip_tablas)
        Get
            If (_lstTiposFacConciliado Is Nothing) Then
                _lstTiposFacConciliado = New List(Of afip_tablas)

                ' The permitted types depend on two IVA conditions: the supplier's, from the
                ' Proveedor property, and the company's, from the session. The list is computed
                ' only once, so a later change of Proveedor has no effect until this property is
                ' set to Nothing.
                Dim lstFacturas As List(Of String) = factura.getTipoDeFactura(Proveedor.condicioniva, ClsVariablesSesion.Instancia.Empresa.condicion_iva, False, False, False, True)
                _lstTiposFacConciliado = afip_tablas.GetListaComprobantesCompra("COMPRA", lstFacturas)
            End If
            Return _lstTiposFacConciliado
        End Get
        Set(ByVal value As List(Of afip_tablas))
            _lstTiposFacConciliado = value
        End Set
    End Property

    Private Property _lstTiposFacPrueba As List(Of String)

    Public Property lstTiposFacPrueba As List(Of String)
        Get
            If (_lstTiposFacPrueba Is Nothing) Then
                _lstTiposFacPrueba = New List(Of String)
                ' Taken from the ClsEnumerados singleton on first read and cached; vTipoFac uses
                ' it when conciliado is False.
                _lstTiposFacPrueba = ClsEnumerados.Instancia.lst_FacturaTipoCompraPrueba
            End If
            Return _lstTiposFacPrueba
        End Get
        Set(ByVal value As List(Of String))
            _lstTiposFacPrueba = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the comma-separated invoice types sent to the extraction call. With conciliado, each
    ''' afip_tablas code is mapped by GetFacturaTipo and duplicates are dropped, so mapped types A,
    ''' A, B give "A, B". Otherwise the cached strings are joined as they are.
    ''' </summary>
    Public ReadOnly Property vTipoFac(conciliado As Boolean) As String
        Get
            Dim str As String

            If conciliado Then
                Dim lst As New List(Of String)
                For Each item As afip_tablas In lstTiposFacConciliado
                    lst.Add(afip_tablas.GetFacturaTipo(item.codigo))
                Next
                str = String.Join(", ", lst.Distinct().ToList())
            Else
                str = String.Join(", ", lstTiposFacPrueba.Select(Function(x) x).ToList())
            End If

            Return str
        End Get
    End Property

    Private Property _lstTipoBonif As List(Of datoCadena)

    Public Property lstTipoBonif As List(Of datoCadena)
        Get
            ' Fixed two-entry list built on first read; its upper-case values match the
            ' tipo_bonificacion spellings in the JSON text of GetRespPrueba.
            If (_lstTipoBonif Is Nothing) Then
                _lstTipoBonif = New List(Of datoCadena)
                _lstTipoBonif.Add(New datoCadena("Porcentaje", "PORCENTAJE"))
                _lstTipoBonif.Add(New datoCadena("Importe", "IMPORTE"))
            End If
            Return _lstTipoBonif
        End Get
        Set(ByVal value As List(Of datoCadena))
            _lstTipoBonif = value
        End Set
    End Property

    ''' <summary>
    ''' Joins each tax's vImporteIva with ", ", so three cached taxes yield three values in one
    ''' string.
    ''' </summary>
    Public ReadOnly Property vTiposIvaProducto As String
        Get
            Dim lstIvaProducto = New List(Of String)
            lstIvaProducto = lstImpIvasProducto.Select(Function(x) x.vImporteIva).ToList
            Dim strIvaProducto As String = String.Join(", ", lstIvaProducto)
            Return strIvaProducto
        End Get
    End Property

    ''' <summary>
    ''' GETDATA PARA EXTRACCION DE IMPORTES DE CADA FACTURA
    ''' </summary>
    Public Function GetDataFacturaCompra(lstFileBase64 As List(Of String), Proveedor As proveedor, Optional conciliado As Boolean = False, Optional ByRef strError As String = "") As fc_compra_json

        ' Clears the previous result; the getter then creates an empty fc_compra_json on its next
        ' read.
        JsonFacCompra = Nothing

        ' When conciliado is True, the type list is built from the Proveedor property, not from
        ' the Proveedor argument passed to the API below.
        Dim vTipoFac As String = Me.vTipoFac(conciliado)

        Dim response As String = api_ia.ExtractDataFromFcCompra(lstFileBase64,
                                                                Proveedor,
                                                                Nothing,
                                                                vTiposIvaProducto,
                                                                vTipoFac,
                                                                strError)

        ' Deserializes only when the call left strError blank; otherwise the error text stays in
        ' the caller's ByRef variable.
        If String.IsNullOrWhiteSpace(strError) Then
            JsonFacCompra = JsonConvert.DeserializeObject(Of fc_compra_json)(response)
        End If

        ' After an error this returns the empty object the getter creates, not Nothing.
        Return JsonFacCompra

    End Function

    Private Function GetRespPrueba() As String
        ' Returns the same fixed JSON text on every call, with the fields GetDataFacturaCompra
        ' deserializes: nro_factura, fecha, tipo and a lineas array.
        Dim json = "{""nro_factura"":""0651-00044324"",""fecha"":""2025-04-04"",""tipo"":""X"",""lineas"":[{""codigo"":""447950"",""cantidad"":""40"",""descripcion"":""245/70 R16 111T XL TL LTX FORCE MI"",""importe"":""187,39"",""bonificacion"":""68,67"",""tipo_bonificacion"":""PORCENTAJE"",""iva"":""0,00"",""subtotal"":""7.495,51""},{""codigo"":""959429"",""cantidad"":""2"",""descripcion"":""205/55 R17 91W TL PRIMACY 3 MO GRNX MI"",""importe"":""187,01"",""bonificacion"":""68,67"",""tipo_bonificacion"":""PORCENTAJE"",""iva"":""0,00"",""subtotal"":""374,02""},{""codigo"":""051232"",""cantidad"":""16"",""descripcion"":""205/45 ZR17 (88Y) XL TL PILOT SPORT 5 MI"",""importe"":""155,71"",""bonificacion"":""68,67"",""tipo_bonificacion"":""PORCENTAJE"",""iva"":""0,00"",""subtotal"":""2.491,41""},{""codigo"":""396252"",""cantidad"":""2"",""descripcion"":""205/40 ZR17 (84Y) XL TL PILOT SPORT 5 MI"",""importe"":""153,18"",""bonificacion"":""68,67"",""tipo_bonificacion"":""PORCENTAJE"",""iva"":""0,00"",""subtotal"":""306,36""}]}"
        Return json
    End Function

    ''' <summary>
    ''' Control de multipaginas
    ''' </summary>
    Public Function GetNuevaPagina(lstFileBase64 As List(Of String), Proveedor As proveedor, Optional conciliado As Boolean = False, Optional ByRef strError As String = "") As List(Of fc_compra_json.ln_fc_compra)
        ' Starts from an empty object, so an error still leaves something to read lines from;
        ' JsonFacCompra is never touched here.
        Dim jsonPag As New fc_compra_json

        Dim vTipoFac As String = Me.vTipoFac(conciliado)
        Dim response As String = api_ia.ExtractDataFromFcCompra(lstFileBase64,
                                                                Proveedor,
                                                                Nothing,
                                                                vTiposIvaProducto,
                                                                vTipoFac,
                                                                strError)

        ' Same rule as in GetDataFacturaCompra: a non-blank strError skips deserialization.
        If String.IsNullOrWhiteSpace(strError) Then
            jsonPag = JsonConvert.DeserializeObject(Of fc_compra_json)(response)
        End If

        ' Returns a non-null list even for a failed or line-less page, so callers can iterate or
        ' append it without a null check.
        If jsonPag.lineas Is Nothing Then
            jsonPag.lineas = New List(Of fc_compra_json.ln_fc_compra)
        End If

        Return jsonPag.lineas
    End Function


End Class
