''' <summary>Links an invoice line to a work order's material or labour.</summary>
Public Class factura_linea_orden
    Inherits EntidadBase

    Public Property id As Integer
    Public Property factura_linea_id As Integer
    Public Property orden_material_id As Integer
    Public Property orden_trabajo_id As Integer

    Private _Factura_linea As factura_linea
    Public Property Factura_linea As factura_linea
        Get
            ' The getter passes the cached field and factura_linea_id to Adic.Relacion. The setter
            ' only fills the field and leaves factura_linea_id as it is, so keep the two in step
            ' when assigning. The same holds for the other two relations below.
            Return Adic.Relacion(_Factura_linea, factura_linea_id)
        End Get
        Set(value As factura_linea)
            _Factura_linea = value
        End Set
    End Property

    Private _Orden_material As orden_material
    Public Property Orden_material As orden_material
        Get
            ' orden_material_id and orden_trabajo_id are separate keys, and nothing in this class
            ' requires either or both of them to be set.
            Return Adic.Relacion(_Orden_material, orden_material_id)
        End Get
        Set(value As orden_material)
            _Orden_material = value
        End Set
    End Property

    Private _Orden_trabajo As orden_trabajo
    Public Property Orden_trabajo As orden_trabajo
        Get
            Return Adic.Relacion(_Orden_trabajo, orden_trabajo_id)
        End Get
        Set(value As orden_trabajo)
            _Orden_trabajo = value
        End Set
    End Property

End Class
