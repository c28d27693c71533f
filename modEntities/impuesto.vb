''' <summary>
''' A tax: grupo (IVA, IIBB, ...), tipo CREDITO (in favour) or DEBITO, valor its rate (%) and
''' cuenta_id the account it posts to. adicionales may hold tipo_iva, the kind of a VAT rate.
''' </summary>
Public Class impuesto
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    Public Property descripcion As String = ""
    Public Property orden As Integer
    Public Property grupo As String = ""
    Public Property tipo As String = ""
    Public Property valor As Decimal
    Public Property cuenta_id As Integer
    Public Property adicionales As String = ""

    ''' <summary>The kind of VAT rate ("G" general...), empty when not set.</summary>
    Public ReadOnly Property vTipoIvaAdic As String
        Get
            Return Adic.Leer(adicionales, "tipo_iva")
        End Get
    End Property

    ''' <summary>The tax's name, as the tax combos show it; a VAT rate adds its rate and, when not the general one, its kind.</summary>
    Public ReadOnly Property v_nombre As String
        Get
            If grupo.ToUpper <> "IVA" Then Return nombre
            Dim t = vTipoIvaAdic
            Return nombre & " " & valor.ToString("0.##") & "%" & If(t <> "" AndAlso t <> "G", " " & t, "")
        End Get
    End Property

    ''' <summary>The tax's name followed by its tipo (CREDITO or DEBITO), as the surcharge concepts list it.</summary>
    Public ReadOnly Property v_nombreTipo As String
        Get
            Return v_nombre & " " & tipo
        End Get
    End Property

    Private _Cuenta As cuenta
    Public Property Cuenta As cuenta
        Get
            Return Adic.Relacion(_Cuenta, cuenta_id)
        End Get
        Set(value As cuenta)
            _Cuenta = value
        End Set
    End Property

    ''' <summary>The rate, compared with a line's numeric VAT text.</summary>
    Public ReadOnly Property v_ImporteSinIva As Decimal
        Get
            Return valor
        End Get
    End Property

    ''' <summary>The rate as a percentage.</summary>
    Public ReadOnly Property v_PorcIva As Decimal
        Get
            Return valor
        End Get
    End Property

    ''' <summary>The rate value shown in lists of VAT rates.</summary>
    Public ReadOnly Property vImporteIva As String
        Get
            Return valor.ToString("0.##")
        End Get
    End Property

    ''' <summary>The account of the tax of that grupo, tipo and rate (0 when there is none).</summary>
    Public Shared Function getCuentaId(grupo As String, tipo As String, valor As Decimal) As Integer
        Dim c = EntidadBase.Escalar("SELECT cuenta_id FROM impuesto WHERE grupo = @g AND tipo = @t AND valor = @v ORDER BY id LIMIT 1",
                                    Nothing, Nothing, "@g", grupo, "@t", tipo, "@v", valor)
        Return If(c Is Nothing, 0, CInt(c))
    End Function

    Public Shared Function ImpuestoById(id As Integer, conn As MySqlConnection) As List(Of impuesto)
        Return Listar(Of impuesto)("SELECT * FROM impuesto WHERE id = @id", conn, "@id", id)
    End Function

End Class
