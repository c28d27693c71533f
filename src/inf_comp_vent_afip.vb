''' <summary>
''' One header record per voucher. Properties are declared in the same order as fields 1 to 25
''' above, so a property's position gives its field number.
''' </summary>
Public Class inf_comp_vent_afip

    'Este archivo contendrá la información relativa al encabezado o cabecera (Cabecera) de los comprobantes emitidos informados en el régimen de emisión propia o electrónica
    '1 FecComp Fecha de emisión del comprobante Numérico 8 --   -
    '2 TipoComp Tipo de comprobante Numérico 3 - - -
    '3 PtoVta Punto de venta Numérico 5 - - -
    '4 NroComp Número de comprobante Numérico 20 - - -
    '5 NroDespImp Número de despacho de importación Alfanumérico 16 O1 - -
    '6 CdgoDocVend Código de documento de identificación del vendedor Numérico 2 - - -
    '7 NroIdVend Número de identificación del vendedor Numérico 20 - - -
    '8 ApeyNomVend Apellido y Nombre o Razón Social del vendedor Alfanumérico 30 - - -
    '9 ImpTotOper Importe total de la operación Numérico 15,2 - - +
    '10 ImpTotConQNIntPNG Importe total de conceptos que no integran el precio neto gravado Numérico 15,2 - C2 +
    '11 ImpOperEx Importe de operaciones exentas Numérico 15,2 - - +
    '12 ImpPagCueValAg Importe de percepciones o pagos a cuenta del IVA Numérico 15,2 - - +
    '13 ImpPagCueOtrImpNac Importe de pagos en cuenta de otros impuestos nacionales Numérico 15,2 - - +
    '14 ImpPerIngBru Importe de percepción de impuesto sobre los ingresos brutos Numérico 15,2 - - -
    '15 ImpPerImpMun Importe de percepciones o pagos a cuenta de impuestos municipales Numérico 15,2 - - +
    '16 ImpImpInt Importe de impuestos internos Numérico 15,2 - - +
    '17 CdgoMon Código de moneda Alfanumérico 3 - - -
    '18 TipoCamb Tipo de cambio Numérico 10,6 - - +
    '19 CantAliIVA Cantidad de alícuotas de IVA Numérico 1 - - -
    '20 CdgoOper Código de operación Alfanumérico 2 O2 - -
    '21 CredFisComp Crédito fiscal computable Numérico 15,2 O3 C7 +
    '22 OtrTrib Otros Tributos Numérico 15,2 - - +
    '23 CuitEmi CUIT Emisor/Corredor Numérico 11 - - -
    '24 DenomEmi Denominación Emisor/Corredor Alfanumérico 30 - - -
    '25 IVACom IVA Comisión Numérico 15,2 - - -


    Public Property FecComp As DateTime 'Date

    Public Property TipoComp As Integer 'Integer

    Public Property PtoVta As Integer 'Integer

    Public Property NroComp As Long 'Long

    Public Property NroDespImp As String

    Public Property CdgoDocVend As Long

    Public Property NroIdVend As Long

    Public Property ApeyNomVend As String


    ''' <summary>
    ''' Amounts are Decimal, so the two decimals of the 15,2 fields are held exactly. Negative
    ''' values are not rejected.
    ''' </summary>
    Public Property ImpTotOper As Decimal


    Public Property ImpTotConQNIntPNG As Decimal

    Public Property ImpOperEx As Decimal


    Public Property ImpPagCueValAg As Decimal

    Public Property ImpPagCueOtrImpNac As Decimal


    Public Property ImpPerIngBru As Decimal

    Public Property ImpPerImpMun As Decimal

    Public Property ImpImpInt As Decimal


    Public Property CdgoMon As String

    ''' <summary>
    ''' Decimal keeps the six decimals of field 18 without binary rounding. For example, a rate of
    ''' 1.234567 stays exact.
    ''' </summary>
    Public Property TipoCamb As Decimal

    ''' <summary>
    ''' Field 19 is one digit wide, so the count fits 0 to 9. Nothing here checks it against the
    ''' voucher's VAT line records.
    ''' </summary>
    Public Property CantAliIVA As Integer


    Public Property CdgoOper As String

    Public Property CredFisComp As Decimal

    Public Property OtrTrib As Decimal

    Public Property CuitEmi As Long

    Public Property DenomEmi As String

    Public Property IVACom As Decimal


    ''' <summary>
    ''' Assigning Nothing to a value type stores its default, so numbers start at 0 and FecComp at
    ''' DateTime.MinValue. Strings start empty, not null. IVACom is not assigned and stays 0 as
    ''' well.
    ''' </summary>
    Public Sub New()

        Me.FecComp = Nothing
        Me.TipoComp = Nothing
        Me.PtoVta = Nothing
        Me.NroComp = Nothing
        Me.NroDespImp = ""
        Me.CdgoDocVend = Nothing
        Me.NroIdVend = Nothing
        Me.ApeyNomVend = ""
        Me.ImpTotOper = Nothing
        Me.ImpTotConQNIntPNG = Nothing
        Me.ImpOperEx = Nothing
        Me.ImpPagCueValAg = Nothing
        Me.ImpPagCueOtrImpNac = Nothing
        Me.ImpPerIngBru = Nothing
        Me.ImpPerImpMun = Nothing
        Me.ImpImpInt = Nothing
        Me.CdgoMon = ""
        Me.TipoCamb = Nothing
        Me.CantAliIVA = Nothing
        Me.CdgoOper = ""
        Me.CredFisComp = Nothing
        Me.OtrTrib = Nothing
        Me.CuitEmi = 0
        Me.DenomEmi = ""

    End Sub

    ''' <summary>
    ''' Arguments are positional in field order. Many adjacent ones are Decimal, so swapping two
    ''' amounts still compiles. cuitEmi is taken as Long, matching the property.
    ''' </summary>
    Public Sub New(fecComp As Date, tipoComp As Integer, ptoVta As Integer, nroComp As Long, nroDespImp As String, cdgoDocVend As Long, nroIdVend As Long, apeyNomVend As String, impTotOper As Decimal, impTotConQNIntPNG As Decimal, impOperEx As Decimal, impPagCueValAg As Decimal, impPagCueOtrImpNac As Decimal, impPerIngBru As Decimal, impPerImpMun As Decimal, impImpInt As Decimal, cdgoMon As String, tipoCamb As Decimal, cantAliIVA As Integer, cdgoOper As String, credFisComp As Decimal, otrTrib As Decimal, cuitEmi As Long, denomEmi As String, iVACom As Decimal)
        Me.FecComp = fecComp
        Me.TipoComp = tipoComp
        Me.PtoVta = ptoVta
        Me.NroComp = nroComp
        Me.NroDespImp = nroDespImp
        Me.CdgoDocVend = cdgoDocVend
        Me.NroIdVend = nroIdVend
        Me.ApeyNomVend = apeyNomVend
        Me.ImpTotOper = impTotOper
        Me.ImpTotConQNIntPNG = impTotConQNIntPNG
        Me.ImpOperEx = impOperEx
        Me.ImpPagCueValAg = impPagCueValAg
        Me.ImpPagCueOtrImpNac = impPagCueOtrImpNac
        Me.ImpPerIngBru = impPerIngBru
        Me.ImpPerImpMun = impPerImpMun
        Me.ImpImpInt = impImpInt
        Me.CdgoMon = cdgoMon
        Me.TipoCamb = tipoCamb
        Me.CantAliIVA = cantAliIVA
        Me.CdgoOper = cdgoOper
        Me.CredFisComp = credFisComp
        Me.OtrTrib = otrTrib
        Me.CuitEmi = cuitEmi
        Me.DenomEmi = denomEmi
        Me.IVACom = iVACom
    End Sub


End Class
