' Loads a branch's received delivery notes for a date range and builds a flat, sorted product view
' of the lines of whichever Remito is currently set. CargarLstRemitosIngreso replaces
' lstRemitosIngreso. getRemitoLineasAgrupado reads Remito.lst_RemitoLinea, fills each line's
' Producto_Stk from one batch load, and then projects display rows. The three properties create an
' empty object on first read, so their getters never return Nothing.
Imports modEntities

Public Class ClsRemitosIngreso
    Inherits ClsMain

    Private _Proveedor As proveedor
    Public Property Proveedor As proveedor
        Get
            If _Proveedor Is Nothing Then _Proveedor = New proveedor
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _Remito As remito
    Public Property Remito As remito
        Get
            If _Remito Is Nothing Then _Remito = New remito
            Return _Remito
        End Get
        Set(ByVal value As remito)
            _Remito = value
        End Set
    End Property

    Private _lstRemitosIngreso As List(Of remito)
    Public Property lstRemitosIngreso As List(Of remito)
        Get
            If _lstRemitosIngreso Is Nothing Then _lstRemitosIngreso = New List(Of remito)
            Return _lstRemitosIngreso
        End Get
        Set(ByVal value As List(Of remito))
            _lstRemitosIngreso = value
        End Set
    End Property

    Public Sub CargarLstRemitosIngreso(desde As Date, hasta As Date, sucursal_id As Integer)
        lstRemitosIngreso = remito.FillListByRemitosRecibidos(desde, hasta, True, sucursal_id, False)
    End Sub

    Public Function getRemitoLineasAgrupado()
        Dim lstProdStk As New List(Of producto_stk)
        ' Stock ids are deduplicated so FillListByIds runs once for all distinct stock items, and
        ' each line then picks its match by id.
        Dim lstIdProdStk = (From rl In Remito.lst_RemitoLinea Select rl.producto_stk_id Distinct).ToList
        lstProdStk = producto_stk.FillListByIds(lstIdProdStk, getConn)

        For Each rl As remito_linea In Remito.lst_RemitoLinea
            rl.Producto_Stk = lstProdStk.Find(Function(x) x.id = rl.producto_stk_id)
        Next

        ' Each line gives exactly one row and nothing is merged. costoTotal is cantidad times
        ' costo, so 3 units at 10 give 30. foto is the first stored photo, or Nothing when the
        ' stock item has none.
        Return (From rl In Remito.lst_RemitoLinea
                Select cod_bar = rl.Producto_Stk.cod_bar,
                descripcion = rl.Producto_Stk.descripcion,
                costo = rl.Producto_Stk.costo,
                costoTotal = rl.cantidad * rl.Producto_Stk.costo,
                precio = rl.Producto_Stk.precio,
                cantidad = rl.cantidad,
                foto = If(rl.Producto_Stk.lst_Foto.Count > 0, rl.Producto_Stk.lst_Foto.First.foto, Nothing)
                ).OrderBy(Function(b) b.cod_bar).ThenBy(Function(b) b.descripcion).ThenBy(Function(b) b.costo).ThenBy(Function(b) b.costoTotal).ThenBy(Function(b) b.precio).ThenBy(Function(b) b.cantidad).ToList

    End Function
End Class
