''' <summary>A line of a goods entry: a supplier's voucher, the goods, and the quantities registered and really received.</summary>
Public Class mesa_entrada_linea
    Inherits EntidadBase

    Public Property id As Integer
    Public Property mesa_entrada_id As Integer
    Public Property proveedor_id As Integer
    Public Property producto_id As Integer
    Public Property nro_comprobante As String
    Public Property mercaderia As String
    Public Property cantidad_registrada As Decimal
    Public Property cantidad_real As Decimal
    Public Property observaciones As String

    Private _Mesa_entrada As mesa_entrada
    Public Property Mesa_entrada As mesa_entrada
        Get
            ' Resolved through Adic.Relacion from the cached field and mesa_entrada_id;
            ' mesa_entrada's line list fills that field with itself. The setters here change only
            ' fields, never the ids.
            Return Adic.Relacion(_Mesa_entrada, mesa_entrada_id)
        End Get
        Set(value As mesa_entrada)
            _Mesa_entrada = value
        End Set
    End Property

    Private _Proveedor As proveedor
    Public Property Proveedor As proveedor
        Get
            Return Adic.Relacion(_Proveedor, proveedor_id)
        End Get
        Set(value As proveedor)
            _Proveedor = value
        End Set
    End Property

    Private _Producto As producto
    Public Property Producto As producto
        Get
            Return Adic.Relacion(_Producto, producto_id)
        End Get
        Set(value As producto)
            _Producto = value
        End Set
    End Property

    Private _lst_MesaEntradaMoneda As List(Of mesa_entrada_moneda)
    ''' <summary>The amounts of the voucher, one per currency.</summary>
    Public Property lst_MesaEntradaMoneda As List(Of mesa_entrada_moneda)
        Get
            If _lst_MesaEntradaMoneda Is Nothing Then
                ' Loaded only the first time, while the field is Nothing; the loop relies on
                ' Adic.Hijos having filled it with the amounts whose mesa_entrada_linea_id is this
                ' id.
                Adic.Hijos(_lst_MesaEntradaMoneda, "mesa_entrada_linea_id", id)
                For Each m In _lst_MesaEntradaMoneda
                    ' Links each amount back to this line, the same way mesa_entrada links its
                    ' lines.
                    m.Mesa_entrada_linea = Me
                Next
            End If
            Return _lst_MesaEntradaMoneda
        End Get
        Set(value As List(Of mesa_entrada_moneda))
            _lst_MesaEntradaMoneda = value
        End Set
    End Property

    Private _lst_MesaEntradaSeguimiento As List(Of mesa_entrada_seguimiento)
    Public Property lst_MesaEntradaSeguimiento As List(Of mesa_entrada_seguimiento)
        Get
            ' Unlike the amount list, this getter calls Adic.Hijos on every read, returns its
            ' result directly and sets no parent link on the steps.
            Return Adic.Hijos(_lst_MesaEntradaSeguimiento, "mesa_entrada_linea_id", id)
        End Get
        Set(value As List(Of mesa_entrada_seguimiento))
            _lst_MesaEntradaSeguimiento = value
        End Set
    End Property

End Class
