''' <summary>An entry of the access log: which screen (or authorisation) a user opened, and when.</summary>
Public Class log_acceso
    Inherits EntidadBase

    Public Property id As Integer
    Public Property tipo As String
    Public Property formulario As String
    Public Property parametro As String
    Public Property usuario_id As Integer
    Public Property sucursal_id As Integer
    Public Property fechahora As Date

    ''' <summary>Records that the session's user opened <paramref name="formulario"/> (its name), with the kind of access and a parameter.</summary>
    Public Sub LoguearFormularioAutorizacionParametro(tipo As String, formulario As Object, parametro As String)
        Me.id = 0
        Me.tipo = tipo
        Me.formulario = If(formulario Is Nothing, "", If(TypeOf formulario Is String, CStr(formulario), CStr(formulario.Name)))
        Me.parametro = parametro
        Me.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
        Me.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
        Me.fechahora = ClsMain.FechaHora
        Insert(Nothing, Nothing)
    End Sub

End Class
