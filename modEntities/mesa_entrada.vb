''' <summary>An entry of goods at the front desk (a consignment note, guía), with one line per supplier voucher.</summary>
Public Class mesa_entrada
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nro_guia As String
    Public Property fecha As Date
    Public Property sucursal_id As Integer
    Public Property usuario_id As Integer
    Public Property comunicacion_linea_id As Integer
    Public Property observaciones As String

    Private _lst_MesaEntradaLinea As List(Of mesa_entrada_linea)
    Public Property lst_MesaEntradaLinea As List(Of mesa_entrada_linea)
        Get
            If _lst_MesaEntradaLinea Is Nothing Then
                ' The loop below relies on Adic.Hijos filling the field passed to it with the
                ' lines whose mesa_entrada_id is this id.
                Adic.Hijos(_lst_MesaEntradaLinea, "mesa_entrada_id", id)
                For Each l In _lst_MesaEntradaLinea
                    ' Each line gets this instance as its parent, so its Mesa_entrada getter is
                    ' handed this object through its cached field rather than only the id.
                    l.Mesa_entrada = Me
                Next
            End If
            Return _lst_MesaEntradaLinea
        End Get
        Set(value As List(Of mesa_entrada_linea))
            _lst_MesaEntradaLinea = value
        End Set
    End Property

    Private _Comunicacion_Linea As comunicacion_linea
    Public Property Comunicacion_Linea As comunicacion_linea
        Get
            Return Adic.Relacion(_Comunicacion_Linea, comunicacion_linea_id)
        End Get
        Set(value As comunicacion_linea)
            ' Setting it changes only the cached field, not comunicacion_linea_id.
            _Comunicacion_Linea = value
        End Set
    End Property

End Class
