' Stand-in: another module's screen (modTesoreria) that modCompras only opens. A picker: it lists
' the cheques it picks from and returns the chosen one in Tag (a List(Of cheque) when several are
' chosen).
Public Class DlgCheque
    Inherits modStock.FrmSustituto

    ''' <summary>
    ''' Picks among the cheques given to the supplier (their latest movement went to it), leaving
    ''' out <paramref name="lstExcluir"/>, only the rejected ones when soloRechazados. The flags
    ''' propios/terceros are the real screen's filters; this stand-in does not use them.
    ''' </summary>
    Public Sub New(proveedor As proveedor, lstExcluir As List(Of cheque), propios As Boolean, terceros As Boolean, soloRechazados As Boolean, sesion As ClsVariablesSesion, multiple As Boolean)
        esSelector = True
        seleccionMultiple = multiple
        Dim lst = EntidadBase.Listar(Of cheque)("SELECT c.* FROM cheque c WHERE (SELECT IF(e.efecto = 'INGRESO', 0, m.entidad_id) FROM cheque_movimiento m LEFT JOIN movimiento_estado e ON e.id = m.movimiento_estado_id WHERE m.cheque_id = c.id ORDER BY m.fechahora DESC, m.id DESC LIMIT 1) = @ent ORDER BY c.vencimiento, c.nro_cheque",
                                                sesion.getConn, "@ent", proveedor.entidad_id)
        If soloRechazados Then lst = lst.FindAll(Function(c) c.vRechazado)
        Excluir(lst, lstExcluir)
        MostrarDatos("Cheques entregados al proveedor", "Proveedor", proveedor, "Ya cargados", lstExcluir)
        MostrarFilas(lst, "nro_cheque", "v_Banco", "importe", "vencimiento", "id")
    End Sub

    ''' <summary>
    ''' Picks among the cheques in the branch's portfolio, leaving out <paramref name="lstExcluir"/>.
    ''' The flags terceros/propios are the real screen's filters; this stand-in does not use them.
    ''' </summary>
    Public Sub New(multiple As Boolean, sesion As ClsVariablesSesion, lstExcluir As List(Of cheque), terceros As Boolean, propios As Boolean)
        esSelector = True
        seleccionMultiple = multiple
        Dim lst = cheque.FillListByNro("", 0, "", False, sesion.Sucursal.id, 0).FindAll(Function(c) c.vEnCartera)
        Excluir(lst, lstExcluir)
        MostrarDatos("Cheques en cartera", "Sucursal", sesion.Sucursal, "Ya cargados", lstExcluir)
        MostrarFilas(lst, "nro_cheque", "v_Banco", "importe", "vencimiento", "id")
    End Sub

    Private Shared Sub Excluir(lst As List(Of cheque), lstExcluir As List(Of cheque))
        If lstExcluir IsNot Nothing Then lst.RemoveAll(Function(c) lstExcluir.Exists(Function(x) x IsNot Nothing AndAlso x.id = c.id))
    End Sub

    Protected Overrides Function Elegido(elegidos As List(Of Object)) As Object
        If seleccionMultiple AndAlso elegidos.Count > 1 Then Return elegidos.Cast(Of cheque).ToList
        Return elegidos.First
    End Function

End Class
