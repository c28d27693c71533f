Imports System.Windows.Forms
Imports modEntities.ClsMain

Public Class ClsVarios

    Inherits modEntities.ClsMain

    ' ENTRADAS
    ' Varian dependiendo de la clase que las usa.
    Public Property parMensaje As String = ""
    Public Property parDatoDefectoTxt As String = ""
    Public Property parNombreTxt As String = ""
    Public Property parNombreCbx As String = ""
    Public Property parNombreDtp As String = ""
    Public Property parCbxDefaultValue As Integer = 0
    Public Property parCbxValueMember As String = ""
    Public Property parCbxDisplayMember As String = ""
    Public Property parQueMostrar As Integer = 0
    ''' <summary>
    ''' A field rather than a property; it stays Nothing until the caller assigns a list.
    ''' </summary>
    Public parLst As IList
    ''' <summary>
    ''' Nothing on a Char yields Chr(0), so an unset type reads as the null character.
    ''' </summary>
    Public parTipoDato As Char = Nothing


    ' SALIDAS
    ' Varian dependiendo de la clase que las usa.
    Public Property salTxtText As String = ""
    Public Property salCbxSelectedValue As String = ""
    Public Property salDtpValue As DateTime

End Class
