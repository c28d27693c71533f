''' <summary>
''' A delivery note: goods that go from an origin (a branch or an entity) to a destination (a
''' branch or an entity), with its lines; received (entregado) on a date, or voided.
''' </summary>
Public Class remito
    Inherits EntidadBase

    Public Enum EnumTipoRemito
        INGRESO
        EGRESO
        RECIBIDO
        ENTREGADO
    End Enum

    ''' <summary>Filter on whether the note's lines are tied to invoices.</summary>
    Public Enum EnumFactura
        Todas
        ConFactura
        SinFactura
    End Enum

    ''' <summary>Filter on how much of the note has been invoiced.</summary>
    Public Enum EstadoFacturacion
        TODOS
        PENDIENTE
        FACTURADO
    End Enum

    ''' <summary>Filter on the kind of product of the lines.</summary>
    Public Enum tipo_producto
        TODOS
        PRODUCTO_STK
        PRODUCTO_CANTIDAD
    End Enum

    ''' <summary>Whether the note was entered partially (flag remito_parcial of adicionales).</summary>
    Public Enum RemitoParcialAdic
        NO
        SI
    End Enum

    Public Property id As Integer
    Public Property num_remito As String
    Public Property fechahora As Date
    Public Property tipo As String
    Public Property pertenece As String
    Public Property sucursal_origen_id As Integer
    Public Property sucursal_destino_id As Integer
    Public Property entidad_origen_id As Integer
    Public Property entidad_destino_id As Integer
    Public Property cliente_sucursal_id As Integer
    Public Property pto_vta_id As Integer
    Public Property usuario_id As Integer
    Public Property comunicacion_linea_id As Integer
    Public Property entregado As Date
    Public Property anulado As Boolean
    Public Property excluir_control_factura As Boolean
    Public Property observaciones As String
    Public Property adicionales As String

    ''' <summary>The supplier whose catalogue the lines are shown with (set by CargarRelaciones).</summary>
    <NoColumna> Public Property ProveedorCatalogo As proveedor

    Public Function FillByremito(id As Integer, conn As MySqlConnection) As Boolean
        _lst_RemitoLinea = Nothing : _EntidadDestino = Nothing : _EntidadOrigen = Nothing : _Comunicacion_linea = Nothing
        Return Cargar(id, conn)
    End Function

#Region "Navigation"
    Private _lst_RemitoLinea As List(Of remito_linea)
    Public Property lst_RemitoLinea As List(Of remito_linea)
        Get
            If _lst_RemitoLinea Is Nothing Then
                Adic.Hijos(_lst_RemitoLinea, "remito_id", id)
                For Each l In _lst_RemitoLinea
                    l.Remito = Me
                Next
            End If
            Return _lst_RemitoLinea
        End Get
        Set(value As List(Of remito_linea))
            _lst_RemitoLinea = value
        End Set
    End Property

    Private _EntidadDestino As entidad
    ''' <summary>The entity the goods go to; setting one sets entidad_destino_id.</summary>
    Public Property EntidadDestino As entidad
        Get
            Return Adic.Relacion(_EntidadDestino, entidad_destino_id)
        End Get
        Set(value As entidad)
            _EntidadDestino = value
            If value IsNot Nothing Then entidad_destino_id = value.id
        End Set
    End Property

    Private _EntidadOrigen As entidad
    ''' <summary>The entity the goods come from; setting one sets entidad_origen_id.</summary>
    Public Property EntidadOrigen As entidad
        Get
            Return Adic.Relacion(_EntidadOrigen, entidad_origen_id)
        End Get
        Set(value As entidad)
            _EntidadOrigen = value
            If value IsNot Nothing Then entidad_origen_id = value.id
        End Set
    End Property

    Private _Comunicacion_linea As comunicacion_linea
    Public Property Comunicacion_linea As comunicacion_linea
        Get
            Return Adic.Relacion(_Comunicacion_linea, comunicacion_linea_id)
        End Get
        Set(value As comunicacion_linea)
            _Comunicacion_linea = value
        End Set
    End Property
#End Region

#Region "Computed"
    ''' <summary>
    ''' INGRESO when the goods come into the session's branch (or into any branch from an entity),
    ''' EGRESO when they leave it.
    ''' </summary>
    Public ReadOnly Property vTipoXEntidad As String
        Get
            Dim suc = ClsVariablesSesion.Instancia.Sucursal.id
            If sucursal_destino_id > 0 AndAlso (sucursal_destino_id = suc OrElse sucursal_origen_id <= 0) Then Return "INGRESO"
            Return "EGRESO"
        End Get
    End Property

    Public ReadOnly Property vRemitoParcialAdic As RemitoParcialAdic
        Get
            Return If(Adic.LeerBoolean(adicionales, "remito_parcial", False), RemitoParcialAdic.SI, RemitoParcialAdic.NO)
        End Get
    End Property

    Public Sub setAdicional(clave As String, valor As Object)
        adicionales = Adic.Escribir(adicionales, clave, valor)
    End Sub

    Public Function getAdicional(clave As String) As String
        Return Adic.Leer(adicionales, clave)
    End Function

    ''' <summary>Whether some line still has a quantity not invoiced.</summary>
    Public ReadOnly Property v_TieneLineasSinFactura As Boolean
        Get
            Return lst_RemitoLinea.Exists(Function(l) l.v_CantidadPendienteFacturaLinea > 0)
        End Get
    End Property

    ''' <summary>Whether the note, not voided, is still waiting to be received.</summary>
    Public ReadOnly Property vPendiente As Boolean
        Get
            Return Not anulado AndAlso entregado <= New Date(1900, 1, 1)
        End Get
    End Property

    ''' <summary>Whether every line has been entered in stock in full.</summary>
    Public ReadOnly Property v_entregadoTotal As Boolean
        Get
            Return lst_RemitoLinea.All(Function(l) l.vCantPendienteStock <= 0)
        End Get
    End Property

    ''' <summary>Cost of the goods: quantity by unit cost of every line.</summary>
    Public ReadOnly Property v_totalCosto As Decimal
        Get
            Return lst_RemitoLinea.Sum(Function(l) l.cantidad * l.costo)
        End Get
    End Property

    Public ReadOnly Property v_SumaCostos As Decimal
        Get
            Return v_totalCosto
        End Get
    End Property

    ''' <summary>How many goods the note carries: the quantities of its lines added.</summary>
    Public ReadOnly Property v_SumaCantidad As Decimal
        Get
            Return lst_RemitoLinea.Sum(Function(l) l.cantidad)
        End Get
    End Property

    ''' <summary>Where the goods go: the destination branch, or else the destination entity.</summary>
    Public ReadOnly Property v_DestinoDelRemito As String
        Get
            Return NombreLado(sucursal_destino_id, entidad_destino_id)
        End Get
    End Property

    ''' <summary>Where the goods come from: the origin branch, or else the origin entity.</summary>
    Public ReadOnly Property v_OrigenDelRemito As String
        Get
            Return NombreLado(sucursal_origen_id, entidad_origen_id)
        End Get
    End Property

    ''' <summary>Company and branch the goods come from, or else the origin entity.</summary>
    Public ReadOnly Property v_EmpresaSucursalOrigen As String
        Get
            If sucursal_origen_id <= 0 Then Return v_OrigenDelRemito
            Dim v = Escalar("SELECT CONCAT(IFNULL(e.nombre, ''), ' - ', s.nombre) FROM sucursal s LEFT JOIN empresa e ON e.id = s.empresa_id WHERE s.id = @id",
                            Nothing, Nothing, "@id", sucursal_origen_id)
            Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
        End Get
    End Property

    Private Shared Function NombreLado(sucursal_id As Integer, entidad_id As Integer) As String
        Dim v = If(sucursal_id > 0, Escalar("SELECT nombre FROM sucursal WHERE id = @id", Nothing, Nothing, "@id", sucursal_id),
                   Escalar("SELECT TRIM(CONCAT(IFNULL(apellido, ''), ' ', IFNULL(nombre, ''))) FROM entidad WHERE id = @id", Nothing, Nothing, "@id", entidad_id))
        Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
    End Function

    ''' <summary>The warehouse that the first line with a destination warehouse goes to.</summary>
    Public ReadOnly Property v_PrimerDepositoDestino As String
        Get
            Return NombreDeposito(lst_RemitoLinea.Select(Function(l) l.deposito_destino_id).FirstOrDefault(Function(d) d > 0))
        End Get
    End Property

    ''' <summary>The warehouse that the first line with an origin warehouse comes from.</summary>
    Public ReadOnly Property v_PrimerDepositoOrigen As String
        Get
            Return NombreDeposito(lst_RemitoLinea.Select(Function(l) l.deposito_origen_id).FirstOrDefault(Function(d) d > 0))
        End Get
    End Property

    Private Shared Function NombreDeposito(deposito_id As Integer) As String
        If deposito_id <= 0 Then Return ""
        Dim v = Escalar("SELECT nombre FROM deposito WHERE id = @id", Nothing, Nothing, "@id", deposito_id)
        Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
    End Function

    ''' <summary>The user who made the note (surname and name).</summary>
    Public ReadOnly Property v_Usuario As String
        Get
            Dim v = Escalar("SELECT TRIM(CONCAT(IFNULL(apellido, ''), ' ', IFNULL(nombre, ''))) FROM usuario WHERE id = @id", Nothing, Nothing, "@id", usuario_id)
            Return If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
        End Get
    End Property

    ''' <summary>"SI" when the note is left out of the pending-invoice control, else "NO".</summary>
    Public ReadOnly Property vExcluirControl As String
        Get
            Return If(excluir_control_factura, "SI", "NO")
        End Get
    End Property

    ''' <summary>Sale value of the goods: quantity by unit price of every line.</summary>
    Public ReadOnly Property v_totalPrecio As Decimal
        Get
            Return lst_RemitoLinea.Sum(Function(l) l.cantidad * l.precio)
        End Get
    End Property
#End Region

    ''' <summary>A copy of the note with copies of its lines (editing the copy leaves the original as it was).</summary>
    Public Function Clone() As remito
        Dim c = CType(MemberwiseClone(), remito)
        If _lst_RemitoLinea IsNot Nothing Then
            c._lst_RemitoLinea = _lst_RemitoLinea.Select(Function(l)
                                                             Dim x = l.Clone
                                                             x.Remito = c
                                                             Return x
                                                         End Function).ToList
        End If
        Return c
    End Function

    ''' <summary>The next number of a VNL note of the point of sale: the highest number used so far plus one.</summary>
    Public Function ReturnLastNroRemitoVNL(pto_vta_id As Integer) As Integer
        Dim v = Escalar("SELECT MAX(CAST(SUBSTRING_INDEX(num_remito, '-', -1) AS UNSIGNED)) FROM remito WHERE pertenece = 'VNL' AND pto_vta_id = @p",
                        Nothing, Nothing, "@p", pto_vta_id)
        Return If(v Is Nothing, 0, CInt(v)) + 1
    End Function

#Region "Queries"
    Private Shared Function Filtro(sql As String, pendientes As String) As String
        Select Case If(pendientes, "").ToLower
            Case "si" : Return sql & " AND (r.entregado IS NULL OR r.entregado <= '1900-01-01')"
            Case "no" : Return sql & " AND r.entregado > '1900-01-01'"
        End Select
        Return sql
    End Function

    ''' <summary>
    ''' The notes of a branch: with origenODestino, those whose origin or destination is the branch
    ''' given; otherwise those that match each id given (0 skips it). anulado -1 takes all, 0 the
    ''' valid ones, 1 the voided ones; pendientes "si" the ones not yet received, "no" the received
    ''' ones, "ambos" all; optionally between dates, by number, and by origin / destination entity.
    ''' </summary>
    Public Shared Function FillListByParameters(origenODestino As Boolean, sucursal_origen_id As Integer, sucursal_destino_id As Integer,
                                                anulado As Integer, pendientes As String,
                                                Optional desde As Date = Nothing, Optional hasta As Date = Nothing,
                                                Optional num_remito As String = "", Optional tipo As String = "",
                                                Optional soloValidos As Boolean = False,
                                                Optional entidad_destino_id As Integer = 0, Optional entidad_origen_id As Integer = 0) As List(Of remito)
        Dim sql = "SELECT r.* FROM remito r WHERE 1 = 1"
        If origenODestino Then
            sql &= " AND (r.sucursal_origen_id = @so OR r.sucursal_destino_id = @sd)"
        Else
            sql &= " AND (@so = 0 OR r.sucursal_origen_id = @so) AND (@sd = 0 OR r.sucursal_destino_id = @sd)"
        End If
        If soloValidos Then anulado = 0
        sql &= " AND (@an = -1 OR r.anulado = @an)"
        sql = Filtro(sql, pendientes)
        If desde <> Date.MinValue Then sql &= " AND r.fechahora >= @d"
        If hasta <> Date.MinValue Then sql &= " AND r.fechahora < @h"
        sql &= " AND (@num = '' OR r.num_remito LIKE CONCAT('%', @num, '%')) AND (@tipo = '' OR r.tipo = @tipo)" &
               " AND (@ed = 0 OR r.entidad_destino_id = @ed) AND (@eo = 0 OR r.entidad_origen_id = @eo) ORDER BY r.fechahora, r.id"
        Return Listar(Of remito)(sql, Nothing, "@so", sucursal_origen_id, "@sd", sucursal_destino_id, "@an", anulado,
                                 "@d", desde.Date, "@h", hasta.Date.AddDays(1), "@num", If(num_remito, ""), "@tipo", If(tipo, ""),
                                 "@ed", entidad_destino_id, "@eo", entidad_origen_id)
    End Function

    ''' <summary>
    ''' The notes between two dates (when porFecha) with the valid ones only unless incluirAnulados,
    ''' by destination branch, origin branch, destination entity and origin entity (-1 skips each),
    ''' whether tied to invoices, how much is invoiced, the kind of product of the lines, and part of the number.
    ''' </summary>
    Public Shared Function FillListByParameters(porFecha As Boolean, desde As Date, hasta As Date, incluirAnulados As Boolean,
                                                sucursal_destino_id As Integer, sucursal_origen_id As Integer,
                                                entidad_destino_id As Integer, entidad_origen_id As Integer,
                                                factura As EnumFactura, estado As EstadoFacturacion, tipoProducto As tipo_producto,
                                                Optional numero As String = "") As List(Of remito)
        Dim sql = "SELECT r.* FROM remito r WHERE (@sd = -1 OR r.sucursal_destino_id = @sd) AND (@so = -1 OR r.sucursal_origen_id = @so)" &
                  " AND (@ed = -1 OR r.entidad_destino_id = @ed) AND (@eo = -1 OR r.entidad_origen_id = @eo)" &
                  " AND (@num = '' OR r.num_remito LIKE CONCAT('%', @num, '%'))"
        If porFecha Then sql &= " AND r.fechahora >= @d AND r.fechahora < @h"
        If Not incluirAnulados Then sql &= " AND r.anulado = 0"
        Const facturada = "(rl.factura_linea_id > 0 OR EXISTS (SELECT 1 FROM factura_linea_remito_linea f WHERE f.remito_linea_id = rl.id))"
        Select Case factura
            Case EnumFactura.ConFactura : sql &= " AND EXISTS (SELECT 1 FROM remito_linea rl WHERE rl.remito_id = r.id AND " & facturada & ")"
            Case EnumFactura.SinFactura : sql &= " AND NOT EXISTS (SELECT 1 FROM remito_linea rl WHERE rl.remito_id = r.id AND " & facturada & ")"
        End Select
        Select Case estado
            Case EstadoFacturacion.PENDIENTE : sql &= " AND EXISTS (SELECT 1 FROM remito_linea rl WHERE rl.remito_id = r.id AND NOT " & facturada & ")"
            Case EstadoFacturacion.FACTURADO : sql &= " AND NOT EXISTS (SELECT 1 FROM remito_linea rl WHERE rl.remito_id = r.id AND NOT " & facturada & ")"
        End Select
        Select Case tipoProducto
            Case tipo_producto.PRODUCTO_STK : sql &= " AND EXISTS (SELECT 1 FROM remito_linea rl WHERE rl.remito_id = r.id AND rl.producto_stk_id > 0)"
            Case tipo_producto.PRODUCTO_CANTIDAD : sql &= " AND EXISTS (SELECT 1 FROM remito_linea rl WHERE rl.remito_id = r.id AND rl.producto_stk_id = 0 AND rl.producto_id > 0)"
        End Select
        Return Listar(Of remito)(sql & " ORDER BY r.fechahora, r.id", Nothing, "@sd", sucursal_destino_id, "@so", sucursal_origen_id,
                                 "@ed", entidad_destino_id, "@eo", entidad_origen_id, "@num", If(numero, ""),
                                 "@d", desde.Date, "@h", hasta.Date.AddDays(1))
    End Function

    ''' <summary>
    ''' The notes received at the branch (every branch for 0) between two dates (when porFecha), the
    ''' voided ones only when asked, from the entity given and with part of the number.
    ''' </summary>
    Public Shared Function FillListByRemitosRecibidos(desde As Date, hasta As Date, porFecha As Boolean, sucursal_id As Integer,
                                                      incluirAnulados As Boolean, Optional entidad_origen As entidad = Nothing,
                                                      Optional numero As String = "") As List(Of remito)
        Dim sql = "SELECT r.* FROM remito r WHERE r.sucursal_destino_id > 0 AND (@s = 0 OR r.sucursal_destino_id = @s)" &
                  " AND r.entregado > '1900-01-01' AND (@eo = 0 OR r.entidad_origen_id = @eo) AND (@num = '' OR r.num_remito LIKE CONCAT('%', @num, '%'))"
        If porFecha Then sql &= " AND r.fechahora >= @d AND r.fechahora < @h"
        If Not incluirAnulados Then sql &= " AND r.anulado = 0"
        Return Listar(Of remito)(sql & " ORDER BY r.fechahora, r.id", Nothing, "@s", sucursal_id,
                                 "@eo", If(entidad_origen Is Nothing, 0, entidad_origen.id), "@num", If(numero, ""),
                                 "@d", desde.Date, "@h", hasta.Date.AddDays(1))
    End Function

    ''' <summary>
    ''' Puts on each note the lines of <paramref name="lineas"/> that are its (when some were given)
    ''' and the supplier whose catalogue they are shown with; returns the same list.
    ''' </summary>
    Public Shared Function CargarRelaciones(lst As List(Of remito), lineas As List(Of remito_linea), provCatalogo As proveedor) As List(Of remito)
        For Each r In lst
            r.ProveedorCatalogo = provCatalogo
            If lineas IsNot Nothing AndAlso lineas.Count > 0 Then
                Dim rid = r.id
                r.lst_RemitoLinea = lineas.FindAll(Function(l) l.remito_id = rid)
                For Each l In r.lst_RemitoLinea
                    l.Remito = r
                Next
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' One row per stock item that the note entered in stock (incoming movements of the note), with
    ''' the note line of that item (code, description, costs, pending quantities) and the warehouses.
    ''' </summary>
    Public Shared Function getRemitoLineaMovimientoProductoIngreso(remito_id As Integer) As List(Of remitoLineaViewModel)
        Dim lineas = remito_linea.FillListByRemito(remito_id, Nothing)
        Dim dt = Consultar("SELECT m.producto_stk_id, m.deposito_id FROM movimiento m JOIN movimiento_estado me ON me.id = m.movimiento_estado_id" &
                           " WHERE m.remito_id = @r AND me.efecto = 'INGRESO' ORDER BY m.fechahora, m.id", Nothing, Nothing, "@r", remito_id)
        Dim res As New List(Of remitoLineaViewModel)
        For Each f As DataRow In dt.Rows
            Dim psid = If(IsDBNull(f(0)), 0, CInt(f(0)))
            Dim rl = lineas.Find(Function(l) l.producto_stk_id = psid)
            If rl Is Nothing Then rl = New remito_linea With {.producto_stk_id = psid, .cantidad = 1, .remito_id = remito_id}
            Dim destino As New remito_linea With {.deposito_destino_id = If(IsDBNull(f(1)), 0, CInt(f(1)))}
            res.Add(New remitoLineaViewModel With {
                .cantidad = 1, .producto_id = rl.producto_id, .producto_stk_id = psid, .gasto_tipo_id = rl.gasto_tipo_id,
                .codigo = If(rl.cod_bar, ""), .descripcion = If(rl.descripcion, ""), .costoUnitario = rl.costo, .costoTotal = rl.costo,
                .precioVenta = rl.precio, .nroFactura = rl.v_FacturasNro, .vDescripcionCompleta = If(rl.vDescripcionCompleta, ""),
                .v_CodigoBarra = If(rl.cod_bar, ""), .v_CodProducto = If(rl.cod_bar, ""), .vCodBarProvCatalogo = If(rl.vCodBarProvCatalogo, ""),
                .v_CantidadPendienteFacturaLinea = rl.v_CantidadPendienteFacturaLinea, .v_CantPendienteIngr = 0D, .vAdicOrden = rl.vAdicOrden,
                .DepositoOrigenNombre = rl.v_DepositoEmpresaSucursalOrigen, .DepositoDestinoNombre = destino.v_DepositoEmpresaSucursalDestino})
        Next
        Return res
    End Function
#End Region

End Class
