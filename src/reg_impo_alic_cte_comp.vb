''' <summary>
''' One line per voucher and VAT rate. The first five properties repeat the header's key (type,
''' point of sale, number and seller document), which is what ties a line to its voucher.
''' </summary>
Public Class reg_impo_alic_cte_comp

    Public Property TipoComp As Integer
    '    Numérico 3
    'Clave Tipo de comprobante
    'Contiene el código de tipo de comprobante de acuerdo a tabla elaborada por AFIP
    'Ver con archivo de equivalencias
    'Repetido en cada comprobante
    'Seleccionar únicamente los comprobantes que tiene de encabezado 5 (103
    'información), 8 (109 - 110), 131 (125), 134 (128 - 129 - 130 - 131), en los
    'campos 1(11) o 15 (47) de la hoja 11 del archivo de equivalencias.
    'En la nota de crédito 023 se le debe setear 3 en la posición de INICIO
    'Informado, si es nota de crédito consignar número de factura
    '(tabla comprobantes Facturados o comprobantes originales asociados).

    Public Property PtoVta As Integer
    'Clave Punto de venta
    'Numérico 4
    'Debe ser el punto de venta asignado para el comprobante a consignar

    Public Property NroComp As Long
    'Clave Número de comprobante
    'Numérico 8
    'Número de comprobante

    Public Property CdgoDocVend As Long
    'Clave Código de documento de identificación del vendedor
    'Numérica 2
    'Código de documento del comprador
    'Tabla de tipo de documentos

    Public Property NroIdVend As Long
    'Clave Número de identificación del vendedor
    'Numérica 20
    'Número de documento del comprador

    Public Property ImpNetGra As Decimal
    'Clave Importe neto gravado
    'Numérico 13,2
    'Monto total neto gravado al IVA (para indicar monto imponible para IVA)
    'se consigna el importe neto gravado, el cual debe coincidir con la sumatoria de los
    'importes netos asociados a la alícuota. (Registro 16)
    'Debe consignarse únicamente cuando el importe neto gravado sea distinto de
    'cero, o bien se encuentre registrado el campo
    '"compras.comp_neto_nograv_iva" con un importe distinto de cero (0)
    'Cuando existen varias facturas del mismo tipo para un mismo vendedor,
    'sumar los importes netos gravados
    'Para NC Def: acuerdo a la nota de crédito y a la factura asociada se le debe
    'mandar el neto gravado dado de baja, si el resultado es positivo se manda (+)
    'Numérico, (-), la AFIP toma como negativo

    Public Property AliIva As Integer
    'Alícuota
    'Numérica 4
    'Codificación de la alícuota del IVA de acuerdo al siguiente cuadro:

    Public Property ImpLiq As Decimal
    'Clave Impuesto liquidado
    'Numérica 13,2
    'Importe de IVA para la alícuota del comprobante
    'Este campo no deberá ser nulo ni cero. En este campo se informa la suma del IVA que fue computado en el amparo (o compra), en base a la alícuota informada.
    'Este importe se calcula como el porcentaje de IVA indicado en el campo 4, fuera de derechos de importación, del importe imponible  informado en el campo 3
    'Para la NC Def: Se calcula acuerdo a la nota de crédito y a la factura asociada, el importe neto gravado que se le va a dar de baja a la NC, y ese neto gravado se lo multiplica por la alícuota de la NC, para que me de el importe liquidado, si el resultado es positivo se manda (+)
    'Numérico, (-), la AFIP toma como negativo

    Public Sub New()

        ' Every field starts at zero, so a line built this way carries no key until it is filled.
        Me.TipoComp = 0
        Me.PtoVta = 0
        Me.NroComp = 0
        Me.CdgoDocVend = 0
        Me.NroIdVend = 0
        Me.ImpNetGra = 0
        Me.AliIva = 0
        Me.ImpLiq = 0

    End Sub

    ''' <summary>
    ''' Parameters share the property names, and VB names are case-insensitive. The Me. prefix is
    ''' what makes each assignment target the property instead of the parameter.
    ''' </summary>
    Public Sub New(TipoComp As Integer, PtoVta As Integer, NroComp As Long, CdgoDdocVend As Long, NroIdVend As Long, ImpNetGra As Decimal, AliIva As Integer, ImpLiq As Decimal)

        Me.TipoComp = TipoComp
        Me.PtoVta = PtoVta
        Me.NroComp = NroComp
        ' The parameter is spelled CdgoDdocVend and still goes to CdgoDocVend.
        Me.CdgoDocVend = CdgoDdocVend
        Me.NroIdVend = NroIdVend
        Me.ImpNetGra = ImpNetGra
        Me.AliIva = AliIva
        ' ImpLiq is stored as given, not derived from ImpNetGra and AliIva. AliIva is a rate code,
        ' not a percentage. For example, a net of 1000.00 at a 21% rate gives 210.00.
        Me.ImpLiq = ImpLiq


    End Sub

End Class
