''' <summary>Products grouped to share price components (producto_grupo).</summary>
Public Class ClsProductoGrupo
    Inherits ClsMain

    ''' <summary>
    ''' The other active members of <paramref name="producto"/>'s cost-component group that are not
    ''' in <paramref name="lstYaIncluidos"/>, loaded, with the group's shared components copied from
    ''' <paramref name="producto"/> (same type, price list and company), so that they are
    ''' recalculated together. When <paramref name="soloTiposIndicados"/> is True only the types in
    ''' the group's vListaTipoProdCalculoActualizar are copied; otherwise every type the group
    ''' shares (componentes_actualizables).
    ''' </summary>
    Public Shared Function ObtenerProdParaActualizar(producto As producto, lstYaIncluidos As List(Of producto), soloTiposIndicados As Boolean) As List(Of producto)
        Dim lst As New List(Of producto)
        Dim grupo = producto.vGrupoComponenteCosto
        If grupo Is Nothing OrElse grupo.id = 0 Then Return lst

        Dim tipos As List(Of String)
        If soloTiposIndicados Then
            tipos = grupo.vListaTipoProdCalculoActualizar.Select(Function(t) (t.tipo & "").ToUpper).ToList
        Else
            tipos = grupo.vlstComponentesGrupoActualizables
        End If

        Dim conn = ClsVariablesSesion.Instancia.getConn
        Dim lineas = producto_grupo_linea.FillListByParameters(conn, New List(Of Integer) From {grupo.id}, Nothing)
        For Each l In lineas
            If l.producto_id = producto.id Then Continue For
            If lstYaIncluidos IsNot Nothing AndAlso lstYaIncluidos.Exists(Function(x) x.id = l.producto_id) Then Continue For
            If lst.Exists(Function(x) x.id = l.producto_id) Then Continue For
            Dim miembro As New producto
            If Not miembro.Cargar(l.producto_id, conn, ClsVariablesSesion.Instancia.getTrn) Then Continue For
            miembro.listaPrecioId = producto.listaPrecioId
            ' Like the product, the member keeps only the components of the lists being written.
            Dim listas = producto.lstProductoCalculo.Select(Function(x) x.lista_precio_id).Distinct.ToList
            miembro.lstProductoCalculo = miembro.lstProductoCalculo.FindAll(Function(x) listas.Contains(x.lista_precio_id))

            For Each pc In producto.lstProductoCalculo.Where(Function(x) tipos.Contains((x.Tipo_producto_calculo.tipo & "").ToUpper)).ToList
                Dim propio = miembro.lstProductoCalculo.Find(Function(x) x.tipo_producto_calculo_id = pc.tipo_producto_calculo_id AndAlso
                                                                   x.lista_precio_id = pc.lista_precio_id AndAlso x.empresa_id = pc.empresa_id)
                If propio Is Nothing Then
                    propio = pc.Clone
                    propio.id = 0
                    propio.producto_id = miembro.id
                    miembro.lstProductoCalculo.Add(propio)
                Else
                    propio.importe = pc.importe
                    propio.moneda_id = pc.moneda_id
                    propio.texto = pc.texto
                    propio.proveedor_id = pc.proveedor_id
                    propio.adicionales = pc.adicionales
                End If
                propio.fechahora = pc.fechahora
            Next
            lst.Add(miembro)
        Next
        Return lst
    End Function

End Class
