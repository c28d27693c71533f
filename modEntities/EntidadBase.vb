Imports System.Reflection

''' <summary>Marks a property of an entity that is not a column of its table.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class NoColumnaAttribute
    Inherits Attribute
End Class

''' <summary>
''' Base of every entity: one class per table, named as the table, its writable properties of
''' plain types named as the columns. Reads rows into entities and writes them back.
''' </summary>
Public MustInherit Class EntidadBase

    ''' <summary>"D" marks a row to delete; other values are the caller's.</summary>
    <NoColumna>
    Public Property EstadoFila As String = ""

    ''' <summary>
    ''' Column lists cached per entity type, filled on first request by Columnas and shared by every
    ''' instance; Columnas takes the lock on this dictionary, so concurrent first calls build each
    ''' list only once.
    ''' </summary>
    Private Shared ReadOnly _columnas As New Dictionary(Of Type, List(Of PropertyInfo))

    ''' <summary>
    ''' Columns of t are its public instance properties that can be read and written, take no index,
    ''' have a simple type and lack NoColumna. Each type's list is built once and that same List
    ''' instance is returned afterwards, so callers must not modify it.
    ''' </summary>
    Public Shared Function Columnas(t As Type) As List(Of PropertyInfo)
        SyncLock _columnas
            If Not _columnas.ContainsKey(t) Then
                _columnas(t) = t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
                    Function(p) p.CanWrite AndAlso p.CanRead AndAlso p.GetIndexParameters.Length = 0 AndAlso
                        EsSimple(p.PropertyType) AndAlso p.GetCustomAttribute(Of NoColumnaAttribute)() Is Nothing).ToList
            End If
            Return _columnas(t)
        End SyncLock
    End Function

    ''' <summary>
    ''' Simple types are primitives (Integer, Boolean, Double...), String, Decimal, Date and Byte().
    ''' Entity-typed navigation properties such as banco_sucursal.Banco fail this test and are never
    ''' treated as columns.
    ''' </summary>
    Private Shared Function EsSimple(t As Type) As Boolean
        ' Unwraps Nullable(Of T), so a Nullable(Of Date) property such as
        ' caracteristica.fecha_baja counts as a column.
        t = If(Nullable.GetUnderlyingType(t), t)
        Return t.IsPrimitive OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(Date) OrElse t Is GetType(Byte())
    End Function

    ''' <summary>
    ''' Defaults to the class name, so class banco maps to table banco; override when the table name
    ''' differs.
    ''' </summary>
    Protected Overridable ReadOnly Property Tabla As String
        Get
            Return Me.GetType.Name
        End Get
    End Property

    ''' <summary>The primary key's column.</summary>
    Protected Overridable ReadOnly Property ColumnaId As String
        Get
            ' Key column used by Cargar, Update, Delete and the id logic; override for tables
            ' keyed otherwise.
            Return "id"
        End Get
    End Property

    ''' <summary>
    ''' The key property is matched to ColumnaId ignoring case; Nothing when the type has no such
    ''' column.
    ''' </summary>
    Private Function PropiedadId() As PropertyInfo
        Return Columnas(Me.GetType).Find(Function(p) p.Name.Equals(ColumnaId, StringComparison.OrdinalIgnoreCase))
    End Function

    <NoColumna>
    Protected Property ValorId As Integer
        Get
            Dim p = PropiedadId()
            ' With no key property, or a Nothing value, the id reads as 0, which makes
            ' InsertUpdate choose Insert.
            Return If(p Is Nothing OrElse p.GetValue(Me) Is Nothing, 0, CInt(p.GetValue(Me)))
        End Get
        Set(value As Integer)
            Dim p = PropiedadId()
            ' Converts to the key's underlying type, so a Long or Nullable(Of Integer) key can
            ' take the value; requires the type to have a key property.
            p.SetValue(Me, Convert.ChangeType(value, If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)))
        End Set
    End Property

    ''' <summary>Copies a row's columns into the properties named as them.</summary>
    Public Sub CargarFila(fila As DataRow)
        Dim props = Columnas(Me.GetType)
        For Each col As DataColumn In fila.Table.Columns
            ' Names are matched ignoring case; row columns with no property, such as extra columns
            ' from a join, are skipped, and properties with no column keep their values.
            Dim p = props.Find(Function(x) x.Name.Equals(col.ColumnName, StringComparison.OrdinalIgnoreCase))
            If p IsNot Nothing Then p.SetValue(Me, Convertir(fila(col), p.PropertyType))
        Next
    End Sub

    ''' <summary>
    ''' DBNull or Nothing gives the default of a non-nullable value type (0, False, Date.MinValue)
    ''' and Nothing otherwise, so a NULL string column sets the property to Nothing, not to its ""
    ''' initializer.
    ''' </summary>
    Private Shared Function Convertir(valor As Object, t As Type) As Object
        Dim baseT = If(Nullable.GetUnderlyingType(t), t)
        If valor Is Nothing OrElse IsDBNull(valor) Then
            If t.IsValueType AndAlso Nullable.GetUnderlyingType(t) Is Nothing Then Return Activator.CreateInstance(t)
            Return Nothing
        End If
        ' A MySqlDateTime that is not a valid .NET date, such as a zero date, becomes
        ' Date.MinValue, which Parametros writes back as NULL.
        If TypeOf valor Is MySql.Data.Types.MySqlDateTime Then
            Dim md = CType(valor, MySql.Data.Types.MySqlDateTime)
            valor = If(md.IsValidDateTime, md.GetDateTime, Date.MinValue)
        End If
        ' Text flags: "1", "TRUE" or "S" in any case give True, anything else False; "true" gives
        ' True, "N" gives False.
        If baseT Is GetType(Boolean) AndAlso TypeOf valor Is String Then Return CStr(valor) = "1" OrElse CStr(valor).ToUpper = "TRUE" OrElse CStr(valor).ToUpper = "S"
        ' Values already of the target type pass through; others go through Convert.ChangeType,
        ' e.g. a Long count into an Integer property.
        If baseT.IsInstanceOfType(valor) Then Return valor
        Return Convert.ChangeType(valor, baseT)
    End Function

    ''' <summary>Runs a query and returns its rows.</summary>
    Public Shared Function Consultar(sql As String, conn As MySqlConnection, trn As MySqlTransaction, ParamArray parametros() As Object) As DataTable
        ' Abrir supplies and opens the connection; the Using disposes only the command, so the
        ' connection stays open.
        Using cmd As New MySqlCommand(sql, Abrir(conn))
            cmd.Transaction = Transaccion(conn, trn)
            ' Parameters arrive as flat name/value pairs: ("@id", 5, "@n", "x") gives two; with an
            ' odd count the last name is dropped, since the loop stops at Length - 2, and a
            ' Nothing value is sent as DBNull.
            For i = 0 To parametros.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(parametros(i)), If(parametros(i + 1), DBNull.Value))
            Next
            Dim dt As New DataTable
            Using da As New MySqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Using
    End Function

    ''' <summary>Runs a statement that returns no rows; gives the rows it touched.</summary>
    Public Shared Function Ejecutar(sql As String, conn As MySqlConnection, trn As MySqlTransaction, ParamArray parametros() As Object) As Integer
        Using cmd As New MySqlCommand(sql, Abrir(conn))
            cmd.Transaction = Transaccion(conn, trn)
            For i = 0 To parametros.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(parametros(i)), If(parametros(i + 1), DBNull.Value))
            Next
            ' Returns the affected-row count the provider reports.
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Shared Function Escalar(sql As String, conn As MySqlConnection, trn As MySqlTransaction, ParamArray parametros() As Object) As Object
        Dim dt = Consultar(sql, conn, trn, parametros)
        ' First column of the first row, or Nothing when there are no rows or the value is NULL;
        ' Insert reads LAST_INSERT_ID through it.
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return Nothing
        Return dt.Rows(0)(0)
    End Function

    Private Shared Function Abrir(conn As MySqlConnection) As MySqlConnection
        ' A Nothing connection is replaced by ClsVariablesSesion.Instancia.getConn; the caller's
        ' variable is not changed.
        If conn Is Nothing Then conn = ClsVariablesSesion.Instancia.getConn
        If conn.State <> ConnectionState.Open Then conn.Open()
        Return conn
    End Function

    ''' <summary>The given transaction, or the session's when it runs on the same connection.</summary>
    Private Shared Function Transaccion(conn As MySqlConnection, trn As MySqlTransaction) As MySqlTransaction
        ' An explicit transaction is used while it still has a connection.
        If trn IsNot Nothing AndAlso trn.Connection IsNot Nothing Then Return trn
        Dim s = ClsVariablesSesion.Instancia.getTrn
        ' Otherwise the session transaction applies when it is on conn, or when conn is Nothing,
        ' because Consultar and Ejecutar pass the caller's original Nothing here while the command
        ' runs on the session connection.
        If s IsNot Nothing AndAlso (conn Is Nothing OrElse s.Connection Is conn) Then Return s
        Return Nothing
    End Function

    ''' <summary>Rows of the query as entities of type T.</summary>
    Public Shared Function Listar(Of T As {EntidadBase, New})(sql As String, conn As MySqlConnection, ParamArray parametros() As Object) As List(Of T)
        ' No explicit transaction, but Transaccion may still attach the session's.
        Return ListarTrn(Of T)(sql, conn, Nothing, parametros)
    End Function

    Public Shared Function ListarTrn(Of T As {EntidadBase, New})(sql As String, conn As MySqlConnection, trn As MySqlTransaction, ParamArray parametros() As Object) As List(Of T)
        Dim lista As New List(Of T)
        ' Each row becomes a new T filled by CargarFila; no rows give an empty list.
        For Each fila As DataRow In Consultar(sql, conn, trn, parametros).Rows
            Dim e As New T
            e.CargarFila(fila)
            lista.Add(e)
        Next
        Return lista
    End Function

    ''' <summary>Loads the row of this table with the given id; False when there is none.</summary>
    Public Function Cargar(id As Integer, conn As MySqlConnection, Optional trn As MySqlTransaction = Nothing) As Boolean
        Return CargarDonde(ColumnaId & " = @id", conn, trn, "@id", id)
    End Function

    ''' <summary>Loads the first row of this table that meets the condition.</summary>
    Public Function CargarDonde(condicion As String, conn As MySqlConnection, trn As MySqlTransaction, ParamArray parametros() As Object) As Boolean
        ' condicion is pasted into the SQL, so its values must come as parameters; LIMIT 1 without
        ' ORDER BY lets the server choose among several matches.
        Dim dt = Consultar("SELECT * FROM " & Tabla & " WHERE " & condicion & " LIMIT 1", conn, trn, parametros)
        ' With no match the entity keeps its current values.
        If dt.Rows.Count = 0 Then Return False
        CargarFila(dt.Rows(0))
        Return True
    End Function

    Public Overridable Function Insert(conn As MySqlConnection, trn As MySqlTransaction) As Integer
        ' The key column is skipped only when the id is 0, so the database assigns it; a nonzero
        ' id is inserted as given. A new banco gives INSERT INTO banco (`nombre`) VALUES
        ' (@nombre).
        Dim props = Columnas(Me.GetType).Where(Function(p) Not (p.Name.Equals(ColumnaId, StringComparison.OrdinalIgnoreCase) AndAlso ValorId = 0)).ToList
        Dim sql = "INSERT INTO " & Tabla & " (" & String.Join(", ", props.Select(Function(p) "`" & p.Name & "`")) & ") VALUES (" &
                  String.Join(", ", props.Select(Function(p) "@" & p.Name)) & ")"
        Ejecutar(sql, conn, trn, Parametros(props))
        If ValorId = 0 AndAlso PropiedadId() IsNot Nothing Then
            ' LAST_INSERT_ID is read on the same connection and transaction and stored in the key,
            ' so a later InsertUpdate updates this row.
            ValorId = CInt(Escalar("SELECT LAST_INSERT_ID()", conn, trn))
        End If
        Return ValorId
    End Function

    Public Overridable Function Update(conn As MySqlConnection, trn As MySqlTransaction) As Integer
        ' Every column but the key is written, so all stored values are replaced by the current
        ' properties.
        Dim props = Columnas(Me.GetType).Where(Function(p) Not p.Name.Equals(ColumnaId, StringComparison.OrdinalIgnoreCase)).ToList
        Dim sql = "UPDATE " & Tabla & " SET " & String.Join(", ", props.Select(Function(p) "`" & p.Name & "` = @" & p.Name)) &
                  " WHERE " & ColumnaId & " = @id__"
        Dim pars = Parametros(props).ToList
        pars.Add("@id__") : pars.Add(ValorId)
        Ejecutar(sql, conn, trn, pars.ToArray)
        Return ValorId
    End Function

    Public Overridable Function Delete(conn As MySqlConnection, trn As MySqlTransaction) As Integer
        ' Returns the affected rows (0 when no row has that id), whereas Insert and Update return
        ' the id.
        Return Ejecutar("DELETE FROM " & Tabla & " WHERE " & ColumnaId & " = @id", conn, trn, "@id", ValorId)
    End Function

    ''' <summary>Inserts a new row (id 0) or updates the existing one; returns its id.</summary>
    Public Function InsertUpdate(conn As MySqlConnection, trn As MySqlTransaction) As Integer
        ' A nonzero id whose row does not exist goes to Update and touches no rows.
        If ValorId = 0 Then Return Insert(conn, trn)
        Return Update(conn, trn)
    End Function

    ''' <summary>
    ''' Pairs "@" plus property name with its value, in the format Consultar and Ejecutar read and
    ''' matching the placeholders Insert and Update write.
    ''' </summary>
    Private Function Parametros(props As List(Of PropertyInfo)) As Object()
        Dim l As New List(Of Object)
        For Each p In props
            l.Add("@" & p.Name)
            Dim v = p.GetValue(Me)
            ' Date.MinValue, an unset Date, is stored as NULL; other dates such as 1900-01-01 are
            ' written unchanged.
            If TypeOf v Is Date AndAlso CDate(v) = Date.MinValue Then v = Nothing
            l.Add(v)
        Next
        Return l.ToArray
    End Function

End Class
