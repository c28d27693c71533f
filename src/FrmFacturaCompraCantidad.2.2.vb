' The form is built three ways: blank for a supplier, on an existing invoice to modify it, or from
' a list of delivery notes whose lines are loaded for invoicing. Each constructor fills the
' invoice and supplier in Cls before calling Inicializar. New invoices are marked "N" and the
' modified one "U".
Imports modEntities
Imports modFunciones
Imports System.Data.SqlClient
Imports System.Media
Imports Microsoft.VisualBasic.ApplicationServices
Imports Telerik.WinControls.UI
Imports modServicios
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates
Imports modComunicacion
Imports System.Web
Imports Telerik.WinControls.Data
Imports modRecursos
Imports modEstilos
Imports modReportes


Partial Public Class FrmFacturaCompraCantidad
    Inherits System.Windows.Forms.Form

    Dim TipoNC As Boolean


    Public Sub New(ByVal Prov As proveedor, Conciliado As Boolean, ByVal VariableSesion As ClsVariablesSesion, Optional esReal As Boolean = True, Optional soloGasto As Boolean = False, Optional pertenece As String = "")

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Cls.Factura.tipo_factura = "COMPRA"
        Cls.Factura.conciliado = Conciliado
        ' "N" marks a new invoice row, while the constructor taking an existing invoice sets "U"
        ' instead.
        Cls.Factura.EstadoFila = "N"c
        Cls.Proveedor = Prov
        Cls.Factura.v_real = esReal

        ' Inicializar runs before soloGastos and perteneceGasto are assigned below.
        Inicializar()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        soloGastos = soloGasto
        perteneceGasto = pertenece
    End Sub

    ''' <summary>
    ''' Get creates an empty moneda on first read, so it never returns Nothing, even after Nothing
    ''' was set.
    ''' </summary>
    Private Property MonedaCarga As moneda
        Get
            If _MonedaCarga Is Nothing Then _MonedaCarga = New moneda
            Return _MonedaCarga
        End Get
        Set(value As moneda)
            _MonedaCarga = value
        End Set
    End Property

    Sub New(ByVal factura As factura, ByVal VariableSesion As ClsVariablesSesion)

        InitializeComponent()


        ' The invoice handed in is assigned directly, without Clone.
        Me.Cls.Factura = factura
        ' First throws if the invoice's entity has no supplier in its list.
        Me.Cls.Proveedor = factura.Entidad.lst_Proveedor.First
        Inicializar()
        ' v_real is set after Inicializar, as the opposite of EsFicticia.
        Me.Cls.Factura.v_real = Not Me.Cls.Factura.EsFicticia
        With Me.Cls.Factura
            Me.Cls.descripcionLog = ("MODIFICACION FACTURA Nro: " + .nro_factura + " " + .fecha.ToShortDateString + ". Proveedor: " + Me.Cls.Proveedor.v_ProveedorAyN + ". Importe: $" + .v_TotalFactura.ToString + ". Observ: " + .observacion)
            .EstadoFila = "U"c
        End With
    End Sub

    Public Sub New(ByVal proveedor As proveedor, ByVal ListaRemito As List(Of remito), ByVal conciliado As Boolean, ByVal VariableSesion As ClsVariablesSesion, Optional ServicioDeCompraMercaderia As Boolean = False, Optional NotaCredito As Boolean = False, Optional agrupado As Boolean = False)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        Cls.lstRemito = ListaRemito
        For Each R As remito In ListaRemito
            ' Each delivery note's lines are appended in list order, so notes with 3 and 2 lines
            ' give 5 lines, the first note's lines first.
            Cls.lstRemitoLinea.AddRange(remito_linea.FillListByRemito(R.id, ClsVariablesSesion.Instancia.getConn))
        Next

        For Each item As remito_linea In Cls.lstRemitoLinea
            ' Each line's partial quantity starts at what is still pending to invoice.
            item.vCantidadPendienteParcialFL = item.v_CantidadPendienteFacturaLinea
        Next

        Me.Agrupa = agrupado

        If NotaCredito Then
            Cls.Factura.tipo_factura = "NC COMPRA"
        Else
            Cls.Factura.tipo_factura = "COMPRA"
        End If
        Cls.Factura.conciliado = conciliado
        Cls.Factura.EstadoFila = "N"c
        Cls.Proveedor = proveedor

        CargarServiocCompraMercaderia = ServicioDeCompraMercaderia

        Inicializar()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub



    Dim tipoServicio As String = "FACTURA"
End Class
