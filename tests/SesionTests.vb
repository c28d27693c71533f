Imports System.Windows.Forms

''' <summary>Form1's Conectar and Desconectar, and its id checks.</summary>
Public Class SesionTests
    Implements IClassFixture(Of BaseDatos)

    ''' <summary>
    ''' xUnit builds the BaseDatos fixture once for the whole class and passes it here; the tests
    ''' never keep it and reach the database only through BaseDatos.Nombre.
    ''' </summary>
    Public Sub New(bd As BaseDatos)
    End Sub

    ' Form1 run as its user runs it: fields typed, buttons pressed, message boxes answered.
    Private Shared Function Ctl(f As Form, nombre As String) As Control
        ' Searching all children finds controls nested inside group boxes; a name with no match
        ' makes the index (0) throw, which fails the test.
        Return f.Controls.Find(nombre, True)(0)
    End Function

    Private Shared Function Abrir() As modCompras.Form1
        Dim f As New modCompras.Form1
        f.Show()
        For Each par In {"txtHost=127.0.0.1", "txtDb=" & BaseDatos.Nombre, "txtUser=modcompras", "txtPass=modcompras", "txtSucId=3", "txtUsuId=1"}
            ' Each pair is split at "=" into control name and text, so no value here may itself
            ' contain "=".
            Ctl(f, par.Split("="c)(0)).Text = par.Split("="c)(1)
        Next
        Return f
    End Function

    ''' <summary>Presses the button and returns the texts of the message boxes it showed (each one closed).</summary>
    Private Shared Function Pulsar(f As Form, boton As String) As List(Of String)
        Return Mensajes(AddressOf DirectCast(Ctl(f, boton), Button).PerformClick)
    End Function

    <Fact>
    Public Sub Form1_ConectarHabilitaAcciones_DesconectarCierraLaConexion()
        Using f = Abrir()
            Assert.Empty(Pulsar(f, "btnConectar"))
            Assert.True(Ctl(f, "gbxAcciones").Enabled)
            Assert.False(Ctl(f, "btnConectar").Enabled)
            Assert.Equal("Empresa Demo", ClsVariablesSesion.Instancia.Empresa.nombre)
            ' The password is saved protected, and the next Form1 shows it again.
            Dim ajustes = GetType(modCompras.Form1).Assembly.GetType("modCompras.My.MySettings").GetProperty("Default").GetValue(Nothing)
            ' The stored pass must differ from the typed "modcompras", while the new Form1 below
            ' must still show it as typed.
            Assert.NotEqual("modcompras", CStr(ajustes.GetType.GetProperty("pass").GetValue(ajustes)))
            Using otro As New modCompras.Form1
                Assert.Equal("modcompras", Ctl(otro, "txtPass").Text)
            End Using
            ' The connection is taken before Desconectar so that the closed state is checked on
            ' the very object that was open.
            Dim conn = ClsVariablesSesion.Instancia.getConn
            Pulsar(f, "btnDesconectar")
            Assert.Equal(Data.ConnectionState.Closed, conn.State)
            Assert.False(Ctl(f, "gbxAcciones").Enabled)
            Assert.True(Ctl(f, "btnConectar").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Form1_ConectarConIdNoNumericoOClaveErronea_AvisaYNoHabilita()
        Try
            ' Each bad value goes into a fresh form whose other fields are all valid, so each case
            ' fails for that one field only.
            For Each malo In {"txtSucId=abc", "txtUsuId=x", "txtPass=otra"}
                Using f = Abrir()
                    Ctl(f, malo.Split("="c)(0)).Text = malo.Split("="c)(1)
                    Dim msg = Assert.Single(Pulsar(f, "btnConectar"))
                    Assert.StartsWith("No se pudo abrir la conexion", msg)
                    Assert.False(Ctl(f, "gbxAcciones").Enabled)
                    Assert.True(Ctl(f, "btnConectar").Enabled)
                End Using
            Next
        Finally
            ' DbPass is restored whatever happens, since the wrong-password case may leave the
            ' shared value at "otra" and break later connections.
            ClsVariablesSesion.DbPass = "modcompras"
        End Try
    End Sub

    <Fact>
    Public Sub Form1_RemitoProveedor_IdVacioCeroOInexistente_Avisa()
        Using f = Abrir()
            Pulsar(f, "btnConectar")
            ' Only "777" expects the not-found text; "", "0" and "99999999999" (beyond Int32's
            ' 2147483647) all expect the prompt to enter an id.
            For Each caso In {"", "0", "777", "99999999999"}
                Ctl(f, "txtId").Text = caso
                ' "0" is tried on the ingreso button and the rest on the egreso one, so both
                ' buttons are checked for the same prompt.
                Dim msg = Assert.Single(Pulsar(f, If(caso = "0", "btnRemExIngProv", "btnRemExEgrProv")))
                Assert.Equal(If(caso = "777", "No se encontro el proveedor de id=777", "Ingrese un ID de Proveedor en el textbox de la pantalla."), msg)
            Next
        End Using
    End Sub

End Class
