Imports modEntities.ClsMain

Public Class ClsVarios
    Inherits modEntities.ClsMain

    'Esta clase se utilizara para comunicarme con "FrmBuscador" cuando se invoque por ej desde facturaCapITeMS y otros
    Public Property parMensaje As String = ""
    Public Property parDatoDefectoTxt As String = ""
    Public Property parNombreTxt As String = ""
    Public Property parNombreCbx As String = ""
    Public Property parNombreDtp As String = ""
    Public Property parCbxDefaultValue As Integer = 0
    Public Property parCbxValueMember As String = ""
    Public Property parCbxDisplayMember As String = ""
    Public Property parQueMostrar As Integer = 0
    Public parLst As IList
    ''' <summary>
    ''' Nothing gives Chr(0) here, so an unset type reads as the null character.
    ''' </summary>
    Public parTipoDato As Char = Nothing

    Public Property salTxtText As String = ""
    Public Property salCbxSelectedValue As String = ""
    ''' <summary>
    ''' Stays at Date's default value when no date is returned.
    ''' </summary>
    Public Property salDtpValue As Date

End Class
