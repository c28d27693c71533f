''' <summary>A bank account of an entity (where a supplier is paid by transfer).</summary>
Public Class entidad_cuenta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property entidad_id As Integer
    Public Property banco As String
    Public Property cbu As String
    Public Property alias_cbu As String
    Public Property nro_cuenta As String

    ''' <summary>Bank and CBU, as a list shows the account.</summary>
    Public ReadOnly Property v_banco_cbu As String
        Get
            Return Trim(banco & " - " & cbu)
        End Get
    End Property

End Class
