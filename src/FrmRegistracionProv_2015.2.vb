' Constructors that prepare the shared ClsFacturas instance for registering a supplier purchase
' document, before the form's Inicializar routine runs. Each overload sets the supplier, the
' invoice type, the reconciliation flag and the linked communication on Cls and ClsCom, copies its
' options into the form's flags, and only then calls Inicializar. Afterwards some overloads remove
' line tabs from tbcLineas and rename the form, so the tab set and Me.Name depend on the mode:
' petty cash, credit or debit note, non-real, or services only.
Imports modEntidad
Imports modEntities
Imports modFunciones
Imports System.Data.Entity.Validation
Imports modPermisos
Imports System.Drawing.Printing
Imports modEstilos


Partial Public Class FrmRegistracionProv_2015

    Public Cls As New ClsFacturas
    Public bgsLineas As New BindingSource
    Dim bgsFacturaExtra As New BindingSource(GetType(factura_extra), "")
    Dim bgsFacturaImpueso As New BindingSource(GetType(factura_impuesto), "")
    Dim ClsCom As New modComunicacion.ClsComunicacion
    Dim ClsServ As New modServicios.ClsServicios
    Dim guardar As Boolean = True
    Dim modificar As Boolean = False
    Dim composturas As Boolean = False
    Dim bkpTabs As New List(Of TabPage)
    Dim permitirColores As Boolean = True
    Dim azul As Boolean = False
    Dim duplicarFact As Boolean = False


    'Se utiliza para el scroll de las tabs
    Dim ClsV As New ClsVarios

    Dim min As Int32 = 26
    Dim max As Int32 = 110

    'Se usa para cuando se registra desde la mesa de entrada
    Public Sub New(mesaEntradaLinea As mesa_entrada_linea, conciliado As Boolean, Optional permitirCambiarColor As Boolean = False)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        nombreForm = Me.Name
        Me.Cls.MesaEntradaLinea = mesaEntradaLinea
        Me.Cls.Factura.tipo_factura = "COMPRA"
        Me.Cls.Factura.conciliado = conciliado

        Me.Cls.Proveedor = mesaEntradaLinea.Proveedor
        ' The supplier and the communication come from the entry line and its parent entry, not
        ' from separate parameters.
        ClsCom.Comunicacion_linea.Comunicacion = mesaEntradaLinea.Mesa_entrada.Comunicacion_Linea.Comunicacion

        permitirColores = permitirCambiarColor

        Inicializar()

    End Sub

    Public Sub New(Prov As proveedor, Optional Comunic As comunicacion = Nothing, Optional Conciliado As Boolean = True, Optional cajaChica As Boolean = False)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        nombreForm = Me.Name
        ' nombreForm was copied from the designer name before this point, so renaming Me.Name
        ' below leaves it unchanged. Petty cash shows the payment group and hides the
        ' detailed-payment link.
        gbxFormaPago.Visible = cajaChica
        If cajaChica = True Then
            Me.Name = "FrmGastosCajaChica"
        Else
            Me.Name = "FrmGastos"
        End If
        lklDetallarPago.Visible = Not cajaChica
        Me.Cls.Proveedor = Prov
        Me.Cls.Factura.tipo_factura = "COMPRA"
        ClsCom.Comunicacion_linea.Comunicacion = Comunic
        Me.Cls.Factura.conciliado = Conciliado
        Me.Cls.Factura.v_real = True
        permitirColores = False
        Inicializar()
        ' These removals run after Inicializar and leave this overload without the merchandise,
        ' concept and service tabs.
        tbcLineas.TabPages.Remove(tbpMercaderia)
        tbcLineas.TabPages.Remove(tbpConcepto)
        tbcLineas.TabPages.Remove(tbpServicio)
    End Sub

    Public Sub New(Prov As proveedor, tipoFactura As String, Optional Comunic As comunicacion = Nothing,
                   Optional Conciliado As Boolean = True, Optional Real As Boolean = True, Optional SoloComposturas As Boolean = False, Optional permitirCambiarColor As Boolean = False)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        nombreForm = Me.Name
        Me.Cls.Proveedor = Prov
        Me.Cls.Factura.tipo_factura = tipoFactura

        ' Credit and debit purchase notes get their own form name. Other types keep the designer
        ' name unless a later block renames the form.
        If (tipoFactura = "NC COMPRA" Or tipoFactura = "ND COMPRA") = True Then
            Me.Name = "FrmNotaCDCompra"
        End If
        ClsCom.Comunicacion_linea.Comunicacion = Comunic
        Me.Cls.Factura.conciliado = Conciliado
        Me.Cls.Factura.v_real = Real
        ' azul is the inverse of Real, so Real = False gives azul = True.
        azul = Not Real
        composturas = SoloComposturas
        permitirColores = permitirCambiarColor
        Inicializar()

        If Real = False Then
            pnlRojo.Enabled = False
            pnlVerde.Enabled = False
            Name = "FrmRegistracionOtra"
        End If

        If SoloComposturas Then
            ' Only the service and concept tabs stay, and the service tab is then selected. Name
            ' is overwritten here even if the non-real block already renamed the form.
            For Each tab As Object In tbcLineas.TabPages
                If tab Is tbpServicio = False And tab Is tbpConcepto = False Then
                    tbcLineas.TabPages.Remove(tab)
                End If
            Next
            tbcLineas.SelectedTab = tbpServicio
            Me.Name = "FrmRegistracionServ"
        End If
    End Sub
End Class
