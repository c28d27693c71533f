''' <summary>
''' A point of sale of a branch. tipo: MANUAL, FISCAL (fiscal printer) or FE WEBSERVICE (AFIP
''' electronic invoicing). adicionales may list the vouchers it issues (COMPROBANTE=REMITO VNL,...).
''' </summary>
Public Class pto_vta
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nro As Integer
    Public Property sucursal_id As Integer
    Public Property descripcion As String = ""
    Public Property tipo As String = ""
    ''' <summary>Vouchers of this point of sale are conciliated (official).</summary>
    Public Property conciliado As Boolean
    Public Property adicionales As String = ""

    ''' <summary>The number padded to 4 digits, as it prefixes voucher numbers.</summary>
    Public ReadOnly Property vNro As String
        Get
            Return nro.ToString.PadLeft(4, "0"c)
        End Get
    End Property

    Public ReadOnly Property v_FEWebService As Boolean
        Get
            Return If(tipo, "").ToUpper = "FE WEBSERVICE"
        End Get
    End Property

    Public ReadOnly Property vEsFiscal As Boolean
        Get
            Return If(tipo, "").ToUpper = "FISCAL" OrElse v_FEWebService
        End Get
    End Property

    ''' <summary>The value is one of those (comma separated) of the adicional clave.</summary>
    Public Function hasAdicional(clave As String, valor As String) As Boolean
        Return Adic.Leer(adicionales, clave).Split(","c).Any(Function(x) x.Trim.Equals(If(valor, "").Trim, StringComparison.OrdinalIgnoreCase))
    End Function

    Private _PtoVtaFiscal As fiscal
    ''' <summary>The fiscal printer of the point of sale (a new one, pto_vta_id 0, when none).</summary>
    Public Property PtoVtaFiscal As fiscal
        Get
            If _PtoVtaFiscal Is Nothing Then
                _PtoVtaFiscal = New fiscal
                If id > 0 Then _PtoVtaFiscal.CargarDonde("pto_vta_id = @id", Nothing, Nothing, "@id", id)
            End If
            Return _PtoVtaFiscal
        End Get
        Set(value As fiscal)
            _PtoVtaFiscal = value
        End Set
    End Property

End Class
