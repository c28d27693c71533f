' Saves or deletes a centro_costo and its linked Entidad row through getConn and gettrn.
Option Strict Off
Imports modEntities
Public Class ClsCentroCostos
    Inherits ClsMain

    '*************************
    '* Declaración de Entidades
    '*
    Private _CentroCostos As centro_costo
    Public Property CentroCostos() As centro_costo
        Get
            ' Lazily creates an empty centro_costo, so the first read never returns Nothing.
            If _CentroCostos Is Nothing Then
                _CentroCostos = New centro_costo
            End If
            Return _CentroCostos
        End Get
        Set(ByVal Value As centro_costo)
            _CentroCostos = Value
        End Set
    End Property

    Public Sub PersistirCentroCostos()
        With CentroCostos

            ' A row flagged "D" is deleted; any other flag goes to insert or update.
            If .EstadoFila = "D" Then
                .Delete(getConn, gettrn)
            Else
                .Entidad.apellido = .nombre
                ' An id of zero means Entidad is unsaved, so it takes the session Sucursal's
                ' localidad_id.
                If .Entidad.id = 0 Then
                    .Entidad.localidad_id = ClsVariablesSesion.Instancia.Sucursal.localidad_id
                    .Entidad.observacion = "CENTRO DE COSTOS"
                End If
                .Entidad.sexo = "Masculino"
                ' Entidad is saved first because its returned id fills entidad_id before the
                ' record itself is written.
                .entidad_id = .Entidad.InsertUpdate(getConn, gettrn)
                .InsertUpdate(getConn, gettrn)
            End If
        End With
    End Sub

End Class
