''' <summary>
''' A group of products that share price components (e.g. the same cost): updating one of those
''' components on one product updates it on the whole group.
''' </summary>
Public Class producto_grupo
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String = ""
    ''' <summary>The component types the group shares, comma separated: "COSTO BRUTO,FLETE".</summary>
    Public Property componentes_actualizables As String = ""

    ''' <summary>The shared component types as a list.</summary>
    Public ReadOnly Property vlstComponentesGrupoActualizables As List(Of String)
        Get
            Return (componentes_actualizables & "").Split(","c).Select(Function(x) x.Trim.ToUpper).Where(Function(x) x <> "").ToList
        End Get
    End Property

    Private _vListaTipoProdCalculoActualizar As List(Of tipo_producto_calculo)
    ''' <summary>The component types to carry to the group in the update in progress.</summary>
    Public Property vListaTipoProdCalculoActualizar As List(Of tipo_producto_calculo)
        Get
            If _vListaTipoProdCalculoActualizar Is Nothing Then _vListaTipoProdCalculoActualizar = New List(Of tipo_producto_calculo)
            Return _vListaTipoProdCalculoActualizar
        End Get
        Set(value As List(Of tipo_producto_calculo))
            _vListaTipoProdCalculoActualizar = value
        End Set
    End Property

End Class
