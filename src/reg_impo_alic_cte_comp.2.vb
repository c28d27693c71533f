''' <summary>
''' Plain data holders with no logic or validation. The first class holds a voucher's date,
''' identifying numbers, party data, many Decimal amounts, currency and emitter fields. The second
''' holds eight values, and its first five repeat the identifying properties of the first by name
''' and type. Each class has an empty constructor that leaves numbers and dates at their defaults
''' and strings empty. Each also has a positional constructor that copies every argument into the
''' matching property. Callers then read or overwrite the public properties directly.
''' </summary>
Public Class inf_comp_vent_afip
    Public Property FecComp As Date
    Public Property TipoComp As Integer
    Public Property PtoVta As Integer
    Public Property NroComp As Long
    Public Property NroDespImp As String
    Public Property CdgoDocVend As Long
    Public Property NroIdVend As Long
    Public Property ApeyNomVend As String     ' Va solo si Cdgo de doc es igual a 80
    Public Property ImpTotOper As Decimal
    Public Property ImpTotConQNIntPNG As Decimal
    Public Property ImpOperEx As Decimal
    Public Property ImpPagCueValAg As Decimal
    Public Property ImpPagCueOtrImpNac As Decimal
    Public Property ImpPerIngBru As Decimal
    Public Property ImpPerImpMun As Decimal
    Public Property ImpImpInt As Decimal
    Public Property CdgoMon As String
    Public Property TipoCamb As Decimal
    Public Property CantAliIVA As Integer     ' Anotación para el futuro desarrollo
    Public Property CdgoOper As String        ' Anotación para el futuro desarrollo
    Public Property CredFisComp As Decimal    ' Credito Fiscal computable
    Public Property OtrTrib As Decimal        ' otros Tributos
    Public Property CuitEmi As Long           ' CUIT del emisor 
    Public Property DenomEmi As String        ' Denominación del emisor
    Public Property IVACom As Decimal

    ' Constructor por defecto
    Public Sub New()
        ' In Visual Basic, assigning Nothing to a value-type property stores its default, so dates
        ' become 1 January 0001 and numbers become zero. Only the String properties get an
        ' explicit empty string, so none of them starts as Nothing. IVACom is not assigned here
        ' and keeps its zero Decimal default.
        Me.FecComp = Nothing
        Me.TipoComp = Nothing
        Me.PtoVta = Nothing
        Me.NroComp = Nothing
        Me.NroDespImp = ""
        Me.CdgoDocVend = Nothing
        Me.NroIdVend = Nothing
        Me.ApeyNomVend = ""    ' Va solo si Cdgo de doc es igual a 80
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
        Me.CantAliIVA = Nothing     ' Anotación para el futuro desarrollo
        Me.CdgoOper = ""            ' Anotación para el futuro desarrollo
        Me.CredFisComp = Nothing    ' Credito Fiscal computable
        Me.OtrTrib = Nothing        ' otros Tributos
        Me.CuitEmi = Nothing        ' CUIT del emisor 
        Me.DenomEmi = ""            ' Denominación del emisor
    End Sub
    ''' <summary>
    ''' Arguments are matched by position only, and several Decimal and Long parameters sit next to
    ''' each other. Swapping two amounts therefore compiles without error and stores each value in
    ''' the other's property, so named arguments are safer when calling it. Because Visual Basic
    ''' ignores case, each parameter hides the property of the same name, which is why every
    ''' assignment needs Me.
    ''' </summary>
    Public Sub New(ByVal fecComp As Date, ByVal tipoComp As Integer, ByVal ptoVta As Integer, ByVal nroComp As Long, ByVal nroDespImp As String, ByVal cdgoDocVend As Long, ByVal nroIdVend As Long, ByVal apeyNomVend As String, ByVal impTotOper As Decimal, ByVal impTotConQNIntPNG As Decimal, ByVal impOperEx As Decimal, ByVal impPagCueValAg As Decimal, ByVal impPagCueOtrImpNac As Decimal, ByVal impPerIngBru As Decimal, ByVal impPerImpMun As Decimal, ByVal impImpInt As Decimal, ByVal cdgoMon As String, ByVal tipoCamb As Decimal, ByVal cantAliIVA As Integer, ByVal cdgoOper As String, ByVal credFisComp As Decimal, ByVal otrTrib As Decimal, ByVal cuitEmi As Long, ByVal denomEmi As String, ByVal iVACom As Decimal)
        Me.FecComp = fecComp
        Me.TipoComp = tipoComp
        Me.PtoVta = ptoVta
        Me.NroComp = nroComp
        Me.NroDespImp = nroDespImp
        Me.CdgoDocVend = cdgoDocVend
        Me.NroIdVend = nroIdVend
        Me.ApeyNomVend = apeyNomVend    ' Va solo si Cdgo de doc es igual a 80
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
        Me.CantAliIVA = cantAliIVA       ' Anotación para el futuro desarrollo
        Me.CdgoOper = cdgoOper           ' Anotación para el futuro desarrollo
        Me.CredFisComp = credFisComp    ' Credito Fiscal computable
        Me.OtrTrib = otrTrib             ' otros Tributos
        Me.CuitEmi = cuitEmi               ' CUIT del emisor 
        Me.DenomEmi = denomEmi         ' Denominación del emisor
        Me.IVACom = iVACom
    End Sub
End Class

''' <summary>
''' Its TipoComp, PtoVta, NroComp, CdgoDocVend and NroIdVend properties share names and types with
''' those of inf_comp_vent_afip. A row of this class can therefore be related to a voucher row by
''' comparing those five values.
''' </summary>
Public Class reg_impo_alic_cte_comp
    Public Property TipoComp As Integer
    Public Property PtoVta As Integer
    Public Property NroComp As Long
    Public Property CdgoDocVend As Long
    Public Property NroIdVend As Long
    Public Property ImpNetGra As Decimal
    Public Property AliIva As Integer
    Public Property ImpLiq As Decimal

    ''' <summary>
    ''' As in the other class, Nothing leaves all eight properties at zero.
    ''' </summary>
    Public Sub New()
        Me.TipoComp = Nothing
        Me.PtoVta = Nothing
        Me.NroComp = Nothing
        Me.CdgoDocVend = Nothing
        Me.NroIdVend = Nothing
        Me.ImpNetGra = Nothing
        Me.AliIva = Nothing
        Me.ImpLiq = Nothing
    End Sub

    ''' <summary>
    ''' Parameters carry the same names as the properties, so without Me. a line such as TipoComp =
    ''' TipoComp would assign the parameter to itself and leave the property at zero. Values are
    ''' taken by position: New reg_impo_alic_cte_comp(1, 2, 345, 80, 20123456789, 100D, 5, 21D) sets
    ''' TipoComp 1, PtoVta 2, NroComp 345, CdgoDocVend 80, NroIdVend 20123456789, ImpNetGra 100,
    ''' AliIva 5 and ImpLiq 21.
    ''' </summary>
    Public Sub New(ByVal TipoComp As Integer, ByVal PtoVta As Integer, ByVal NroComp As Long, ByVal CdgoDdocVend As Long, ByVal NroIdVend As Long, ByVal ImpNetGra As Decimal, ByVal AliIva As Integer, ByVal ImpLiq As Decimal)
        Me.TipoComp = TipoComp
        Me.PtoVta = PtoVta
        Me.NroComp = NroComp
        Me.CdgoDocVend = CdgoDdocVend
        Me.NroIdVend = NroIdVend
        Me.ImpNetGra = ImpNetGra
        Me.AliIva = AliIva
        Me.ImpLiq = ImpLiq
    End Sub
End Class
