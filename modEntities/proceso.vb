''' <summary>A business operation (invoice, payment order, voiding...) that groups its journal entries and movements.</summary>
Public Class proceso
    Inherits EntidadBase

    ''' <summary>
    ''' Holds one business operation's row and reaches its related rows (journal entries, cash note
    ''' movements, supplier payment links, expenses, and a single invoice or expense) through
    ''' Navegacion, matching each row's proceso_id column to this id. The typed constructor fills
    ''' the type, document text, dates, and the branch and user taken from the session. vBalanceado
    ''' and comprobante_factura_id are derived from those related rows. Each setter only stores the
    ''' given list or row in its backing field.
    ''' </summary>
    Public Property id As Integer
    Public Property tipo As String = ""
    Public Property comprobante As String = ""
    Public Property fechahora As Date
    Public Property fecha_operacion As Date
    Public Property observacion As String = ""
    Public Property caja_operacion_id As Integer
    Public Property sucursal_id As Integer
    Public Property usuario_id As Integer
    ''' <summary>The process this one derives from (0: none).</summary>
    Public Property proceso_id As Integer

    ''' <summary>
    ''' Leaves every field at its default, so ids stay 0 and no session branch or user is applied.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>A new process of the type; a date left out (Nothing) takes the server's now.</summary>
    Public Sub New(tipo As String, Optional comprobante As String = "", Optional fechahora As Date = Nothing, Optional observacion As String = "")
        Me.tipo = tipo
        ' Turns a Nothing argument into "", keeping the property non-null like its "" default.
        Me.comprobante = If(comprobante, "")
        ' An omitted date arrives as the Date default, which equals Nothing here, so
        ' ClsMain.FechaHora is used; fecha_operacion then starts equal to fechahora.
        Me.fechahora = If(fechahora = Nothing, ClsMain.FechaHora, fechahora)
        Me.fecha_operacion = Me.fechahora
        Me.observacion = If(observacion, "")
        ' With no branch or user in the session, sucursal_id and usuario_id stay 0.
        If ClsVariablesSesion.Instancia.Sucursal IsNot Nothing Then sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
        If ClsVariablesSesion.Instancia.Usuario IsNot Nothing Then usuario_id = ClsVariablesSesion.Instancia.Usuario.id
    End Sub

    Public Function FillByproceso(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

    ''' <summary>Updates the row, its dates (fechahora, fecha_operacion) included.</summary>
    Public Sub UpdateConFecha(conn As MySqlConnection, trn As MySqlTransaction)
        Update(conn, trn)
    End Sub

    Public Shared Function FillListByProcesoIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of proceso)
        ' Returns an empty list without querying, because an empty IN () is not valid SQL.
        If ids Is Nothing OrElse ids.Count = 0 Then Return New List(Of proceso)
        Dim pars As New List(Of Object)
        ' libro_diario.ListaParametros returns the placeholder names for the IN list and fills
        ' pars, which Listar receives as an array.
        Return Listar(Of proceso)("SELECT * FROM proceso WHERE id IN (" & libro_diario.ListaParametros("@p", ids, pars) & ")", conn, pars.ToArray)
    End Function

    ''' <summary>The invoice registered with this process (the first of its factura rows).</summary>
    Public ReadOnly Property comprobante_factura_id As Integer
        Get
            ' Reads the id of the row returned by the Factura property below.
            Return Factura.id
        End Get
    End Property

    ''' <summary>Its entries balance: debe and haber add up the same (to the cent).</summary>
    Public ReadOnly Property vBalanceado As Boolean
        Get
            ' Rounds the difference to cents. For example, debe 100.004 and haber 100.00 give
            ' 0.004, which rounds to 0 and counts as balanced, while 0.006 rounds to 0.01 and does
            ' not. With no entries both sums are 0, so the result is True.
            Return Math.Round(lst_libro_diario.Sum(Function(l) l.debe) - lst_libro_diario.Sum(Function(l) l.haber), 2) = 0
        End Get
    End Property

    Private _lst_libro_diario As List(Of libro_diario)
    Public Property lst_libro_diario As List(Of libro_diario)
        Get
            Return Navegacion.Hijos(_lst_libro_diario, "proceso_id", id)
        End Get
        Set(value As List(Of libro_diario))
            _lst_libro_diario = value
        End Set
    End Property

    ''' <summary>
    ''' An alias of lst_libro_diario: both the getter and setter go through it, so the two names
    ''' share one backing field.
    ''' </summary>
    Public Property lstLibroDiario As List(Of libro_diario)
        Get
            Return lst_libro_diario
        End Get
        Set(value As List(Of libro_diario))
            lst_libro_diario = value
        End Set
    End Property

    Private _lstBilleteMovimiento As List(Of billete_movimiento)
    Public Property lstBilleteMovimiento As List(Of billete_movimiento)
        Get
            Return Navegacion.Hijos(_lstBilleteMovimiento, "proceso_id", id)
        End Get
        Set(value As List(Of billete_movimiento))
            _lstBilleteMovimiento = value
        End Set
    End Property

    Private _lstPagoProvProceso As List(Of pago_prov_proceso)
    Public Property lstPagoProvProceso As List(Of pago_prov_proceso)
        Get
            Return Navegacion.Hijos(_lstPagoProvProceso, "proceso_id", id)
        End Get
        Set(value As List(Of pago_prov_proceso))
            _lstPagoProvProceso = value
        End Set
    End Property

    Private _lstGasto As List(Of gasto)
    Public Property lstGasto As List(Of gasto)
        Get
            Return Navegacion.Hijos(_lstGasto, "proceso_id", id)
        End Get
        Set(value As List(Of gasto))
            _lstGasto = value
        End Set
    End Property

    Private _Factura As factura
    Public Property Factura As factura
        Get
            ' Navegacion.UnoPor looks up a single factura whose proceso_id equals this id and uses
            ' _Factura as its backing field.
            Return Navegacion.UnoPor(_Factura, "proceso_id", id)
        End Get
        Set(value As factura)
            _Factura = value
        End Set
    End Property

    Private _Gasto As gasto
    Public Property Gasto As gasto
        Get
            Return Navegacion.UnoPor(_Gasto, "proceso_id", id)
        End Get
        Set(value As gasto)
            _Gasto = value
        End Set
    End Property

End Class
