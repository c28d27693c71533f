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

''' <summary>The screen tests' way through the dialogs that a click opens.</summary>
Public Module Dialogos
    ''' <summary>Runs the action, handing each modal form it opens (message boxes too) to the handler, which closes it.</summary>
    Public Sub ConDialogos(accion As Action, manejador As Action(Of Windows.Forms.Form))
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToList
                                   manejador(d)
                               Next
                           End Sub
        t.Start()
        accion()
        t.Stop()
    End Sub

    ''' <summary>The text of a message box.</summary>
    Public Function Texto(m As Windows.Forms.Form) As String
        Dim c = m.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(c Is Nothing, m.Text, CStr(c.GetValue(m)))
    End Function

    ''' <summary>Runs the action and returns the texts of the message boxes it showed (each one closed).</summary>
    Public Function Mensajes(accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        ConDialogos(accion, Sub(m)
                                If m.GetType.Name.Contains("MessageBox") Then textos.Add(Texto(m)) : m.Close()
                            End Sub)
        Return textos
    End Function
End Module
