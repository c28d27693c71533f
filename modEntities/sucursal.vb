Public Class sucursal
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property nro As Integer
    Public Property empresa_id As Integer
    Public Property entidad_id As Integer
    Public Property localidad_id As Integer
    Public Property baja As Date
    Public Property pic_icon As Byte()

    Public Function FillBysucursal(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

    Private _Empresa As empresa
    Public Property Empresa As empresa
        Get
            Return Adic.Relacion(_Empresa, empresa_id)
        End Get
        Set(value As empresa)
            _Empresa = value
        End Set
    End Property

    Private _Localidad As localidad
    Public Property Localidad As localidad
        Get
            Return Adic.Relacion(_Localidad, localidad_id)
        End Get
        Set(value As localidad)
            _Localidad = value
        End Set
    End Property

    Private _lst_UsuarioSucursal As List(Of usuario_sucursal)
    ''' <summary>The users assigned to this branch.</summary>
    Public Property lst_UsuarioSucursal As List(Of usuario_sucursal)
        Get
            Return Adic.Hijos(_lst_UsuarioSucursal, "sucursal_id", id)
        End Get
        Set(value As List(Of usuario_sucursal))
            _lst_UsuarioSucursal = value
        End Set
    End Property

    ''' <summary>Company and branch name, as branch lists show them.</summary>
    Public ReadOnly Property v_EmpresaSucursal As String
        Get
            Return Empresa.nombre & " - " & nombre
        End Get
    End Property

    ''' <summary>The ids of the branch's warehouses (through their sectors), comma separated; "" when it has none.</summary>
    Public ReadOnly Property StringIdsDepositosSucursal As String
        Get
            Dim dt = Consultar("SELECT d.id FROM deposito d JOIN sector s ON s.id = d.sector_id WHERE s.sucursal_id = @s ORDER BY d.id",
                               Nothing, Nothing, "@s", id)
            Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        End Get
    End Property

    ''' <summary>
    ''' Fills a combo with the active branches (of the session's company; only those where the user
    ''' may log in when asked), with a "TODAS" row first when asked, and selects the session's branch when asked.
    ''' </summary>
    Public Shared Sub SetComboBox(cbx As Object, Optional agregarTodas As Boolean = False, Optional soloConLogin As Boolean = False,
                                  Optional seleccionarSesion As Boolean = False)
        Dim lst As List(Of sucursal)
        If soloConLogin Then
            lst = ClsEnumerados.Instancia.get_lst_SucursalConLogin(True, False, False)
        Else
            lst = ClsEnumerados.Instancia.lst_SucursalActivas.Where(Function(s) s.empresa_id = ClsVariablesSesion.Instancia.Empresa.id OrElse ClsVariablesSesion.Instancia.Empresa.id = 0).OrderBy(Function(s) s.nombre).ToList
        End If
        If agregarTodas Then lst.Insert(0, New sucursal With {.id = 0, .nombre = "TODAS"})
        cbx.DataSource = Nothing
        cbx.DisplayMember = "nombre"
        cbx.ValueMember = "id"
        cbx.DataSource = lst
        If seleccionarSesion Then cbx.SelectedValue = ClsVariablesSesion.Instancia.Sucursal.id
    End Sub

End Class
