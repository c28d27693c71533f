''' <summary>An expense voucher (a supplier's invoice registered as an expense), with its lines.</summary>
Public Class gasto
    Inherits EntidadBase

    Public Property id As Integer
    Public Property tipo As String
    Public Property comprobante As String
    Public Property fecha As Date
    Public Property vencimiento As Date
    Public Property descripcion As String
    Public Property entidad_id As Integer
    Public Property sucursal_id As Integer
    Public Property proceso_id As Integer

    Private _lst_GastoLinea As List(Of gasto_linea)
    Public Property lst_GastoLinea As List(Of gasto_linea)
        Get
            ' Lines come from Adic.Hijos with the cached list, the key column gasto_id and this
            ' expense's id. Assigning a list replaces that cache.
            Return Adic.Hijos(_lst_GastoLinea, "gasto_id", id)
        End Get
        Set(value As List(Of gasto_linea))
            _lst_GastoLinea = value
        End Set
    End Property

    ''' <summary>Total of the expense: the sum of its lines.</summary>
    Public ReadOnly Property v_Total As Decimal
        Get
            ' Sums the importe of every line as stored, without adding iva, e.g. lines of 100 and
            ' 50 give 150. An empty list gives 0.
            Return lst_GastoLinea.Sum(Function(l) l.importe)
        End Get
    End Property

    ''' <summary>Whether a supplier payment covers the expense's process.</summary>
    Public ReadOnly Property vPagadoProv As Boolean
        Get
            ' A zero or negative proceso_id means there is no process, so it answers False without
            ' querying.
            If proceso_id <= 0 Then Return False
            ' Only existence matters: any result other than Nothing counts as paid.
            Return Escalar("SELECT 1 FROM pago_prov_proceso WHERE proceso_id = @p LIMIT 1", Nothing, Nothing, "@p", proceso_id) IsNot Nothing
        End Get
    End Property

    Public Shared Function FillListByProcesoIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of gasto)
        Dim pars As New List(Of Object)
        ' Arguments are evaluated left to right, so EnIds runs with pars before pars.ToArray is
        ' taken. Whatever EnIds adds to pars therefore reaches Listar as parameters, and rows come
        ' back ordered by id.
        Return Listar(Of gasto)("SELECT * FROM gasto WHERE proceso_id " & EnIds(ids, pars) & " ORDER BY id", conn, pars.ToArray)
    End Function

End Class
