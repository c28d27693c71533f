''' <summary>
''' The EPSON ticket fiscal printer of a point of sale. A fiscal printer is a device: this is a
''' plain stand-in that reads the last number issued from the invoices stored for the point of sale.
''' </summary>
Public Class ClsFiscalEPSONTICKET

    Private ReadOnly _ptoVta As pto_vta

    Public Sub New(ptoVta As pto_vta)
        _ptoVta = ptoVta
    End Sub

    ''' <summary>The last number issued by the printer for the type and letter given.</summary>
    Public Function BuscarUltimoNroGenerado(tipo As String, tipoFactura As String) As Integer
        Return ClsFiscal.UltimoNroGuardado(If(_ptoVta Is Nothing, 0, _ptoVta.id), tipo, tipoFactura)
    End Function

End Class
