''' <summary>Payments received or made through the treasury.</summary>
Public Class ClsPago
    Inherits ClsMain

    ''' <summary>
    ''' Remembers <paramref name="posnet_id"/> as the card terminal last used in the session's
    ''' branch (setting "ULTIMO POSNET SUCURSAL &lt;id&gt;"), so the next card payment starts from it.
    ''' </summary>
    Public Shared Sub GuardarUltimoPosnet(posnet_id As Integer)
        Dim nombre = "ULTIMO POSNET SUCURSAL " & ClsVariablesSesion.Instancia.Sucursal.id
        parametro.GetValor(nombre, posnet_id, "Último posnet usado en la sucursal.")
        EntidadBase.Ejecutar("UPDATE parametro SET valor = @v WHERE nombre = @n", ClsVariablesSesion.Instancia.getConn, ClsVariablesSesion.Instancia.getTrn,
                             "@v", CStr(posnet_id), "@n", nombre)
    End Sub

End Class
