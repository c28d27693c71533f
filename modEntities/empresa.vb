''' <summary>
''' A company record whose FillByempresa loads one row by id through Cargar on the given connection.
''' Its lstSucursal gives the company's branches: the sucursal rows whose empresa_id equals id, got
''' through Adic.Hijos.
''' </summary>
Public Class empresa
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property cuit As String
    Public Property condicion_iva As String

    Public Function FillByempresa(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

    Private _lstSucursal As List(Of sucursal)
    ''' <summary>The company's branches.</summary>
    Public Property lstSucursal As List(Of sucursal)
        Get
            Return Adic.Hijos(_lstSucursal, "empresa_id", id)
        End Get
        Set(value As List(Of sucursal))
            _lstSucursal = value
        End Set
    End Property

End Class
