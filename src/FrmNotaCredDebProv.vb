' FrmNotaCredDebProv: a supplier's credit ("C") or debit ("D") note, under the name Form1 uses.
' It is FrmRegistracionProv_2015 opened for a new "NC COMPRA" / "ND COMPRA" of the supplier,
' conciliated or not, which saves it with its journal entries.
Imports modEntities

Public Class FrmNotaCredDebProv

    Public Sub New(sesion As ClsVariablesSesion, proveedor As proveedor, tipoNota As String, conciliado As Boolean)
        MyBase.New(proveedor, If(tipoNota = "D", "ND COMPRA", "NC COMPRA"), Nothing, conciliado)
        InitializeComponent()
        Text = If(tipoNota = "D", "Nota de Débito de Proveedor", "Nota de Crédito de Proveedor")
    End Sub

End Class
