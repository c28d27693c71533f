''' <summary>Job 1 (Conectar): the session loads branch, user and company from the database.</summary>
Public Class SesionTests
    Implements IClassFixture(Of BaseDatos)

    Public Sub New(bd As BaseDatos)
    End Sub

    <Fact>
    Public Sub Conectar_CargaSucursalUsuarioYEmpresa()
        With ClsVariablesSesion.Instancia
            .Sucursal.FillBysucursal(3, .getConn)
            .Usuario.FillByUsuario(1, .getConn)
            .Empresa.FillByempresa(.Sucursal.empresa_id, .getConn)
            Assert.Equal("Casa Central", .Sucursal.nombre)
            Assert.Equal("Ana", .Usuario.nombre)
            Assert.Equal(1, .Empresa.id)
            Assert.Equal("Empresa Demo", .Empresa.nombre)
        End With
    End Sub

    <Fact>
    Public Sub Conectar_ConClaveErronea_Falla()
        Dim clave = ClsVariablesSesion.DbPass
        Try
            ClsVariablesSesion.DbPass = "otra"
            Assert.ThrowsAny(Of Exception)(Function() ClsVariablesSesion.Instancia.getConn)
        Finally
            ClsVariablesSesion.DbPass = clave
        End Try
    End Sub

End Class
