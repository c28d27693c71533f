''' <summary>The card detail of a supplier payment made with a company card: instalments and discount.</summary>
Public Class pago_prov_tarjeta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property pago_prov_id As Integer
    Public Property tarjeta_plastico_id As Integer
    Public Property nro_cupon As String = ""
    Public Property vencimiento As Date
    Public Property cuotas As Integer
    ''' <summary>IMPORTE or PORCENTAJE.</summary>
    Public Property descuento_tipo As String = ""
    Public Property descuento As Decimal
    ''' <summary>Cap of the discount (0: none).</summary>
    Public Property tope As Decimal
    ''' <summary>The promotion service whose account takes the discount.</summary>
    Public Property servicio_id As Integer

#Region "Calculos"
    ''' <summary>The discount: a fixed amount or a percentage of the amount, never over the cap when there is one.</summary>
    Public Shared Function CalcularImporteDescuento(importe As Decimal, tipo As String, descuento As Decimal, tope As Decimal) As Decimal
        Dim d As Decimal = If(If(tipo, "").ToUpper = "PORCENTAJE", Math.Round(importe * descuento / 100, 2), descuento)
        If tope > 0 AndAlso d > tope Then d = tope
        Return d
    End Function

    Public Shared Function CalcularTotal(importe As Decimal, descuento As Decimal) As Decimal
        Return importe - descuento
    End Function

    ''' <summary>A regular instalment: the amount split evenly, without the discount.</summary>
    Public Shared Function CalcularCuota(importe As Decimal, cuotas As Integer) As Decimal
        If cuotas <= 0 Then Return importe
        Return Math.Round(importe / cuotas, 2)
    End Function

    ''' <summary>The first instalment takes the whole discount.</summary>
    Public Shared Function CalcularPrimeraCuota(importe As Decimal, cuotas As Integer, descuento As Decimal) As Decimal
        Return CalcularCuota(importe, cuotas) - descuento
    End Function

    ''' <summary>
    ''' The card's first due date for a purchase on the date: its due day of the next month when
    ''' bought up to the closing day, of the month after otherwise.
    ''' </summary>
    Public Shared Function CalcularPrimerVencimiento(tarjeta As tarjeta_plastico, fecha As Date) As Date
        If tarjeta Is Nothing OrElse tarjeta.dia_vencimiento <= 0 Then Return fecha
        Dim meses = If(tarjeta.dia_cierre > 0 AndAlso fecha.Day > tarjeta.dia_cierre, 2, 1)
        Dim m = New Date(fecha.Year, fecha.Month, 1).AddMonths(meses)
        Return New Date(m.Year, m.Month, Math.Min(tarjeta.dia_vencimiento, Date.DaysInMonth(m.Year, m.Month)))
    End Function

    Private ReadOnly Property ImportePago As Decimal
        Get
            Return PagoProv.importe
        End Get
    End Property

    Public ReadOnly Property vImporteDescuento As Decimal
        Get
            Return CalcularImporteDescuento(ImportePago, descuento_tipo, descuento, tope)
        End Get
    End Property

    Public ReadOnly Property vImporteCuota As Decimal
        Get
            Return CalcularCuota(ImportePago, cuotas)
        End Get
    End Property

    Public ReadOnly Property vImportePrimeraCuota As Decimal
        Get
            Return CalcularPrimeraCuota(ImportePago, cuotas, vImporteDescuento)
        End Get
    End Property
#End Region

#Region "Navegacion"
    Private _PagoProv As pago_prov
    Private _PagoProv_k As Integer
    Public Property PagoProv As pago_prov
        Get
            Return Navegacion.Uno(_PagoProv, _PagoProv_k, pago_prov_id)
        End Get
        Set(value As pago_prov)
            _PagoProv = value : _PagoProv_k = -1
        End Set
    End Property

    Private _TarjetaPlastico As tarjeta_plastico
    Private _TarjetaPlastico_k As Integer
    Public Property TarjetaPlastico As tarjeta_plastico
        Get
            Return Navegacion.Uno(_TarjetaPlastico, _TarjetaPlastico_k, tarjeta_plastico_id)
        End Get
        Set(value As tarjeta_plastico)
            _TarjetaPlastico = value : _TarjetaPlastico_k = -1
        End Set
    End Property

    Private _Servicio As servicio
    Private _Servicio_k As Integer
    Public Property Servicio As servicio
        Get
            Return Navegacion.Uno(_Servicio, _Servicio_k, servicio_id)
        End Get
        Set(value As servicio)
            _Servicio = value : _Servicio_k = -1
        End Set
    End Property
#End Region

    Public Shared Function FillListByPagoProvIds(pago_prov_ids As List(Of Integer), conn As MySqlConnection) As List(Of pago_prov_tarjeta)
        If pago_prov_ids Is Nothing OrElse pago_prov_ids.Count = 0 Then Return New List(Of pago_prov_tarjeta)
        Dim pars As New List(Of Object)
        Return Listar(Of pago_prov_tarjeta)("SELECT * FROM pago_prov_tarjeta WHERE pago_prov_id IN (" & libro_diario.ListaParametros("@p", pago_prov_ids, pars) & ")", conn, pars.ToArray)
    End Function

End Class
