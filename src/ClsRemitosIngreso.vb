' Loads incoming delivery notes for a date range and branch, and turns the lines of the current
' Remito into sorted display rows. getRemitoLineasAgrupado fetches all distinct stock products of
' those lines in one query and attaches each to its line. It then projects and orders the rows, so
' Remito must be set before calling it.
Imports modEntities

Public Class ClsRemitosIngreso
    Inherits ClsMain

    Private _Proveedor As proveedor
    ''' <summary>
    ''' Proveedor, Remito and lstRemitosIngreso each create an empty instance on first read, so
    ''' callers never get Nothing from them.
    ''' </summary>
    Public Property Proveedor() As proveedor
        Get
            If _Proveedor Is Nothing Then
                _Proveedor = New proveedor
            End If
            Return _Proveedor
        End Get
        Set(ByVal value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _Remito As remito
    Public Property Remito() As remito
        Get
            If _Remito Is Nothing Then
                _Remito = New remito
            End If
            Return _Remito
        End Get
        Set(ByVal value As remito)
            _Remito = value
        End Set
    End Property

    Private _lstRemitosIngreso As List(Of remito)
    Public Property lstRemitosIngreso() As List(Of remito)
        Get
            If _lstRemitosIngreso Is Nothing Then
                _lstRemitosIngreso = New List(Of remito)
            End If
            Return _lstRemitosIngreso
        End Get
        Set(ByVal value As List(Of remito))
            _lstRemitosIngreso = value
        End Set
    End Property

    Public Sub CargarLstRemitosIngreso(desde As Date, hasta As Date, sucursal_id As Integer)
        lstRemitosIngreso = remito.FillListByRemitosRecibidos(desde, hasta, True, sucursal_id, False, Nothing, "")
    End Sub

    Public Function getRemitoLineasAgrupado()
        Dim lstProductos_stk As New List(Of producto_stk)

        lstProductos_stk = producto_stk.FillListByIds(Remito.lst_RemitoLinea.Select(Function(rl) rl.producto_stk_id).Distinct.ToList, getConn)
        For Each rl As remito_linea In Remito.lst_RemitoLinea
            ' Find yields Nothing for an id the query did not return, and the projection below
            ' needs every line to be matched.
            rl.Producto_Stk = lstProductos_stk.Find(Function(x) x.id = rl.producto_stk_id)
        Next

        ' costoTotal is quantity times stock cost, e.g. 3 × 12.50 = 37.50, and foto is the
        ' product's first photo or Nothing when it has none. Rows sort by barcode, and the
        ' remaining columns break ties in order.
        Return (From rl In Remito.lst_RemitoLinea
                Select rl.Producto_Stk.Producto.cod_bar, rl.Producto_Stk.Producto.descripcion, rl.Producto_Stk.costo, costoTotal = rl.cantidad * rl.Producto_Stk.costo, rl.Producto_Stk.precio, rl.cantidad, foto = If(rl.Producto_Stk.Producto.lst_Foto.Count > 0, rl.Producto_Stk.Producto.lst_Foto.First.foto, Nothing)).OrderBy(Function(a) a.cod_bar).ThenBy(Function(a) a.descripcion).ThenBy(Function(a) a.costo).ThenBy(Function(a) a.costoTotal).ThenBy(Function(a) a.precio).ThenBy(Function(a) a.cantidad).ToList
    End Function
End Class
