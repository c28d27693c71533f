' Turns a semicolon-delimited CSV of received tax receipts into comprobante_afip rows and
' registers the selected ones as purchase invoices. LeerArchivo fills the shared lstComprobantes,
' splitting each row into per-rate linea_afip lines whose totals are made to match the row total.
' Validar then resolves the document type, the supplier and the VAT setup for each row, marks rows
' already in the database or repeated in the file, and suggests a category and tax per supplier.
' ConfirmarRubro and ActualizarEstado keep row states current while they are edited,
' ControlarAntesDeRegistrar lists what is missing, and RegistrarFacturas rechecks the database and
' saves every selected row inside one transaction.
Imports System.IO
Imports System.Text
Imports MySql.Data.MySqlClient
Imports modEntities

''' <summary>
''' Uses ClsMain's getConn for queries and its IniciarTrn/gettrn pair for the registration
''' transaction.
''' </summary>
Public Class ClsImportarComprobantesAfip
    Inherits ClsMain

    ''' <summary>
    ''' One tax breakdown of a receipt: a gravado line per VAT rate with an amount, or a single no
    ''' gravado or exento line; ArmarFactura turns each one into an invoice line.
    ''' </summary>
    Public Class linea_afip
        Public Property descripcion As String = ""
        ''' <summary>
        ''' Rate as a plain percentage, for example 10.5 parsed from "10,5%"; it stays 0 on NG and
        ''' EX lines.
        ''' </summary>
        Public Property alicuota As Decimal
        'Código de IFE - IVA Detallado: "G" Gravado / "NG" No gravado / "EX" Exento
        Public Property tipo_iva As String = ""
        Public Property neto As Decimal
        Public Property importe_iva As Decimal

        ''' <summary>
        ''' Gross line amount, used as the invoice line price: neto 100 with importe_iva 21 gives
        ''' 121.
        ''' </summary>
        Public ReadOnly Property total As Decimal
            Get
                Return neto + importe_iva
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One data row of the file, plus the fields Validar fills in and the choices made before
    ''' registering.
    ''' </summary>
    Public Class comprobante_afip
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Selection flag. Validar sets it to vImportable, RegistrarFacturas clears it on rows it
        ''' saves, and it clears it on rows found to be already loaded.
        ''' </summary>
        Public Property importar As Boolean = True
        Public Property fila_archivo As Integer
        Public Property fecha As Date
        ''' <summary>
        ''' Numeric code normalized through CInt, so "011" and "11" both become "11".
        ''' </summary>
        Public Property codigo_afip As String = ""
        ''' <summary>
        ''' The code exactly as written in the system's AFIP table; ArmarFactura stores it on the
        ''' invoice.
        ''' </summary>
        Public Property codigo_afip_sistema As String = ""
        Public Property tipo As String = ""
        Public Property tipo_factura As String = ""
        Public Property descripcion_tipo As String = ""
        Public Property punto_venta As Integer
        Public Property numero As Long
        Public Property cae As String = ""
        Public Property cuit_emisor As String = ""
        Public Property denominacion_emisor As String = ""
        Public Property moneda As String = ""
        ''' <summary>
        ''' Never 0 once read, because LeerArchivo replaces 0 or a missing value with 1.
        ''' </summary>
        Public Property tipo_cambio As Decimal = 1
        ''' <summary>
        ''' All amounts are already multiplied by the exchange rate and rounded to 2 decimals by
        ''' LeerArchivo.
        ''' </summary>
        Public Property neto_gravado As Decimal
        Public Property no_gravado As Decimal
        Public Property exento As Decimal
        Public Property otros_tributos As Decimal
        Public Property total_iva As Decimal
        Public Property total As Decimal
        Public Property lineas As List(Of linea_afip) = New List(Of linea_afip)
        ''' <summary>
        ''' Validar sets this from the CUIT only while it is empty or has entidad_id 0, so a
        ''' supplier set earlier survives a new validation.
        ''' </summary>
        Public Property Proveedor As proveedor
        ''' <summary>
        ''' 0 means no category yet; ActualizarEstado then reports ESTADO_PENDIENTE.
        ''' </summary>
        Public Property gasto_tipo_id As Integer
        ''' <summary>
        ''' True when the category came from SugerirRubros or from ConfirmarRubro on another row;
        ''' ConfirmarRubro may overwrite such values.
        ''' </summary>
        Public Property rubro_sugerido As Boolean
        Public Property origen_sugerencia As String = ""
        ''' <summary>
        ''' Ends up as factura_linea.entidad_id on every line of the invoice.
        ''' </summary>
        Public Property centro_costo_id As Integer
        ''' <summary>
        ''' Tax that takes the whole otros_tributos amount; 0 means none chosen yet.
        ''' </summary>
        Public Property impuesto_id As Integer

        ''' <summary>
        ''' Id of the matching stored invoice when ya_cargada is set, or of the new invoice after
        ''' registration.
        ''' </summary>
        Public Property factura_id As Integer
        Public Property ya_cargada As Boolean
        ''' <summary>
        ''' Messages appended during validation, each ending in a space; an empty or blank value
        ''' means the row has no errors.
        ''' </summary>
        Public Property str_error As String = ""

        Public Property str_estado As String = ""

        ''' <summary>
        ''' Zero-padded "pv-number" form: punto_venta 3 and numero 125 give "0003-00000125".
        ''' MarcarYaCargadas splits stored numbers on the dash to compare them.
        ''' </summary>
        Public ReadOnly Property nro_factura As String
            Get
                Return punto_venta.ToString().PadLeft(4, "0"c) _
                    & "-" & numero.ToString().PadLeft(8, "0"c)
            End Get
        End Property

        ''' <summary>
        ''' Shows the system supplier's name once one is linked, otherwise the issuer name from the
        ''' file.
        ''' </summary>
        Public ReadOnly Property vProveedor As String
            Get
                If Proveedor IsNot Nothing AndAlso Proveedor.entidad_id > 0 Then
                    Return Proveedor.razon_social
                End If
                Return denominacion_emisor
            End Get
        End Property

        Public ReadOnly Property vComprobante As String
            Get
                Return descripcion_tipo & " " & nro_factura
            End Get
        End Property

        ''' <summary>
        ''' Joins line descriptions, for example "IVA 21% / Exento".
        ''' </summary>
        Public ReadOnly Property vAlicuotas As String
            Get
                Return String.Join(" / ", lineas.Select(Function(l) l.descripcion))
            End Get
        End Property

        ''' <summary>
        ''' A row can be registered only with no errors, not already in the database, and not
        ''' registered in this session.
        ''' </summary>
        Public ReadOnly Property vImportable As Boolean
            Get
                Return String.IsNullOrWhiteSpace(str_error) AndAlso
                    Not ya_cargada AndAlso
                    str_estado <> ClsImportarComprobantesAfip.comprobante_afip.ESTADO_REGISTRADA
            End Get
        End Property

        'Esta lista para confirmarse: se va a cargar seguro.
        'Para confirmar nada más alcanza con estar importable, tildado y
        'con el rubro asignado.
        Public ReadOnly Property vListoParaRegistrar As Boolean
            Get
                ' Also requires the row to be ticked and to have a category; unlike
                ' ControlarAntesDeRegistrar, it does not look at the cost center or the otros
                ' tributos tax.
                Return importar AndAlso vImportable AndAlso gasto_tipo_id > 0
            End Get
        End Property

        ''' <summary>
        ''' State labels set by ActualizarEstado. ESTADO_REGISTRADA is set only by
        ''' RegistrarFacturas, and ActualizarEstado never replaces it.
        ''' </summary>
        Public Const ESTADO_OK As String = "OK"
        Public Const ESTADO_PENDIENTE As String = "FALTA RUBRO"
        Public Const ESTADO_YA_CARGADA As String = "YA CARGADA"
        Public Const ESTADO_ERROR As String = "ERROR"
        Public Const ESTADO_REGISTRADA As String = "REGISTRADA"

    End Class

    ''' <summary>
    ''' Header names as they appear in the file. They are matched after trimming and without regard
    ''' to case, and the per-rate columns are built at read time from Alicuotas.
    ''' </summary>
    Private Const COL_FECHA As String = "Fecha de Emisión"
    Private Const COL_TIPO As String = "Tipo de Comprobante"
    Private Const COL_PTO_VTA As String = "Punto de Venta"
    Private Const COL_NRO_DESDE As String = "Número Desde"
    Private Const COL_CAE As String = "Cód. Autorización"
    Private Const COL_NRO_DOC_EMISOR As String = "Nro. Doc. Emisor"
    Private Const COL_DENOMINACION As String = "Denominación Emisor"
    Private Const COL_TIPO_CAMBIO As String = "Tipo Cambio"
    Private Const COL_MONEDA As String = "Moneda"
    Private Const COL_NETO_GRAVADO_TOTAL As String = "Imp. Neto Gravado Total"
    Private Const COL_NO_GRAVADO As String = "Imp. Neto No Gravado"
    Private Const COL_EXENTO As String = "Imp. Op. Exentas"
    Private Const COL_OTROS_TRIBUTOS As String = "Otros Tributos"
    Private Const COL_TOTAL_IVA As String = "Total IVA"
    Private Const COL_TOTAL As String = "Imp. Total"

    ''' <summary>
    ''' Argentine number format, with a comma as the decimal separator and a dot for thousands.
    ''' </summary>
    Private Shared ReadOnly culturaAR As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("es-AR")

    'Alícuotas que trae en archivo AFIP, para este caso.
    Private Shared ReadOnly Alicuotas As String() = {"0%", "2,5%", "5%", "10,5%", "21%", "27%"}

    Private _lstComprobantes As List(Of comprobante_afip)
    ''' <summary>
    ''' Created on first read, so LeerArchivo can set it to Nothing and then Add straight away.
    ''' </summary>
    Public Property lstComprobantes As List(Of comprobante_afip)
        Get
            If _lstComprobantes Is Nothing Then
                _lstComprobantes = New List(Of comprobante_afip)
            End If
            Return _lstComprobantes
        End Get
        Set(value As List(Of comprobante_afip))
            _lstComprobantes = value
        End Set
    End Property

    ''' <summary>
    ''' Besides being shown, the name decides whether amounts are converted, and it goes into the
    ''' registration log.
    ''' </summary>
    Public Property nombreArchivo As String = ""

    ''' <summary>
    ''' Active "GASTOS GENERALES" categories sorted by description; SugerirRubros only suggests ids
    ''' found in this list.
    ''' </summary>
    Public ReadOnly Property lstGastoTipo As List(Of gasto_tipo)
        Get
            Return ClsEnumerados.Instancia.lst_Gasto_tipo _
                .Where(Function(gt) gt.pertenece = "GASTOS GENERALES" AndAlso
                                    Not gt.baja) _
                .OrderBy(Function(gt) gt.descripcion) _
                .ToList()
        End Get
    End Property

    'Impuesto que absorbe los otros tributos: sólo de crédito, y que no sea IVA
    Public ReadOnly Property lstImpuestoOtrosTributos As List(Of impuesto)
        Get
            ' Sorted by orden. When exactly one tax qualifies, Validar assigns it automatically.
            Return ClsEnumerados.Instancia.lst_impuesto _
                .Where(Function(im) im.grupo <> "IVA" AndAlso
                                    im.tipo = "CREDITO") _
                .OrderBy(Function(im) im.orden) _
                .ToList()
        End Get
    End Property

    ''' <summary>
    ''' When any cost center exists, ControlarAntesDeRegistrar requires one on every row that has a
    ''' category.
    ''' </summary>
    Public ReadOnly Property UsaCentroCostos As Boolean
        Get
            Return ClsEnumerados.Instancia.lstCentroCostos.Count > 0
        End Get
    End Property

    Private _lstIvaCompra As List(Of impuesto)
    ''' <summary>
    ''' Purchase VAT rates, loaded once per instance the first time Validar checks a rated line.
    ''' </summary>
    Private ReadOnly Property lstIvaCompra As List(Of impuesto)
        Get
            If _lstIvaCompra Is Nothing Then
                _lstIvaCompra = New ClsFacturaCompraCantidad().ListaIvaCompra(False)
            End If
            Return _lstIvaCompra
        End Get
    End Property

    ''' <summary>
    ''' Replaces the current list. An exception is thrown for an empty file, missing required
    ''' columns, a missing per-rate breakdown, or a date or amount that cannot be read; any of these
    ''' stops the read.
    ''' </summary>
    Public Sub LeerArchivo(ruta As String)
        lstComprobantes = Nothing
        nombreArchivo = Path.GetFileName(ruta)

        ' A file whose name contains "en pesos", in any case, is taken as already converted, so
        ' amounts are not multiplied by the exchange rate.
        Dim enPesos As Boolean = nombreArchivo.ToLower().Contains("en pesos")

        ' The third argument lets the parser use a byte-order mark when there is one;
        ' DetectarEncoding supplies the encoding used otherwise.
        Using tf As New FileIO.TextFieldParser(ruta, DetectarEncoding(ruta), True)
            tf.TextFieldType = FileIO.FieldType.Delimited
            tf.SetDelimiters(";")
            tf.HasFieldsEnclosedInQuotes = True

            If tf.EndOfData Then
                Throw New Exception("El archivo está vacío.")
            End If

            ' Header positions by trimmed name. When a name repeats, the first column wins.
            Dim cabecera As List(Of String) = tf.ReadFields().Select(Function(x) x.Trim()).ToList()
            Dim pos As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To cabecera.Count - 1
                If Not pos.ContainsKey(cabecera(i)) Then pos.Add(cabecera(i), i)
            Next

            ' Only these columns are mandatory. Missing optional columns read as "", which
            ' LeerDecimal turns into 0.
            For Each col As String In {
                    COL_FECHA, COL_TIPO, COL_PTO_VTA, COL_NRO_DESDE,
                    COL_NRO_DOC_EMISOR, COL_DENOMINACION, COL_TOTAL}
                If Not pos.ContainsKey(col) Then
                    Throw New Exception(String.Format(
                        "El archivo no tiene el formato esperado de ""Mis Comprobantes Recibidos"" (falta la columna ""{0}"").", col) &
                        vbCrLf & "Descárguelo desde AFIP/ARCA como CSV.")
                End If
            Next

            ' The 21% VAT column is taken as the sign that the file has the breakdown by rate,
            ' which the line splitting below depends on.
            If Not pos.ContainsKey("IVA 21%") Then
                Throw New Exception("El archivo no trae la apertura de IVA por alícuota (columnas " &
                    """IVA 21%"", ""Imp. Neto Gravado IVA 21%"", etc.)." & vbCrLf &
                    "Descargue el CSV de Mis Comprobantes Recibidos desde AFIP/ARCA.")
            End If


            ' Starts at the header's line number; it is incremented before each read, so data rows
            ' start at 2.
            Dim fila As Integer = 1
            Do While Not tf.EndOfData
                fila += 1

                Dim campos As String() = tf.ReadFields()
                If campos Is Nothing Then Continue Do
                ' Rows with only blank fields, such as trailing separators, are skipped without
                ' producing a receipt.
                If campos.All(Function(x) String.IsNullOrWhiteSpace(x)) Then Continue Do

                ' Gives "" both for an absent column and for a row shorter than the header, so
                ' short rows give 0 amounts instead of failing. A missing date still throws in
                ' LeerFecha.
                Dim col As Func(Of String, String) =
                            Function(c)
                                If pos.ContainsKey(c) AndAlso pos(c) < campos.Length Then
                                    Return campos(pos(c)).Trim()
                                End If
                                Return ""
                            End Function

                Dim r As New comprobante_afip
                With r
                    .fila_archivo = fila
                    .fecha = LeerFecha(col(COL_FECHA))
                    ' Read through LeerDecimal so that text such as "1.0" is accepted before it
                    ' becomes an integer.
                    .codigo_afip = CInt(LeerDecimal(col(COL_TIPO))).ToString()
                    .punto_venta = CInt(LeerDecimal(col(COL_PTO_VTA)))
                    .numero = CLng(LeerDecimal(col(COL_NRO_DESDE)))
                    .cae = col(COL_CAE)
                    ' Dashes are removed so that a dashed CUIT and a digits-only CUIT give the
                    ' same key for the supplier lookup and for provPorCuit.
                    .cuit_emisor = col(COL_NRO_DOC_EMISOR).Replace("-", "").Trim()
                    .denominacion_emisor = col(COL_DENOMINACION)
                    .moneda = col(COL_MONEDA)
                    .tipo_cambio = LeerDecimal(col(COL_TIPO_CAMBIO))
                    If .tipo_cambio = 0 Then .tipo_cambio = 1

                    ' Conversion factor: with tipo_cambio 1000 and an amount of "12,34", the
                    ' stored value is 12340.00; in a "en pesos" file it stays 12.34.
                    Dim fx As Decimal = If(enPesos, 1, .tipo_cambio)
                    Dim imp As Func(Of String, Decimal) =
                                Function(c)
                                    ' Each amount is rounded on its own, so the rounded parts may
                                    ' not add up to the rounded total; the sobrante step below
                                    ' absorbs that.
                                    Return Math.Round(LeerDecimal(col(c)) * fx, 2)
                                End Function

                    .neto_gravado = imp(COL_NETO_GRAVADO_TOTAL)
                    .no_gravado = imp(COL_NO_GRAVADO)
                    .exento = imp(COL_EXENTO)
                    .otros_tributos = imp(COL_OTROS_TRIBUTOS)
                    .total_iva = imp(COL_TOTAL_IVA)
                    .total = imp(COL_TOTAL)

                    'Por cada alícuota con importe, una línea gravada.
                    For Each al As String In Alicuotas
                        ' Builds column names such as "Imp. Neto Gravado IVA 10,5%".
                        Dim alNeto As Decimal = imp("Imp. Neto Gravado IVA " & al)
                        ' The 0% rate has no VAT column, so its tax is fixed at 0.
                        Dim alIva As Decimal = If(al = "0%", 0, imp("IVA " & al))
                        ' Rates with neither a net nor a tax amount produce no line.
                        If alNeto <> 0 OrElse alIva <> 0 Then
                            .lineas.Add(New linea_afip With {
                                .descripcion = "IVA " & al,
                                .alicuota = Decimal.Parse(al.Replace("%", ""), culturaAR),
                                .tipo_iva = "G",
                                .neto = alNeto,
                                .importe_iva = alIva
                            })
                        End If
                    Next

                    'Lo no gravado y lo exento, aparte
                    If .no_gravado <> 0 Then
                        ' Net-only line: importe_iva stays 0, so its total equals the no gravado
                        ' amount.
                        .lineas.Add(New linea_afip With {
                            .descripcion = "No gravado",
                            .tipo_iva = "NG",
                            .neto = r.no_gravado
                        })
                    End If
                    If .exento <> 0 Then
                        .lineas.Add(New linea_afip With {
                            .descripcion = "Exento",
                            .tipo_iva = "EX",
                            .neto = r.exento
                        })
                    End If

                    'Si quedan centavos de más o de menos, se acomodan en la línea de mayor importe.
                    'En algunos comprobantes aparecen importes netos gravados que no cierran,
                    'por numeros sin decimales o de ajustes.
                    Dim sobrante As Decimal = (.total - .lineas.Sum(Function(l) l.total) - .otros_tributos)

                    ' With total 121.00, one line of 100 + 20.95 and otros 0, the sobrante is 0.05
                    ' and goes onto the largest line's neto. A gap above 0.10 becomes a separate
                    ' NG line instead. With no lines at all, any gap of a cent or more becomes a
                    ' single "Sin IVA" line, and a zero gap leaves the row with no lines.
                    If .lineas.Any AndAlso Math.Abs(sobrante) <= 0.1D Then
                        ' On ties the first line in list order wins, and rate lines come before no
                        ' gravado and exento. idx is the list element itself, so only its neto
                        ' changes and importe_iva stays the same.
                        Dim idx As linea_afip = .lineas.OrderByDescending(Function(l) Math.Abs(l.total)).First()
                        idx.neto += sobrante
                    ElseIf Math.Abs(sobrante) >= 0.01D Then
                        'Diferencia grande, se agrega una línea como no gravado
                        .lineas.Add(New linea_afip With {
                            .descripcion = If(r.lineas.Any, "No gravado (sin discriminar)", "Sin IVA"),
                            .tipo_iva = "NG",
                            .neto = sobrante
                        })
                    End If
                End With

                ' Goes through the lazy getter, so the list exists even after being set to Nothing
                ' above.
                lstComprobantes.Add(r)
            Loop
        End Using

        ' Also thrown when every data row was blank.
        If lstComprobantes.Count = 0 Then
            Throw New Exception("El archivo no tiene comprobantes.")
        End If

        ' Rows are sorted by date and then by issuer name. This order decides which repeated row
        ' Validar leaves without an error.
        lstComprobantes = lstComprobantes.OrderBy(Function(x) x.fecha).ThenBy(Function(x) x.denominacion_emisor).ToList()
    End Sub


    ''' <summary>
    ''' Decodes the whole file as strict UTF-8 (without a BOM, throwing on invalid bytes). Success
    ''' means UTF-8; any invalid sequence switches to code page 1252.
    ''' </summary>
    Private Shared Function DetectarEncoding(ruta As String) As Encoding
        Try
            Dim bytes As Byte() = File.ReadAllBytes(ruta)
            Dim utf8 As New UTF8Encoding(False, True)
            utf8.GetString(bytes)
            Return Encoding.UTF8
        Catch ex As DecoderFallbackException
            Return Encoding.GetEncoding(1252)
        End Try
    End Function

    ''' <summary>
    ''' "$" signs and spaces are removed, empty text gives 0, and anything that cannot be parsed
    ''' throws with the text. NumberStyles.Number accepts a leading sign, so "-12,5" reads as -12.5.
    ''' </summary>
    Private Shared Function LeerDecimal(texto As String) As Decimal
        If String.IsNullOrWhiteSpace(texto) Then Return 0

        texto = texto.Replace("$", "").Trim()
        Dim r As Decimal
        ' es-AR is tried only when the text has a comma, so "1.234,56" reads as 1234.56. Otherwise
        ' the invariant culture reads the dot as decimal separator.
        If texto.Contains(",") AndAlso
           Decimal.TryParse(texto, Globalization.NumberStyles.Number, culturaAR, r) Then
            Return r
        End If
        If Decimal.TryParse(texto, Globalization.NumberStyles.Number,
                            Globalization.CultureInfo.InvariantCulture, r) Then
            Return r
        End If
        Throw New Exception(String.Format("No se pudo interpretar el importe ""{0}"".", texto))
    End Function

    ''' <summary>
    ''' Accepts year-month-day with dashes, or day/month/year with or without leading zeros. Empty
    ''' or other text throws.
    ''' </summary>
    Private Shared Function LeerFecha(texto As String) As Date
        Dim r As Date
        If Date.TryParseExact(texto, {"yyyy-MM-dd", "dd/MM/yyyy", "d/M/yyyy"},
                              Globalization.CultureInfo.InvariantCulture,
                              Globalization.DateTimeStyles.None, r) Then
            Return r
        End If
        Throw New Exception(String.Format("No se pudo interpretar la fecha ""{0}"".", texto))
    End Function

    ''' <summary>
    ''' Safe to run again: row flags are reset first. The order matters: type, supplier and VAT
    ''' errors come first, the database check runs only on rows still free of errors, repeats need
    ''' the resolved supplier and type, and the selection and state are set last from all of that.
    ''' </summary>
    Public Sub Validar()

        ' Cache for this run, keyed by CUIT. It also stores Nothing, so an unknown CUIT is looked
        ' up only once.
        Dim provPorCuit As New Dictionary(Of String, proveedor)

        For Each c As comprobante_afip In lstComprobantes
            c.str_error = ""
            c.ya_cargada = False
            c.factura_id = 0

            ' Codes are compared numerically through MismoCodigo, so a table code "011" matches
            ' the file's "11".
            Dim tipoAfip As afip_tablas = ClsEnumerados.Instancia.lstAfipTablas _
                                      .Find(Function(x) x.nombre.Trim().ToUpper() = "COMPROBANTES_COMPRAS" AndAlso
                                                        MismoCodigo(x.codigo, c.codigo_afip))

            ' tipo and tipo_factura come from the table entry's additional values; an unknown code
            ' leaves them empty, which the check below reports.
            If tipoAfip IsNot Nothing Then
                c.codigo_afip_sistema = tipoAfip.codigo
                c.tipo = tipoAfip.getAdicional("TIPO")
                c.tipo_factura = tipoAfip.getAdicional("TIPO_FACTURA")
                c.descripcion_tipo = If(String.IsNullOrWhiteSpace(tipoAfip.descripcion),
                                        String.Format("Cód. {0}", c.codigo_afip),
                                        tipoAfip.descripcion.Trim())
            Else
                c.codigo_afip_sistema = c.codigo_afip
                c.tipo = ""
                c.tipo_factura = ""
                c.descripcion_tipo = String.Format("Cód. {0}", c.codigo_afip)
            End If

            ' Only rows whose tipo_factura is "COMPRA" pass; any other configured type gets the
            ' credit/debit note message.
            If String.IsNullOrWhiteSpace(c.tipo) OrElse String.IsNullOrWhiteSpace(c.tipo_factura) Then
                c.str_error &= String.Format("Tipo de comprobante AFIP {0} no configurado en el sistema. ", c.codigo_afip)
            ElseIf c.tipo_factura <> "COMPRA" Then
                c.str_error &= "Las notas de crédito/débito se cargan desde la pantalla de facturas de compra. "
            End If

            If Not provPorCuit.ContainsKey(c.cuit_emisor) Then
                Dim prov As proveedor = Nothing
                Dim entidad As entidad = entidad.FillByCuitDniProv(c.cuit_emisor)
                ' When the entity has several supplier records, the first one is used.
                If entidad IsNot Nothing AndAlso entidad.id > 0 AndAlso entidad.lst_Proveedor.Count > 0 Then
                    prov = entidad.lst_Proveedor.First()
                End If
                provPorCuit.Add(c.cuit_emisor, prov)
            End If

            If c.Proveedor Is Nothing OrElse c.Proveedor.entidad_id = 0 Then
                c.Proveedor = provPorCuit(c.cuit_emisor)
            End If
            If c.Proveedor Is Nothing OrElse c.Proveedor.entidad_id = 0 Then
                c.str_error &= String.Format("No existe un proveedor con CUIT {0}. ", c.cuit_emisor)
            End If

            ' Only lines with a rate above 0 need a configured purchase VAT rate; 0% lines, NG
            ' lines and EX lines are skipped. Each missing rate adds its own message.
            For Each l As linea_afip In c.lineas.Where(Function(x) x.alicuota > 0)
                If Not lstIvaCompra.Exists(Function(x) x.valor = l.alicuota) Then
                    c.str_error &= String.Format("No está configurado el IVA crédito {0}%. ", l.alicuota)
                End If
            Next

            'Los otros tributos tienen un único impuesto que los absorbe, sin repartirlos
            If c.otros_tributos <> 0 AndAlso c.impuesto_id = 0 AndAlso
               lstImpuestoOtrosTributos.Count = 1 Then
                ' Fills the tax only when there is exactly one candidate and none is chosen; with
                ' more than one, SugerirRubros or the caller has to choose.
                c.impuesto_id = lstImpuestoOtrosTributos.First().id
            End If
        Next

        ' Rows that already have errors are not checked against the database, so ya_cargada stays
        ' False on them.
        MarcarYaCargadas(lstComprobantes.Where(Function(x) String.IsNullOrWhiteSpace(x.str_error)).ToList())

        ' Repeats share supplier, type and number. Rows without a supplier are left out, and the
        ' first row of each group, in sorted order, keeps no error.
        For Each grupoRep As IGrouping(Of String, comprobante_afip) In lstComprobantes _
                .Where(Function(x) x.Proveedor IsNot Nothing) _
                .GroupBy(Function(x) String.Format("{0}|{1}|{2}",
                                                    x.Proveedor.entidad_id,
                                                    x.tipo,
                                                    x.nro_factura)) _
                .Where(Function(x) x.Count > 1)
            For Each repetida As comprobante_afip In grupoRep.Skip(1)
                repetida.str_error &= "Comprobante repetido en el archivo. "
            Next
        Next

        SugerirRubros()

        ' Rows are re-ticked or unticked to match what can be registered, then each state is
        ' recalculated.
        For Each c As comprobante_afip In lstComprobantes
            c.importar = c.vImportable
            ActualizarEstado(c)
        Next

    End Sub

    ''' <summary>
    ''' Loads the reconciled COMPRA and ND COMPRA invoices of the listed suppliers and marks rows
    ''' that match on supplier, type, point of sale and number. It only sets flags and never clears
    ''' them.
    ''' </summary>
    Private Sub MarcarYaCargadas(lst As List(Of comprobante_afip))

        Dim proveedores As List(Of Integer) = lst _
            .Where(Function(x) x.Proveedor IsNot Nothing AndAlso x.Proveedor.entidad_id > 0) _
            .Select(Function(x) x.Proveedor.entidad_id) _
            .Distinct().ToList()
        If proveedores.Count = 0 Then Return

        Dim yaCargadas As New Dictionary(Of String, Integer)

        ' The IN list is built from integer entity ids only.
        Dim dt As DataTable = Consultar("SELECT id, entidad_id, tipo, nro_factura " &
            " FROM factura " &
            " WHERE conciliado " &
            " AND tipo_factura IN ('COMPRA','ND COMPRA') " &
            " AND entidad_id IN (" & String.Join(",", proveedores) & ")")

        For Each r As DataRow In dt.Rows
            Dim partes() As String = r("nro_factura").ToString().Split("-"c)
            Dim pv As Integer
            Dim nro As Long
            ' Point of sale and number are compared as numbers, so a stored "0003-00000125"
            ' matches punto_venta 3 and numero 125. Stored numbers not in the "pv-number" form are
            ' ignored.
            If partes.Length = 2 AndAlso
               Integer.TryParse(partes(0).Trim(), pv) AndAlso
               Long.TryParse(partes(1).Trim(), nro) Then
                Dim clave As String = String.Format("{0}|{1}|{2}|{3}",
                                                    r("entidad_id"), r("tipo"), pv, nro)
                ' When several stored invoices share a key, the first id returned is kept.
                If Not yaCargadas.ContainsKey(clave) Then
                    yaCargadas.Add(clave, CInt(r("id")))
                End If
            End If
        Next

        For Each c As comprobante_afip In lst.Where(Function(x) x.Proveedor IsNot Nothing AndAlso
                                                                x.Proveedor.entidad_id > 0)
            Dim clave As String = String.Format("{0}|{1}|{2}|{3}",
                                                c.Proveedor.entidad_id, c.tipo, c.punto_venta, c.numero)

            If yaCargadas.ContainsKey(clave) Then
                c.ya_cargada = True
                c.factura_id = yaCargadas(clave)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares two codes as integers when both parse; otherwise it compares trimmed text without
    ''' regard to case, so two Nothing values count as equal.
    ''' </summary>
    Private Shared Function MismoCodigo(a As String, b As String) As Boolean
        Dim na As Integer
        Dim nb As Integer
        If Integer.TryParse(a, na) AndAlso Integer.TryParse(b, nb) Then
            Return na = nb
        End If
        Return String.Equals(a?.Trim(), b?.Trim(), System.StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Runs a query on ClsMain's connection and returns all of its rows.
    ''' </summary>
    Private Function Consultar(sql As String) As DataTable
        Dim dt As New DataTable
        Using cmd As New MySqlCommand(sql, Me.getConn)
            Using da As New MySqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Priority is error, then already loaded, then missing category, then OK. A registered row is
    ''' never changed.
    ''' </summary>
    Public Sub ActualizarEstado(c As comprobante_afip)
        If c.str_estado = comprobante_afip.ESTADO_REGISTRADA Then Return

        If Not String.IsNullOrWhiteSpace(c.str_error) Then
            c.str_estado = comprobante_afip.ESTADO_ERROR
        ElseIf c.ya_cargada Then
            c.str_estado = comprobante_afip.ESTADO_YA_CARGADA
        ElseIf c.gasto_tipo_id = 0 Then
            c.str_estado = comprobante_afip.ESTADO_PENDIENTE
        Else
            c.str_estado = comprobante_afip.ESTADO_OK
        End If
    End Sub


    ''' <summary>
    ''' For each supplier in the list, finds the category and cost center of the newest purchase
    ''' invoice line, and the newest tax, that are still valid choices. Only values that are still 0
    ''' are filled.
    ''' </summary>
    Private Sub SugerirRubros()
        Dim proveedores As List(Of Integer) = lstComprobantes _
            .Where(Function(x) x.Proveedor IsNot Nothing AndAlso x.Proveedor.entidad_id > 0) _
            .Select(Function(x) x.Proveedor.entidad_id) _
            .Distinct().ToList()

        If proveedores.Count = 0 Then Return

        Dim rubroPorProveedor As New Dictionary(Of Integer, Tuple(Of Integer, Integer))
        Dim impuestoPorProveedor As New Dictionary(Of Integer, Integer)

        Dim rubrosValidos As List(Of Integer) = lstGastoTipo.Select(Function(x) x.id).ToList()
        Dim impuestosValidos As List(Of Integer) = lstImpuestoOtrosTributos.Select(Function(x) x.id).ToList()

        ' Any query failure returns here, so no suggestions are made at all.
        Try
            Dim dt As DataTable = Consultar("SELECT f.entidad_id, fl.gasto_tipo_id, fl.entidad_id AS centro_costo_id " &
               " FROM factura f " &
               " JOIN factura_linea fl ON fl.factura_id = f.id " &
               " WHERE f.tipo_factura = 'COMPRA' AND fl.gasto_tipo_id > 0 " &
               " AND f.entidad_id IN (" & String.Join(",", proveedores) & ")" &
               " ORDER BY f.fecha DESC, f.id DESC")

            ' Rows arrive newest first and only the first valid one per supplier is kept. If the
            ' latest line's category is no longer in lstGastoTipo, the next older valid one is
            ' used.
            For Each r As DataRow In dt.Rows
                Dim proveedorId As Integer = CInt(r("entidad_id"))
                Dim rubroId As Integer = CInt(r("gasto_tipo_id"))
                ' A line without a cost center gives 0, which then leaves the row's cost center
                ' empty.
                Dim centroCostoId As Integer = If(IsDBNull(r("centro_costo_id")), 0, CInt(r("centro_costo_id")))
                If Not rubroPorProveedor.ContainsKey(proveedorId) Then
                    If rubrosValidos.Contains(rubroId) Then
                        rubroPorProveedor.Add(proveedorId, Tuple.Create(rubroId, centroCostoId))
                    End If
                End If
            Next

            Dim dtImp As DataTable = Consultar("SELECT f.entidad_id, fi.impuesto_id " &
                " FROM factura f " &
                " JOIN factura_impuesto fi ON fi.factura_id = f.id " &
                " WHERE f.tipo_factura = 'COMPRA' " &
                " AND f.entidad_id IN (" & String.Join(",", proveedores) & ")" &
                " ORDER BY f.fecha DESC, f.id DESC")

            For Each r As DataRow In dtImp.Rows
                Dim proveedorId As Integer = CInt(r("entidad_id"))
                Dim impuestoId As Integer = CInt(r("impuesto_id"))
                If Not impuestoPorProveedor.ContainsKey(proveedorId) Then
                    If impuestosValidos.Contains(impuestoId) Then
                        impuestoPorProveedor.Add(proveedorId, impuestoId)
                    End If
                End If
            Next
        Catch ex As Exception
            Return
        End Try

        For Each c As comprobante_afip In lstComprobantes _
            .Where(Function(x) x.Proveedor IsNot Nothing AndAlso x.Proveedor.entidad_id > 0)

            ' The cost center is filled only together with a suggested category, and only if the
            ' row has none yet.
            If c.gasto_tipo_id = 0 AndAlso rubroPorProveedor.ContainsKey(c.Proveedor.entidad_id) Then
                c.gasto_tipo_id = rubroPorProveedor(c.Proveedor.entidad_id).Item1
                c.rubro_sugerido = True
                c.origen_sugerencia = "Sugerido: rubro de la última factura de gastos de este proveedor."
                If c.centro_costo_id = 0 Then
                    c.centro_costo_id = rubroPorProveedor(c.Proveedor.entidad_id).Item2
                End If
            End If

            ' A tax is suggested only for rows that have otros tributos and no tax chosen yet.
            If c.otros_tributos <> 0 AndAlso
               c.impuesto_id = 0 AndAlso impuestoPorProveedor.ContainsKey(c.Proveedor.entidad_id) Then
                c.impuesto_id = impuestoPorProveedor(c.Proveedor.entidad_id)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Treats c's category as confirmed and copies it to the other importable rows of the same
    ''' supplier that have no category or only a suggested one. Returns how many rows were updated,
    ''' and 0 when c has no category or no supplier.
    ''' </summary>
    Public Function ConfirmarRubro(c As comprobante_afip) As Integer
        c.rubro_sugerido = False
        c.origen_sugerencia = ""
        ActualizarEstado(c)

        If c.gasto_tipo_id = 0 OrElse c.Proveedor Is Nothing OrElse c.Proveedor.entidad_id = 0 Then
            Return 0
        End If

        Dim maximo As Integer = 0
        For Each hermana As comprobante_afip In lstComprobantes _
                .Where(Function(x) x IsNot c AndAlso
                                   x.vImportable AndAlso
                                   x.Proveedor IsNot Nothing AndAlso
                                   x.Proveedor.entidad_id = c.Proveedor.entidad_id AndAlso
                                   (x.gasto_tipo_id = 0 OrElse x.rubro_sugerido))
            hermana.gasto_tipo_id = c.gasto_tipo_id
            ' A cost center of 0 is not copied, so the other rows keep their own.
            If c.centro_costo_id > 0 Then hermana.centro_costo_id = c.centro_costo_id
            hermana.rubro_sugerido = True
            hermana.origen_sugerencia = String.Format(
                "Sugerido: mismo rubro que eligió para la factura {0} de este proveedor.", c.nro_factura)
            ActualizarEstado(hermana)
            maximo += 1
        Next
        Return maximo
    End Function

    ''' <summary>
    ''' Returns one message per problem among the ticked importable rows; an empty list means
    ''' registration can go ahead.
    ''' </summary>
    Public Function ControlarAntesDeRegistrar() As List(Of String)
        Dim errores As New List(Of String)

        Dim lista As List(Of comprobante_afip) = lstComprobantes _
                                                .Where(Function(x) x.importar AndAlso x.vImportable) _
                                                .ToList()
        If lista.Count = 0 Then
            errores.Add("No hay comprobantes seleccionados para registrar.")
            Return errores
        End If

        For Each c As comprobante_afip In lista
            If c.gasto_tipo_id = 0 Then
                errores.Add(String.Format("{0} {1}: falta indicar el rubro de gasto.", c.vProveedor, c.nro_factura))
            ElseIf UsaCentroCostos AndAlso c.centro_costo_id = 0 Then
                errores.Add(String.Format("{0} {1}: falta indicar el centro de costo.", c.vProveedor, c.nro_factura))
            End If
            If c.otros_tributos <> 0 AndAlso c.impuesto_id = 0 Then
                errores.Add(String.Format("{0} {1}: tiene Otros Tributos por {2}, indique a qué impuesto corresponden.",
                                            c.vProveedor, c.nro_factura, c.otros_tributos.ToString("C2")))
            End If
        Next

        Return errores
    End Function

    ''' <summary>
    ''' Returns the number of invoices saved. Before writing anything it rechecks the database; rows
    ''' loaded since validation are unticked and an exception is thrown. Every invoice is built
    ''' before the transaction starts, and a failure while saving rolls all of them back.
    ''' </summary>
    Public Function RegistrarFacturas() As Integer
        Dim lista As List(Of comprobante_afip) = lstComprobantes _
                                                .Where(Function(x) x.importar AndAlso x.vImportable) _
                                                .ToList()

        MarcarYaCargadas(lista)

        If lista.Exists(Function(x) x.ya_cargada) Then
            For Each c As comprobante_afip In lista.Where(Function(x) x.ya_cargada)
                c.importar = False
                ' ya_cargada is now set, so the state becomes YA CARGADA.
                ActualizarEstado(c)
            Next
            Throw New Exception("Algunos comprobantes se cargaron en el sistema mientras tanto. " &
                                "Se desmarcaron; revise la grilla y vuelva a confirmar.")
        End If

        Dim facturas As New List(Of Tuple(Of comprobante_afip, factura))
        ' A build error here, such as a category that cannot be found, stops the process before
        ' any database write.
        For Each c As comprobante_afip In lista
            facturas.Add(Tuple.Create(c, ArmarFactura(c)))
        Next

        Me.IniciarTrn()
        Try

            For Each p As Tuple(Of comprobante_afip, factura) In facturas

                Dim modCC As New modCompras.ClsFacturaCompraCantidad
                modCC.Proveedor = p.Item1.Proveedor
                modCC.Factura = p.Item2
                modCC.PersistirFacturaCompra(False, 0, Nothing, False, 1)
            Next

            ' The logged sum uses the row totals after currency conversion.
            Dim log As New log("IMPORTACION FACTURAS COMPRA AFIP", "factura",
                String.Format("Carga masiva desde Mis Comprobantes AFIP ({0}): {1} facturas por {2}",
                nombreArchivo, facturas.Count,
                facturas.Sum(Function(x) x.Item1.total).ToString("C2")))
            log.Insert(Me.getConn, Me.gettrn)

            Me.gettrn.Commit()
        Catch ex As Exception
            Me.gettrn.Rollback()
            Throw New Exception("No se registró ninguna factura." & vbCrLf & ex.Message)
        End Try

        ' Rows are marked only after the commit, taking the id held by each saved invoice entity.
        For Each p As Tuple(Of comprobante_afip, factura) In facturas
            p.Item1.factura_id = p.Item2.id
            p.Item1.importar = False
            p.Item1.str_estado = comprobante_afip.ESTADO_REGISTRADA
        Next

        Return facturas.Count
    End Function


    ''' <summary>
    ''' Builds an unsaved invoice with one line per linea_afip, quantity 1 and price equal to the
    ''' line total. It requires the chosen category to exist in lst_Gasto_tipo, because gasto.id is
    ''' read directly.
    ''' </summary>
    Private Function ArmarFactura(c As comprobante_afip) As factura

        Dim gasto As gasto_tipo =
                ClsEnumerados.Instancia.lst_Gasto_tipo.Find(Function(x) x.id = c.gasto_tipo_id)
        ' Uses the first currency in the list, since amounts are already in converted values.
        Dim moneda As moneda = ClsEnumerados.Instancia.lst_Moneda.First()

        ' Only letters A, B and M carry a VAT rate on their lines. For other letters the rate is 0
        ' and the price still includes the line total.
        Dim gravado As Boolean = {"A", "B", "M"}.Contains(c.tipo)

        Dim factura As New modEntities.factura
        With factura
            .tipo_factura = c.tipo_factura
            ' Saved as reconciled, which is the condition MarcarYaCargadas queries, so these
            ' invoices are detected on later imports.
            .conciliado = True
            .v_real = True
            .EstadoFila = "N"c

            .Entidad = c.Proveedor.Entidad
            .entidad_id = c.Proveedor.entidad_id
            .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
            .tipo = c.tipo
            .setAdicional("afip_codigo_comprobante", c.codigo_afip_sistema)
            .nro_factura = c.nro_factura

            .fecha = c.fecha
            .vencimiento = c.fecha
            .observacion = String.Format("Importada de Mis Comprobantes AFIP. CAE {0}", c.cae)

            .setAdicional("factura_parcial", 0D)
            .setAdicional("factura_con_iva", 0D)
            .vMonedaCargaIdAdic = 1
            .excluir_control_remito = True
            For Each l As linea_afip In c.lineas
                Dim fl As New factura_linea
                With fl
                    .Gasto_tipo = gasto
                    .gasto_tipo_id = gasto.id
                    ' With several lines each description gets the breakdown appended, for example
                    ' "Servicios (IVA 21%)"; a single line uses the category name alone.
                    .descripcion = If(c.lineas.Count > 1,
                                        String.Format("{0} ({1})", gasto.descripcion, l.descripcion),
                                        gasto.descripcion)
                    .cantidad = 1
                    .iva = If(gravado, l.alicuota, 0)
                    If gravado AndAlso Not String.IsNullOrWhiteSpace(l.tipo_iva) Then
                        .vTipoIvaAdic = l.tipo_iva
                    End If
                    .precio = l.total
                    .vencimiento = c.fecha
                    .sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
                    .entidad_id = c.centro_costo_id
                    .EstadoFila = "N"c
                    .Factura = factura
                    .moneda_id = moneda.id
                    .Moneda = moneda
                End With
                .lst_FacturaLinea.Add(fl)
            Next

            ' The whole otros_tributos amount goes to one tax entry, using the chosen impuesto_id.
            If c.otros_tributos <> 0 Then
                Dim fi As New factura_impuesto
                fi.Impuesto = ClsEnumerados.Instancia.lst_impuesto.Find(Function(x) x.id = c.impuesto_id)
                fi.impuesto_id = c.impuesto_id
                fi.importe = c.otros_tributos
                .lst_FacturaImpuesto.Add(fi)
            End If
        End With

        Return factura
    End Function

End Class
