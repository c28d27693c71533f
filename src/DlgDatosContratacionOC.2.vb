Imports System.ComponentModel
Imports modEntities
Imports modEstilos

Public Class DlgDatosContratacionOC

   ''' <summary>
   ''' Constructor.
   ''' </summary>
   ''' <param name="oc">Orden de compra en la que se cargarán y guardarán datos.</param>
   Public Sub New(oc As ordencompra, Optional recalcularSellado As Boolean = True)
      ' Esta llamada es exigida por el diseñador.
      InitializeComponent()

      ' Añada cualquier inicialización después de la llamada a InitializeComponent().
      OrdenCompra = oc
      ' Stored rates are used only when recalculation is off and some were saved; otherwise they
      ' are computed from the order total.
      AlicuotasSellado = If(recalcularSellado, Nothing, oc.vAlicuotasSelladoGuardadas)
      If AlicuotasSellado Is Nothing Then
         AlicuotasSellado = ordencompra.GetAlicuotasSelladoPorMil(oc.v_total)
      End If
   End Sub

   Private Sub DlgDatosContratacionOC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

      ' Agregar los tipos de operación y seleccionar el que corresponde (si existe)
      Dim tipos As New List(Of String) From {""}
      tipos.AddRange(ordencompra.vListaTiposOperacion)
      cbxTipoOperacion.DataSource = tipos
      With OrdenCompra
         ' A stored type not in the list leaves the blank entry selected.
         If tipos.Contains(.vTipoOperacion) Then
            cbxTipoOperacion.SelectedItem = .vTipoOperacion
         End If
         txtNroConcurso.Text = .vNroConcurso
         txtDisposicionInterna.Text = .vDisposicionInterna
         txtDecreto.Text = .vDecretoAutorizacion
         txtPlazoEntrega.Text = .vPlazoEntrega
         txtLugarEntrega.Text = .vLugarEntrega
      End With

      ' Sellado
      lblSellado.Text = "Sellado:" + vbNewLine + String.Join(vbNewLine, ordencompra.GetRenglonesSellado(OrdenCompra.v_total, AlicuotasSellado))

      ActualizarConcurso()

      AjustarTamanio()
   End Sub

   Private Sub AjustarTamanio()
      tlpDatos.PerformLayout()

      ' Sumar las alturas de los controles acoplados abajo
      Dim parentsHeight = 0
      For Each child As Control In Me.Controls
         If child IsNot tlpDatos AndAlso child.Dock = DockStyle.Bottom Then
            parentsHeight += child.Height
         End If
      Next

      ' Auto sizing is turned off so it does not override the ClientSize set below.
      Me.AutoSize = False
      ' With the designer values, the width is 12 + 560 + 12 = 584.
      Me.ClientSize = New Size(tlpDatos.Left + tlpDatos.PreferredSize.Width + Me.Padding.Right,
                               tlpDatos.Top + tlpDatos.PreferredSize.Height + Me.Padding.Bottom + parentsHeight)
   End Sub

   Private Sub cbxTipoOperacion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTipoOperacion.SelectedIndexChanged
      ActualizarConcurso()
      If Me.Visible Then AjustarTamanio()
   End Sub

   ''' <summary>
   ''' Actualiza el campo "Nro concurso" basado en el tipo de operación seleccionada.
   ''' </summary>
   Private Sub ActualizarConcurso()
      ' SelectedItem can be Nothing before binding, so it is treated like the blank first entry.
      Dim item As String = If(cbxTipoOperacion.SelectedItem, "").ToString()
      Dim esConcurso As Boolean = item = "CONCURSO DE PRECIOS"
      lblNroConcurso.Visible = esConcurso
      txtNroConcurso.Visible = esConcurso
      ' Clearing the hidden number means a tender number is never saved for another operation
      ' type.
      If Not esConcurso Then txtNroConcurso.Text = ""
   End Sub

   ''' <summary>
   ''' Cierra el formulario validando y guardando los datos ingresados en la orden de compra.
   ''' </summary>
   Private Sub btnAceptar_Click(sender As Object, e As System.EventArgs) Handles btnAceptar.Click
      ' The original text is kept before any field is assigned, so it can be put back if the
      ' combined result is too long.
      Dim adicionalesOriginales As String = OrdenCompra.adicionales
      With OrdenCompra
         .vTipoOperacion = If(cbxTipoOperacion.SelectedItem, "").ToString()
         .GuardarAlicuotasSellado(AlicuotasSellado)
         .vNroConcurso = txtNroConcurso.Text
         .vDisposicionInterna = txtDisposicionInterna.Text
         .vDecretoAutorizacion = txtDecreto.Text
         .vPlazoEntrega = txtPlazoEntrega.Text
         .vLugarEntrega = txtLugarEntrega.Text
      End With
      ' The length is checked after every field is assigned, so the 600-character limit applies to
      ' the combined text, not to each box.
      If If(OrdenCompra.adicionales, "").Length > LARGO_MAXIMO_ADICIONALES Then
         ' Texto demasiado largo para meter al campo "adicionales".
         OrdenCompra.adicionales = adicionalesOriginales
         MessageBox.Show("Los datos ingresados son demasiado largos para guardarse. Acorte alguno de los textos (por ejemplo el lugar o el plazo de entrega).", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
         Return
      End If

      ' Validaciones pasaron => la orden es válida => cerrar formulario aceptando.
      DialogResult = DialogResult.OK
      Me.Close()
   End Sub

   Private ReadOnly OrdenCompra As ordencompra
   Private ReadOnly AlicuotasSellado As Decimal()
   Private Const LARGO_MAXIMO_ADICIONALES As Integer = 600
End Class
