Imports System.IO
Imports MySql.Data.MySqlClient

' The tests share one session and one database: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test class that uses it gets the database modcompras_test, made anew from db/schema.sql and
''' db/demo.sql on the MariaDB of this machine, and the session pointed at it.
''' </summary>
Public Class BaseDatos

    Public Shared ReadOnly Property Raiz As String
        Get
            Dim d = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While d IsNot Nothing AndAlso Not File.Exists(Path.Combine(d.FullName, "db", "schema.sql"))
                d = d.Parent
            End While
            Return d.FullName
        End Get
    End Property

    Public Shared ReadOnly Property Nombre As String
        Get
            Return If(Environment.GetEnvironmentVariable("MODCOMPRAS_TEST_DB"), "modcompras_test")
        End Get
    End Property

    Public Sub New()
        Using conn As New MySqlConnection("server=127.0.0.1;uid=modcompras;pwd=modcompras;SslMode=Disabled;AllowUserVariables=True")
            conn.Open()
            Dim s As New MySqlScript(conn, "DROP DATABASE IF EXISTS " & Nombre & "; CREATE DATABASE " & Nombre & " CHARACTER SET utf8mb4; USE " & Nombre & ";" & vbLf &
                                     File.ReadAllText(Path.Combine(Raiz, "db", "schema.sql")) & vbLf &
                                     File.ReadAllText(Path.Combine(Raiz, "db", "demo.sql")))
            s.Execute()
        End Using
        ClsVariablesSesion.DbDomain = "127.0.0.1"
        ClsVariablesSesion.Db = Nombre
        ClsVariablesSesion.DbUser = "modcompras"
        ClsVariablesSesion.DbPass = "modcompras"
    End Sub

End Class
