''' <summary>A warehouse: stock is kept in it; it belongs to a sector of a branch, or to an entity.</summary>
Public Class deposito
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property nro_deposito As Integer
    Public Property sector_id As Integer
    Public Property entidad_id As Integer
    Public Property baja As Date

    Private _Sector As sector
    Public Property Sector As sector
        Get
            Return Adic.Relacion(_Sector, sector_id)
        End Get
        Set(value As sector)
            _Sector = value
        End Set
    End Property

    ''' <summary>The tipo of the warehouse's sector (VENTA, ...).</summary>
    Public ReadOnly Property vSectorTipo As String
        Get
            Dim v = Escalar("SELECT tipo FROM sector WHERE id = @id", Nothing, Nothing, "@id", sector_id)
            Return If(v Is Nothing, "", CStr(v))
        End Get
    End Property

End Class
