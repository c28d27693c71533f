''' <summary>A branch of a bank; as an entity (entidad_id) it can also be a supplier.</summary>
Public Class banco_sucursal
    Inherits EntidadBase

    Public Property id As Integer
    Public Property banco_id As Integer
    Public Property nombre As String = ""
    Public Property entidad_id As Integer

    Private _Banco As banco
    Private _Banco_k As Integer
    Public Property Banco As banco
        Get
            ' The getter passes the cached bank, its marker field and banco_id to Navegacion.Uno;
            ' the setter stores the given bank and sets the marker to -1.
            Return Navegacion.Uno(_Banco, _Banco_k, banco_id)
        End Get
        Set(value As banco)
            _Banco = value : _Banco_k = -1
        End Set
    End Property

    Private _lst_Proveedor As List(Of proveedor)
    ''' <summary>The suppliers that are this branch's entity.</summary>
    Public Property lst_Proveedor As List(Of proveedor)
        Get
            ' Filled on first read with the suppliers sharing this entidad_id, or with an empty
            ' list without querying when entidad_id is 0; assigning the property replaces the
            ' cached list.
            If _lst_Proveedor Is Nothing Then
                If entidad_id > 0 Then
                    _lst_Proveedor = Listar(Of proveedor)("SELECT * FROM proveedor WHERE entidad_id = @e", Nothing, "@e", entidad_id)
                Else
                    _lst_Proveedor = New List(Of proveedor)
                End If
            End If
            Return _lst_Proveedor
        End Get
        Set(value As List(Of proveedor))
            _lst_Proveedor = value
        End Set
    End Property

    ''' <summary>Bank and branch names.</summary>
    Public ReadOnly Property v_Descripcion As String
        Get
            ' Trim drops the outer space when either name is empty.
            Return Trim(Banco.nombre & " " & nombre)
        End Get
    End Property

End Class
