''' <summary>
''' Saves or deletes a cost centre, keeping its linked entity record in step: the entity takes the
''' centre's name as its surname and is saved first, so its id can be stored on the centre.
''' </summary>
Public Class ClsCentroCostos
    Inherits modEntities.ClsMain
    Private _CentroCostos As modEntities.centro_costo
    Public Property CentroCostos As modEntities.centro_costo
        Get
            If _CentroCostos Is Nothing Then
                _CentroCostos = New modEntities.centro_costo
            End If
            Return _CentroCostos
        End Get
        Set(value As modEntities.centro_costo)
            _CentroCostos = value
        End Set
    End Property
    Public Sub PersistirCentroCostos()
        With CentroCostos
            If .EstadoFila = "D" Then
                .Delete(getConn, gettrn)
            Else
                .Entidad.apellido = .nombre
                ' Branch locality and the fixed observation are set only when the entity is new.
                If .Entidad.id = 0 Then
                    .Entidad.localidad_id = modEntities.ClsVariablesSesion.Instancia.Sucursal.localidad_id
                    .Entidad.observacion = "CENTRO DE COSTOS"
                End If
                .Entidad.sexo = "Masculino"
                ' The entity is saved first so the id it returns is stored on the centre before
                ' the centre is saved.
                .entidad_id = .Entidad.InsertUpdate(getConn, gettrn)
                .InsertUpdate(getConn, gettrn)
            End If
        End With
    End Sub
End Class
