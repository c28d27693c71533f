Imports modEntities
Imports modEstilos

Public Class DlgDatosContratacionOC
    'orden de compra
    Private ReadOnly OrdenDeCompra As ordencompra
    Private ReadOnly AlicuotasSellado As Decimal()
    'Tipo de Operacion
    Private ReadOnly TipoOperacion As String
    'Constantes
    Private Const LARGO_MAXIMO_ADICIONALES As Integer = 600

    Public Sub New(ByVal oc As ordencompra, Optional ByVal recalcularSellado As Boolean = True)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        OrdenDeCompra = oc
        'Las alícuotas de sellado se cargan desde la orden de compra, o se calculan nuevas si no existían.
        AlicuotasSellado = If(recalcularSellado, Nothing, oc.vAlicuotasSelladoGuardadas)
        ' No saved rates, or a recalculation, means the rates come from the order total.
        If AlicuotasSellado Is Nothing Then AlicuotasSellado = ordencompra.GetAlicuotasSelladoPorMil(oc.v_total)

        'El tipo de operación se calcula en base al total (si se pide recalcular el sellado, porque es un tipo distinto
        'al que se completó originalmente).
        TipoOperacion = If(recalcularSellado, "", oc.vTipoOperacion)
        ' A saved type that is not in the list is replaced by the one derived from the total.
        If Not ordencompra.vListaTiposOperacion.Contains(TipoOperacion) Then TipoOperacion = ordencompra.GetTipoOperacionPorImporte(oc.v_total)
    End Sub


    Private Sub DlgDatosContratacionOC_Load(sender As Object, e As EventArgs) Handles Me.Load
        'aplicar preferencias de color y tipo de letra al formulario
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        lblTipoOperacionValor.Text = TipoOperacion
        With OrdenDeCompra
            txtNroConcurso.Text = .vNroConcurso
            txtDisposicionInterna.Text = .vDisposicionInterna
            txtPlazoEntrega.Text = .vPlazoEntrega
            txtLugarEntrega.Text = .vLugarEntrega
        End With
        lblSellado.Text = "Sellado:" & vbNewLine & String.Join(vbNewLine, ordencompra.GetRenglonesSellado(OrdenDeCompra.v_total, AlicuotasSellado))

        MostrarNumeroSegunTipo()

        AjustarTamanio()
    End Sub

    ''' <summary>
    ''' El constructor (el desiger, en realidad) asume que el formulario se muestra con un texto.
    ''' Pero el tamaño cambia un poco porque el texto ocupa más lugar con distintas fuentes (en pantallas de alta resolución).
    ''' Esto lo ajusta para ocupar menos espacio en vertical.
    ''' El ancho viene bien como lo ajusta el diseñador (para que tenga espacio extra).
    ''' </summary>
    Private Sub AjustarTamanio()
        tlpDatos.PerformLayout()
        Dim extraVertical = 0
        For Each ctrl As Control In Controls
            ' Bottom-docked controls outside tlpDatos add their height to the space needed.
            If ctrl IsNot tlpDatos AndAlso ctrl.Dock = DockStyle.Bottom Then extraVertical += ctrl.Height
        Next
        ' AutoSize is turned off so that GrowAndShrink does not override the ClientSize set below.
        AutoSize = False
        ClientSize = New Size(tlpDatos.Left + tlpDatos.PreferredSize.Width + Padding.Right,
                              tlpDatos.Top + tlpDatos.PreferredSize.Height + Padding.Bottom + extraVertical)
    End Sub

    Private Sub MostrarNumeroSegunTipo()
        Dim esConcursoPrecio = TipoOperacion = "CONCURSO DE PRECIOS"
        lblNroConcurso.Visible = esConcursoPrecio
        txtNroConcurso.Visible = esConcursoPrecio
        ' A hidden number is cleared so that a value left from another operation type is not
        ' saved.
        If Not esConcursoPrecio Then txtNroConcurso.Text = ""

        Dim esDispInt = TipoOperacion = "DISPOSICION INTERNA"
        lblDisposicionInterna.Visible = esDispInt
        txtDisposicionInterna.Visible = esDispInt
        If Not esDispInt Then txtDisposicionInterna.Text = ""
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' Captured before any field is assigned so the length check can restore it.
        Dim adicionalesOriginal = OrdenDeCompra.adicionales

        With OrdenDeCompra
            .vTipoOperacion = TipoOperacion
            .GuardarAlicuotasSellado(AlicuotasSellado)
            .vNroConcurso = txtNroConcurso.Text
            .vDisposicionInterna = txtDisposicionInterna.Text
            .vDecretoAutorizacion = "" 'ya no se usa decreto de autorización
            .vPlazoEntrega = txtPlazoEntrega.Text
            .vLugarEntrega = txtLugarEntrega.Text
        End With

        ' The check runs after the assignments because it measures adicionales once they are made.
        ' On overflow only adicionales is put back, and the dialog stays open.
        If If(OrdenDeCompra.adicionales, "").Length > LARGO_MAXIMO_ADICIONALES Then
            OrdenDeCompra.adicionales = adicionalesOriginal
            MessageBox.Show("Los datos ingresados son demasiado largos para guardarse. Acorte alguno de los textos (por ejemplo el lugar o el plazo de entrega).", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' btnAceptar has no DialogResult of its own, so the dialog closes with OK only after the
        ' length check passes.
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
