''' <summary>Relations between product models (modelo) and products (producto_modelo).</summary>
Public Class ClsProductoModelo
    Inherits ClsMain

    ''' <summary>
    ''' LstModelo and LstProducto feed the grids through CargarModelos and CargarProductos. The two
    ''' Seleccionados lists are filled by the caller and read only by EliminarAsociacion.
    ''' </summary>
    Public Property LstModelo As New List(Of modelo)
    Public Property LstProducto As New List(Of producto)
    Public Property LstProductosSeleccionados As New List(Of producto)
    Public Property LstModelosSeleccionados As New List(Of modelo)

    Public Sub CargarModelos()
        LstModelo = EntidadBase.Listar(Of modelo)("SELECT * FROM modelo ORDER BY nombre", getConn)
    End Sub

    Public Sub CargarProductos()
        LstProducto = EntidadBase.Listar(Of producto)("SELECT * FROM producto ORDER BY descripcion", getConn)
    End Sub

    ''' <summary>Relates every product of <paramref name="filasProductos"/> to every model of <paramref name="filasModelos"/> (the relations already there stay).</summary>
    Public Sub PersistirRelacion(filasModelos As DataGridViewSelectedRowCollection, filasProductos As DataGridViewSelectedRowCollection)
        ' Each selected row is turned back into the object it is bound to.
        Dim modelos = (From r As DataGridViewRow In filasModelos Select CType(r.DataBoundItem, modelo)).ToList
        Dim productos = (From r As DataGridViewRow In filasProductos Select CType(r.DataBoundItem, producto)).ToList
        Relacionar(modelos, productos)
    End Sub

    ''' <summary>The child models (<paramref name="filasHijos"/>) inherit the products of the parent models (<paramref name="filasPadres"/>).</summary>
    Public Sub PersistirHerencia(filasPadres As DataGridViewSelectedRowCollection, filasHijos As DataGridViewSelectedRowCollection)
        Dim hijos = (From r As DataGridViewRow In filasHijos Select CType(r.DataBoundItem, modelo)).ToList
        ' Union of the parents' products by id; parents with {1, 2} and {2, 3} give {1, 2, 3}.
        Dim productos As New List(Of producto)
        For Each r As DataGridViewRow In filasPadres
            For Each p In CType(r.DataBoundItem, modelo).v_lstProductos
                If Not productos.Exists(Function(x) x.id = p.id) Then productos.Add(p)
            Next
        Next
        Relacionar(hijos, productos)
    End Sub

    Private Sub Relacionar(modelos As List(Of modelo), productos As List(Of producto))
        ' One transaction covers every pair, so a failed insert undoes all inserts of this call
        ' and the error is rethrown.
        Dim trn = IniciarTrn()
        Try
            For Each m In modelos
                For Each p In productos
                    ' Pairs already related are skipped. For 2 models × 3 products with one pair
                    ' already present, 5 rows are inserted.
                    If EntidadBase.Escalar("SELECT id FROM producto_modelo WHERE modelo_id = @m AND producto_id = @p LIMIT 1", getConn, trn, "@m", m.id, "@p", p.id) Is Nothing Then
                        Dim pm As New producto_modelo With {.modelo_id = m.id, .producto_id = p.id}
                        pm.Insert(getConn, trn)
                    End If
                Next
                ' Reset inside the transaction, so models processed before a rollback are still
                ' left reset.
                m.v_lstProductos = Nothing
            Next
            trn.Commit()
        Catch
            trn.Rollback()
            Throw
        End Try
        ' Reached only after the commit; on failure the exception skips this.
        For Each p In productos
            p.v_lstModelos = Nothing
        Next
        ' The grids show the objects of LstModelo and LstProducto, which may not be the ones handed in.
        LstModelo.FindAll(Function(x) modelos.Exists(Function(m) m.id = x.id)).ForEach(Sub(x) x.v_lstProductos = Nothing)
        ' Matching is by id, not by reference.
        LstProducto.FindAll(Function(x) productos.Exists(Function(p) p.id = x.id)).ForEach(Sub(x) x.v_lstModelos = Nothing)
    End Sub

    ''' <summary>Removes the relations between the selected models and the selected products.</summary>
    Public Sub EliminarAsociacion()
        ' Every selected model × selected product pair is deleted. Empty selections delete nothing
        ' but still open and commit a transaction.
        Dim trn = IniciarTrn()
        Try
            For Each m In LstModelosSeleccionados
                For Each p In LstProductosSeleccionados
                    ' A pair that is not related matches no rows and is simply skipped.
                    EntidadBase.Ejecutar("DELETE FROM producto_modelo WHERE modelo_id = @m AND producto_id = @p", getConn, trn, "@m", m.id, "@p", p.id)
                Next
                m.v_lstProductos = Nothing
            Next
            trn.Commit()
        Catch
            trn.Rollback()
            Throw
        End Try
        For Each p In LstProductosSeleccionados
            p.v_lstModelos = Nothing
        Next
        ' Same id-based refresh of the grid objects as in Relacionar.
        LstModelo.FindAll(Function(x) LstModelosSeleccionados.Exists(Function(m) m.id = x.id)).ForEach(Sub(x) x.v_lstProductos = Nothing)
        LstProducto.FindAll(Function(x) LstProductosSeleccionados.Exists(Function(p) p.id = x.id)).ForEach(Sub(x) x.v_lstModelos = Nothing)
    End Sub

End Class
