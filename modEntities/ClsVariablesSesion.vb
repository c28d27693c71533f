''' <summary>
''' The session of the program: where the database is, the branch, user and company that are
''' working, and the connection and transaction that a job shares.
''' </summary>
Public Class ClsVariablesSesion

    Public Shared DbDomain As String
    Public Shared Db As String
    Public Shared DbUser As String
    Public Shared DbPass As String

    Private Shared _instancia As ClsVariablesSesion
    Public Shared Property Instancia As ClsVariablesSesion
        Get
            If _instancia Is Nothing Then _instancia = New ClsVariablesSesion
            Return _instancia
        End Get
        Set(value As ClsVariablesSesion)
            _instancia = value
        End Set
    End Property

    Public Property Sucursal As New sucursal
    Public Property Usuario As New usuario
    Public Property Empresa As New empresa

    ''' <summary>The system's configuration as the session reads it.</summary>
    Public Property cfg As New cfg_Configuracion

    Private _conn As MySqlConnection
    Private _cs As String
    Private _trn As MySqlTransaction

    Private Shared Function CadenaConexion() As String
        Dim cs As New MySqlConnectionStringBuilder
        cs.Server = DbDomain
        cs.Database = Db
        cs.UserID = DbUser
        cs.Password = DbPass
        cs.ConvertZeroDateTime = True
        cs.AllowUserVariables = True
        cs.SslMode = MySqlSslMode.Disabled
        cs.CharacterSet = "utf8mb4"
        Return cs.ConnectionString
    End Function

    ''' <summary>The shared connection, opened on the session's settings.</summary>
    Public Function getConn() As MySqlConnection
        Dim cs = CadenaConexion()
        If _conn Is Nothing OrElse _cs <> cs Then
            If _conn IsNot Nothing Then _conn.Dispose()
            _conn = New MySqlConnection(cs)
            _cs = cs
        End If
        If _conn.State <> ConnectionState.Open Then
            _trn = Nothing
            _conn.Open()
        End If
        Return _conn
    End Function

    ''' <summary>The transaction under way on the shared connection, Nothing when none is.</summary>
    Public Function getTrn() As MySqlTransaction
        If _trn IsNot Nothing AndAlso _trn.Connection Is Nothing Then _trn = Nothing
        Return _trn
    End Function

    Public Function IniciarTrn() As MySqlTransaction
        _trn = getConn.BeginTransaction()
        Return _trn
    End Function

    Public Function FechaHora() As Date
        Return ClsMain.FechaHora
    End Function

    Public Function FechaHoy() As Date
        Return ClsMain.FechaHoy
    End Function

End Class
