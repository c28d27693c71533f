''' <summary>Named values shared by the modules.</summary>
Public Module modEnumerados

    ''' <summary>The tipo of the payment forms (forma_pago.tipo) that the code looks for.</summary>
    Public NotInheritable Class FORMASPAGO
        Public Const CREDITO_A_FAVOR As String = "CREDITO A FAVOR"
        Public Const ANTICIPO As String = "ANTICIPO"
        Public Const CHEQUE_PROPIO As String = "CHEQUE PROPIO"
    End Class

End Module
