''' <summary>
''' The fiscal printer of a point of sale. A fiscal printer is a device: this is a plain stand-in.
''' The last number the printer issued is read from the invoices stored for that point of sale,
''' type and letter (the highest number after the dash of nro_factura).
''' </summary>
Public Class ClsFiscal

    Friend Shared Function UltimoNroGuardado(ptoVtaId As Integer, tipo As String, tipoFactura As String) As Integer
        Dim v = EntidadBase.Escalar("SELECT MAX(CAST(SUBSTRING_INDEX(nro_factura, '-', -1) AS UNSIGNED)) FROM factura" &
                                    " WHERE pto_vta_id = @p AND tipo = @t AND tipo_factura = @tf",
                                    Nothing, Nothing, "@p", ptoVtaId, "@t", tipo, "@tf", tipoFactura)
        Return If(v Is Nothing OrElse IsDBNull(v), 0, CInt(v))
    End Function

    ''' <summary>The last number issued for the point of sale, type and letter of <paramref name="factura"/>.</summary>
    Public Function getUltimoNroFactura(factura As factura) As Integer
        Return UltimoNroGuardado(factura.pto_vta_id, factura.tipo, factura.tipo_factura)
    End Function

End Class
