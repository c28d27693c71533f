''' <summary>The cash box (caja) of a branch and its operations.</summary>
Public Class ClsCaja
    Inherits ClsMain

    ''' <summary>
    ''' The operation of the branch's cash box that a movement made now falls in: the latest one
    ''' still open (not closed) of a cash box of <paramref name="sucursal"/>. Nothing when none is
    ''' open, so that nothing is moved through a closed cash box.
    ''' </summary>
    Public Shared Function OperacionQueAfectaACaja(sucursal As sucursal) As caja_operacion
        Dim lst = EntidadBase.ListarTrn(Of caja_operacion)(
            "SELECT o.* FROM caja_operacion o LEFT JOIN caja c ON c.id = o.caja_id WHERE (o.sucursal_id = @suc OR c.sucursal_id = @suc) AND o.cierre IS NULL ORDER BY o.apertura DESC, o.id DESC LIMIT 1",
            ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn, "@suc", sucursal.id)
        Return lst.FirstOrDefault
    End Function

End Class
