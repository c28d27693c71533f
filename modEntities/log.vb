''' <summary>An entry of the audit log: what was done (accion) to which row, by whom and when.</summary>
Public Class log
    Inherits EntidadBase

    Public Property id As Integer
    Public Property accion As String
    Public Property tabla As String
    Public Property registro_id As Integer
    Public Property descripcion As String
    Public Property fechahora As Date
    Public Property usuario_id As Integer
    Public Property sucursal_id As Integer
    Public Property adicionales As String

    Public Sub New()
    End Sub

    Public Sub New(accion As String, tabla As String, descripcion As String)
        ' Delegates to the four-argument constructor with registro_id 0, for entries that concern
        ' no single row.
        Me.New(accion, tabla, 0, descripcion)
    End Sub

    Public Sub New(accion As String, tabla As String, registro_id As Integer, descripcion As String)
        Me.accion = accion
        Me.tabla = tabla
        Me.registro_id = registro_id
        Me.descripcion = descripcion
        Me.fechahora = Now
        ' Needs the session's Usuario and Sucursal set; if either is Nothing, reading its id
        ' throws before the entry is built.
        Me.usuario_id = ClsVariablesSesion.Instancia.Usuario.id
        Me.sucursal_id = ClsVariablesSesion.Instancia.Sucursal.id
    End Sub

    Public Sub setAdicional(clave As String, valor As Object)
        ' Adic.Escribir receives the current adicionales text and returns the new one, so each
        ' call replaces the whole field; getAdicional reads a key back through Adic.Leer on that
        ' same text.
        adicionales = Adic.Escribir(adicionales, clave, valor)
    End Sub

    Public Function getAdicional(clave As String) As String
        Return Adic.Leer(adicionales, clave)
    End Function

    ''' <summary>Writes the entry, stamped with the server's time.</summary>
    Public Overrides Function Insert(conn As MySqlConnection, trn As MySqlTransaction) As Integer
        Dim ahora = Escalar("SELECT NOW()", conn, trn)
        ' When SELECT NOW() returns nothing, the fechahora already set (the local clock from the
        ' constructor, or the caller's value) is written instead.
        If ahora IsNot Nothing Then fechahora = CDate(ahora)
        Return MyBase.Insert(conn, trn)
    End Function

End Class
