''' <summary>A step of the follow-up of a goods-entry line (new, registered in an invoice...).</summary>
Public Class mesa_entrada_seguimiento
    Inherits EntidadBase

    Public Property id As Integer
    Public Property mesa_entrada_linea_id As Integer
    Public Property comunicacion_linea_id As Integer
    Public Property factura_id As Integer
    Public Property usuario_id As Integer
    Public Property estado As String
    Public Property fechahora As Date

    Private _Mesa_entrada_linea As mesa_entrada_linea
    Public Property Mesa_entrada_linea As mesa_entrada_linea
        Get
            Return Adic.Relacion(_Mesa_entrada_linea, mesa_entrada_linea_id)
        End Get
        Set(value As mesa_entrada_linea)
            _Mesa_entrada_linea = value
        End Set
    End Property

    ''' <summary>The follow-up steps that tie goods-entry lines to the invoice.</summary>
    Public Shared Function FillListByFactura(factura_id As Integer, conn As MySqlConnection) As List(Of mesa_entrada_seguimiento)
        Return Listar(Of mesa_entrada_seguimiento)("SELECT * FROM mesa_entrada_seguimiento WHERE factura_id = @f ORDER BY id", conn, "@f", factura_id)
    End Function

End Class
