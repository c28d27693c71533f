''' <summary>A price component change scheduled for a date (fechahora_actualizar); actualizado once applied.</summary>
Public Class producto_calculo_programacion
    Inherits EntidadBase

    Public Property id As Integer
    Public Property producto_id As Integer
    Public Property tipo_producto_calculo_id As Integer
    Public Property lista_precio_id As Integer
    Public Property empresa_id As Integer
    Public Property moneda_id As Integer
    Public Property proveedor_id As Integer
    Public Property importe As Decimal
    Public Property texto As String = ""
    Public Property define_precio As Boolean
    Public Property adicionales As String = ""
    ''' <summary>When the change was scheduled.</summary>
    Public Property fechahora As Date
    ''' <summary>When the change is to be applied.</summary>
    Public Property fechahora_actualizar As Date
    Public Property actualizado As Boolean

    Private _Producto As producto
    Public Property Producto As producto
        Get
            If _Producto Is Nothing Then
                _Producto = New producto
                If producto_id > 0 Then _Producto.Cargar(producto_id, Nothing)
            End If
            Return _Producto
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property

    Private _Tipo_producto_calculo As tipo_producto_calculo
    Public Property Tipo_producto_calculo As tipo_producto_calculo
        Get
            If _Tipo_producto_calculo Is Nothing Then
                _Tipo_producto_calculo = New tipo_producto_calculo
                If tipo_producto_calculo_id > 0 Then _Tipo_producto_calculo.Cargar(tipo_producto_calculo_id, Nothing)
            End If
            Return _Tipo_producto_calculo
        End Get
        Set(value As tipo_producto_calculo)
            _Tipo_producto_calculo = value
        End Set
    End Property

    ''' <summary>
    ''' Scheduled changes of the session company due between the dates (an empty date leaves that
    ''' end open, the end date counts whole). estado "PENDIENTE" gives those not applied,
    ''' "ACTUALIZADO" those applied, anything else all.
    ''' </summary>
    Public Shared Function FillListByFilter(conn As MySqlConnection, fechaDesde As Date, fechaHasta As Date, estado As String) As List(Of producto_calculo_programacion)
        Dim sql = "SELECT * FROM producto_calculo_programacion WHERE empresa_id = @e"
        Dim pars As New List(Of Object) From {"@e", ClsVariablesSesion.Instancia.Empresa.id}
        If fechaDesde <> Date.MinValue Then sql &= " AND fechahora_actualizar >= @d" : pars.Add("@d") : pars.Add(fechaDesde.Date)
        If fechaHasta <> Date.MinValue Then sql &= " AND fechahora_actualizar < @h" : pars.Add("@h") : pars.Add(fechaHasta.Date.AddDays(1))
        Select Case (estado & "").ToUpper
            Case "PENDIENTE" : sql &= " AND actualizado = 0"
            Case "ACTUALIZADO" : sql &= " AND actualizado = 1"
        End Select
        Return Listar(Of producto_calculo_programacion)(sql & " ORDER BY fechahora_actualizar, producto_id, id", conn, pars.ToArray)
    End Function

End Class
