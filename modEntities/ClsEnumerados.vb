''' <summary>
''' The lookup lists of the system (currencies, accounts, payment forms, taxes...), read once from
''' the database on first use and kept for the session. Setting a list to Nothing makes the next
''' read load it again. Also the enumerations that the modules share.
''' </summary>
Public Class ClsEnumerados

    ''' <summary>Why a screen asks its caller to refresh.</summary>
    Public Enum MotivoRefresh
        NINGUNO
        ALTA
        MODIFICACION
        BAJA
        ANULACION
    End Enum

    ''' <summary>Access level of a setting or a permission.</summary>
    Public Enum Acceso
        ''' <summary>
        ''' The explicit values fix each level's number, so adding or reordering members leaves
        ''' existing numbers unchanged.
        ''' </summary>
        LECTURA = 0
        Sistema = 1
        Superusuario = 2
        Desarrollador = 3
        EMPRESA = 4
        Lectura_Escritura_Pantalla = 5
    End Enum

    Private Shared _instancia As ClsEnumerados
    ''' <summary>
    ''' Every cached list lives in instance fields. Setting Instancia to Nothing or to a new object
    ''' therefore drops all of them at once, and each is reloaded on its next read.
    ''' </summary>
    Public Shared Property Instancia As ClsEnumerados
        Get
            If _instancia Is Nothing Then _instancia = New ClsEnumerados
            Return _instancia
        End Get
        Set(value As ClsEnumerados)
            _instancia = value
        End Set
    End Property

    ''' <summary>
    ''' The field is ByRef so that the list loaded here is stored back into the caller's backing
    ''' field. Only Nothing triggers a query. An empty list is kept as it is, so a table with no
    ''' rows is not re-read until the field is set to Nothing. The pars arrive as name/value pairs
    ''' for the SQL.
    ''' </summary>
    Private Shared Function Lista(Of T As {EntidadBase, New})(ByRef campo As List(Of T), sql As String, ParamArray pars() As Object) As List(Of T)
        If campo Is Nothing Then campo = EntidadBase.Listar(Of T)(sql, Nothing, pars)
        Return campo
    End Function

    ''' <summary>
    ''' The session is looked up on every call, but the branch-filtered lists that use it are still
    ''' cached after their first load.
    ''' </summary>
    Private Shared Function Sesion() As ClsVariablesSesion
        Return ClsVariablesSesion.Instancia
    End Function

    Private _lst_Moneda As List(Of moneda)
    ''' <summary>The currencies, the local one (lowest id) first.</summary>
    Public Property lst_Moneda As List(Of moneda)
        Get
            ' Sorting by orden with id as a tie-break lets the orden column decide the order
            ' before the id does.
            Return Lista(_lst_Moneda, "SELECT * FROM moneda ORDER BY orden, id")
        End Get
        Set(value As List(Of moneda))
            _lst_Moneda = value
        End Set
    End Property

    Private _Cuentas As List(Of cuenta)
    ''' <summary>The chart of accounts.</summary>
    Public Property Cuentas As List(Of cuenta)
        Get
            Return Lista(_Cuentas, "SELECT * FROM cuenta ORDER BY id")
        End Get
        Set(value As List(Of cuenta))
            _Cuentas = value
        End Set
    End Property

    Private _lstTipoProductoCalculo As List(Of tipo_producto_calculo)
    Public Property lstTipoProductoCalculo As List(Of tipo_producto_calculo)
        Get
            ' Like the other cached lists, this is read once and then served from the field until
            ' set to Nothing.
            Return Lista(_lstTipoProductoCalculo, "SELECT * FROM tipo_producto_calculo ORDER BY id")
        End Get
        Set(value As List(Of tipo_producto_calculo))
            _lstTipoProductoCalculo = value
        End Set
    End Property

    Private _Formas_Pago As List(Of forma_pago)
    Public Property Formas_Pago As List(Of forma_pago)
        Get
            Return Lista(_Formas_Pago, "SELECT * FROM forma_pago ORDER BY id")
        End Get
        Set(value As List(Of forma_pago))
            _Formas_Pago = value
        End Set
    End Property

    Private _lstFormasPagoSucursal As List(Of forma_pago_sucursal)
    ''' <summary>The payment forms enabled at the session's branch.</summary>
    Public Property lstFormasPagoSucursal As List(Of forma_pago_sucursal)
        Get
            ' The branch id is taken only on the first load. If the session's branch changes
            ' later, this still returns the old branch's payment forms until the property is set
            ' to Nothing.
            Return Lista(_lstFormasPagoSucursal, "SELECT * FROM forma_pago_sucursal WHERE sucursal_id = @s ORDER BY id", "@s", Sesion.Sucursal.id)
        End Get
        Set(value As List(Of forma_pago_sucursal))
            _lstFormasPagoSucursal = value
        End Set
    End Property

    Private _lst_impuesto As List(Of impuesto)
    Public Property lst_impuesto As List(Of impuesto)
        Get
            Return Lista(_lst_impuesto, "SELECT * FROM impuesto ORDER BY id")
        End Get
        Set(value As List(Of impuesto))
            _lst_impuesto = value
        End Set
    End Property

    Private _lst_credDebTipo As List(Of cred_deb_tipo)
    Public Property lst_credDebTipo As List(Of cred_deb_tipo)
        Get
            Return Lista(_lst_credDebTipo, "SELECT * FROM cred_deb_tipo ORDER BY id")
        End Get
        Set(value As List(Of cred_deb_tipo))
            _lst_credDebTipo = value
        End Set
    End Property

    ''' <summary>To whom a credit/debit note type applies.</summary>
    Public ReadOnly Property lst_Cred_Deb_Tipo_Aplicable As List(Of String)
        Get
            ' A new list is built on each read, so a caller may change it without affecting anyone
            ' else.
            Return New List(Of String) From {"PROVEEDOR", "CLIENTE", "AMBOS"}
        End Get
    End Property

    ''' <summary>The kinds of tax note.</summary>
    Public ReadOnly Property lst_tipoImpuesto As List(Of String)
        Get
            ' This list is rebuilt on each read, like the applicable-party list above.
            Return New List(Of String) From {"CREDITO", "DEBITO"}
        End Get
    End Property

    Private _lst_Gasto_tipo As List(Of gasto_tipo)
    Public Property lst_Gasto_tipo As List(Of gasto_tipo)
        Get
            ' Unlike most lists here, this one is sorted by description rather than by id.
            Return Lista(_lst_Gasto_tipo, "SELECT * FROM gasto_tipo ORDER BY descripcion")
        End Get
        Set(value As List(Of gasto_tipo))
            _lst_Gasto_tipo = value
        End Set
    End Property

    Private _lstListaPrecio As List(Of lista_precio)
    Public Property lstListaPrecio As List(Of lista_precio)
        Get
            Return Lista(_lstListaPrecio, "SELECT * FROM lista_precio ORDER BY id")
        End Get
        Set(value As List(Of lista_precio))
            _lstListaPrecio = value
        End Set
    End Property

    Private _lstListaPrecioActivas As List(Of lista_precio)
    ''' <summary>The price lists not taken down (fecha_baja empty or the 1900-01-01 mark).</summary>
    Public Property lstListaPrecioActivas As List(Of lista_precio)
        Get
            ' A fecha_baja at or before the 1900-01-01 mark counts as not taken down, the same as
            ' NULL. Unlike lstListaPrecio, this list leaves the taken-down lists out and is sorted
            ' by orden first.
            Return Lista(_lstListaPrecioActivas, "SELECT * FROM lista_precio WHERE fecha_baja IS NULL OR fecha_baja <= '1900-01-01' ORDER BY orden, id")
        End Get
        Set(value As List(Of lista_precio))
            _lstListaPrecioActivas = value
        End Set
    End Property

    Private _lstCentroCostos As List(Of centro_costo)
    Public Property lstCentroCostos As List(Of centro_costo)
        Get
            Return Lista(_lstCentroCostos, "SELECT * FROM centro_costo ORDER BY nombre")
        End Get
        Set(value As List(Of centro_costo))
            _lstCentroCostos = value
        End Set
    End Property

    Private _lst_Sucursal As List(Of sucursal)
    Public Property lst_Sucursal As List(Of sucursal)
        Get
            Return Lista(_lst_Sucursal, "SELECT * FROM sucursal ORDER BY id")
        End Get
        Set(value As List(Of sucursal))
            _lst_Sucursal = value
        End Set
    End Property

    Private _lst_SucursalActivas As List(Of sucursal)
    ''' <summary>The branches not taken down.</summary>
    Public Property lst_SucursalActivas As List(Of sucursal)
        Get
            ' This uses the same active test as the price lists, applied to the baja column.
            ' lst_Sucursal keeps every branch.
            Return Lista(_lst_SucursalActivas, "SELECT * FROM sucursal WHERE baja IS NULL OR baja <= '1900-01-01' ORDER BY id")
        End Get
        Set(value As List(Of sucursal))
            _lst_SucursalActivas = value
        End Set
    End Property

    ''' <summary>
    ''' The active branches where the session's user may log in (all active ones for none
    ''' assigned), optionally with an "all" row (id 0) first, and of every company or of the session's.
    ''' </summary>
    Public Function get_lst_SucursalConLogin(Optional soloEmpresa As Boolean = True, Optional agregarTodas As Boolean = False, Optional incluirBaja As Boolean = False) As List(Of sucursal)
        ' @baja = 1 turns off the taken-down filter, and @emp = 0 turns off the company filter. A
        ' user with no usuario_sucursal rows passes the NOT EXISTS test and sees every branch. A
        ' user assigned to branches 2 and 5 sees only those two, and only if they also pass the
        ' other filters.
        Dim sql = "SELECT s.* FROM sucursal s WHERE (@baja = 1 OR s.baja IS NULL OR s.baja <= '1900-01-01')" &
                  " AND (@emp = 0 OR s.empresa_id = @emp)" &
                  " AND (NOT EXISTS (SELECT 1 FROM usuario_sucursal u WHERE u.usuario_id = @u)" &
                  "      OR EXISTS (SELECT 1 FROM usuario_sucursal u WHERE u.usuario_id = @u AND u.sucursal_id = s.id))" &
                  " ORDER BY s.nombre"
        ' The result is not cached; each call queries with the session's current company and user.
        Dim l = EntidadBase.Listar(Of sucursal)(sql, Nothing, "@baja", If(incluirBaja, 1, 0),
                                               "@emp", If(soloEmpresa, Sesion.Empresa.id, 0), "@u", Sesion.Usuario.id)
        ' The TODAS row is inserted after the sort, so it always comes first, ahead of the names
        ' ordered by the query.
        If agregarTodas Then l.Insert(0, New sucursal With {.id = 0, .nombre = "TODAS"})
        Return l
    End Function

    Public Function lst_SucursalConLogin(Optional soloEmpresa As Boolean = True, Optional agregarTodas As Boolean = False, Optional incluirBaja As Boolean = False) As List(Of sucursal)
        ' Same result as get_lst_SucursalConLogin, with the same defaults.
        Return get_lst_SucursalConLogin(soloEmpresa, agregarTodas, incluirBaja)
    End Function

    Private _Empresas As List(Of empresa)
    Public Property Empresas As List(Of empresa)
        Get
            Return Lista(_Empresas, "SELECT * FROM empresa ORDER BY id")
        End Get
        Set(value As List(Of empresa))
            _Empresas = value
        End Set
    End Property

    Private _lst_UsuariosSucursalActivos As List(Of usuario)
    ''' <summary>The active users assigned to the session's branch.</summary>
    Public Property lst_UsuariosSucursalActivos As List(Of usuario)
        Get
            ' As with the branch payment forms, the branch id is fixed at the first load until the
            ' property is set to Nothing.
            Return Lista(_lst_UsuariosSucursalActivos,
                         "SELECT u.* FROM usuario u JOIN usuario_sucursal us ON us.usuario_id = u.id" &
                         " WHERE us.sucursal_id = @s AND (u.baja IS NULL OR u.baja <= '1900-01-01') ORDER BY u.apellido, u.nombre",
                         "@s", Sesion.Sucursal.id)
        End Get
        Set(value As List(Of usuario))
            _lst_UsuariosSucursalActivos = value
        End Set
    End Property

    Private _lst_banco_sucursal_cuenta As List(Of banco_sucursal_cuenta)
    Public Property lst_banco_sucursal_cuenta As List(Of banco_sucursal_cuenta)
        Get
            ' This holds every bank account with no filter; lst_CuentasBancarias below narrows
            ' them by company and taken-down date.
            Return Lista(_lst_banco_sucursal_cuenta, "SELECT * FROM banco_sucursal_cuenta ORDER BY id")
        End Get
        Set(value As List(Of banco_sucursal_cuenta))
            _lst_banco_sucursal_cuenta = value
        End Set
    End Property

    ''' <summary>The bank accounts of the session's company that are not taken down.</summary>
    Public ReadOnly Property lst_CuentasBancarias As List(Of banco_sucursal_cuenta)
        Get
            ' This is not cached, so it follows changes to the session's company on every read.
            Return EntidadBase.Listar(Of banco_sucursal_cuenta)(
                "SELECT * FROM banco_sucursal_cuenta WHERE empresa_id = @e AND (baja IS NULL OR baja <= '1900-01-01') ORDER BY id",
                Nothing, "@e", Sesion.Empresa.id)
        End Get
    End Property

    Private _lst_Rubro As List(Of rubro)
    Public Property lst_Rubro As List(Of rubro)
        Get
            Return Lista(_lst_Rubro, "SELECT * FROM rubro ORDER BY id")
        End Get
        Set(value As List(Of rubro))
            _lst_Rubro = value
        End Set
    End Property

    ''' <summary>
    ''' The rubros as a tree: each one followed by its children (rubro_padre_id), depth first, from the
    ''' children of <paramref name="padre"/> (the roots when Nothing); only the active ones when asked.
    ''' </summary>
    Public Function TreeRubros(Optional soloActivos As Boolean = False, Optional padre As rubro = Nothing) As List(Of rubro)
        ' Rows are sorted by description, so siblings come out alphabetically under their parent.
        Dim dt = EntidadBase.Consultar("SELECT * FROM rubro ORDER BY descripcion", Nothing, Nothing)
        ' The parent column is found at run time: rubro_padre_id if present, otherwise padre_id.
        Dim colPadre = If(dt.Columns.Contains("rubro_padre_id"), "rubro_padre_id", "padre_id")
        ' If neither column exists, every row counts as a root with parent 0 and there is no
        ' recursion, so the result is a flat alphabetical list.
        Dim tienePadre = dt.Columns.Contains(colPadre)
        ' The active filter runs before the tree is built. An inactive rubro is left out, and so
        ' is everything beneath it, because children are only reached through their parent.
        Dim filas = dt.Rows.Cast(Of DataRow).Where(Function(r) Not soloActivos OrElse Activa(r)).ToList
        Dim res As New List(Of rubro)
        Dim raiz As Integer = 0
        ' The id is read by reflection. A raiz of 0 means the roots, which are the rows whose
        ' parent is NULL or 0.
        If padre IsNot Nothing Then raiz = CInt(padre.GetType.GetProperty("id").GetValue(padre))
        ' The delegate is declared first so that the lambda assigned to it can call itself.
        Dim agregar As Action(Of Integer, Integer) = Nothing
        agregar = Sub(padreId As Integer, nivel As Integer)
                      ' A NULL parent counts as 0, so those rows are found when padreId is 0.
                      For Each f In filas.Where(Function(r) If(tienePadre AndAlso Not IsDBNull(r(colPadre)), CInt(r(colPadre)), 0) = padreId)
                          Dim r As New rubro
                          r.CargarFila(f)
                          res.Add(r)
                          ' Each child is added right after its parent, giving a depth-first
                          ' order: with A over B over C the result is A, B, C. The depth limit of
                          ' 50 stops the recursion if the parent links form a loop. Rows whose
                          ' chain of parents never reaches raiz are not returned.
                          If tienePadre AndAlso nivel < 50 Then agregar(CInt(f("id")), nivel + 1)
                      Next
                  End Sub
        agregar(raiz, 0)
        Return res
    End Function

    ''' <summary>The rubros of the tree that have no children.</summary>
    Public Function get_TreeRubrosHojas(Optional soloActivos As Boolean = False) As List(Of rubro)
        ' All rubros are read with no activity filter, only to learn which ids are someone's
        ' parent.
        Dim dt = EntidadBase.Consultar("SELECT * FROM rubro", Nothing, Nothing)
        Dim colPadre = If(dt.Columns.Contains("rubro_padre_id"), "rubro_padre_id", "padre_id")
        ' Without a parent column no rubro has children, so the whole list counts as leaves.
        If Not dt.Columns.Contains(colPadre) Then Return TreeRubros(soloActivos)
        ' A rubro counts as a parent even when all its children are inactive. Such a rubro is
        ' still left out as a non-leaf when soloActivos is true.
        Dim padres = New HashSet(Of Integer)(dt.Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r(colPadre))).Select(Function(r) CInt(r(colPadre))))
        ' The tree's depth-first order and its active filter are kept; only rubros that are some
        ' row's parent are removed.
        Return TreeRubros(soloActivos).Where(Function(r) Not padres.Contains(CInt(r.GetType.GetProperty("id").GetValue(r)))).ToList
    End Function

    ''' <summary>A row is active unless its baja / fecha_baja holds a date after 1900-01-01 or its activo is 0.</summary>
    Private Shared Function Activa(r As DataRow) As Boolean
        ' A NULL activo counts as active. Only an explicit false or 0 excludes the row.
        If r.Table.Columns.Contains("activo") AndAlso Not IsDBNull(r("activo")) AndAlso Not CBool(r("activo")) Then Return False
        For Each c In {"baja", "fecha_baja"}
            If r.Table.Columns.Contains(c) AndAlso Not IsDBNull(r(c)) Then
                Dim b = r(c)
                ' Only values of type Date are compared. A date at or before 1900-01-01 keeps the
                ' row active, and any later date excludes it.
                If TypeOf b Is Date AndAlso CDate(b) > New Date(1900, 1, 1) Then Return False
            End If
        Next
        Return True
    End Function

    Private _lst_Sector As List(Of sector)
    Public Property lst_Sector As List(Of sector)
        Get
            Return Lista(_lst_Sector, "SELECT * FROM sector ORDER BY id")
        End Get
        Set(value As List(Of sector))
            _lst_Sector = value
        End Set
    End Property

    Private _lst_Deposito As List(Of deposito)
    Public Property lst_Deposito As List(Of deposito)
        Get
            Return Lista(_lst_Deposito, "SELECT * FROM deposito ORDER BY id")
        End Get
        Set(value As List(Of deposito))
            _lst_Deposito = value
        End Set
    End Property

    ''' <summary>The warehouses of the session's branch (through their sector).</summary>
    Public ReadOnly Property lst_DepositoSucursal As List(Of deposito)
        Get
            ' A warehouse belongs to a branch through its sector, so one whose sector_id matches
            ' no sector is never listed. This is not cached.
            Return EntidadBase.Listar(Of deposito)(
                "SELECT d.* FROM deposito d JOIN sector s ON s.id = d.sector_id WHERE s.sucursal_id = @s ORDER BY d.id",
                Nothing, "@s", Sesion.Sucursal.id)
        End Get
    End Property

    Private _lst_Proveedor As List(Of proveedor)
    Public Property lst_Proveedor As List(Of proveedor)
        Get
            Return Lista(_lst_Proveedor, "SELECT * FROM proveedor ORDER BY razon_social")
        End Get
        Set(value As List(Of proveedor))
            _lst_Proveedor = value
        End Set
    End Property

    Private _Proveedor_Categorias As List(Of proveedor_categoria)
    Public Property Proveedor_Categorias As List(Of proveedor_categoria)
        Get
            Return Lista(_Proveedor_Categorias, "SELECT * FROM proveedor_categoria ORDER BY categoria")
        End Get
        Set(value As List(Of proveedor_categoria))
            _Proveedor_Categorias = value
        End Set
    End Property

    Private _Provincias As List(Of provincia)
    Public Property Provincias As List(Of provincia)
        Get
            Return Lista(_Provincias, "SELECT * FROM provincia ORDER BY nombre")
        End Get
        Set(value As List(Of provincia))
            _Provincias = value
        End Set
    End Property

    Private _lstRetencion As List(Of retencion)
    Public Property lstRetencion As List(Of retencion)
        Get
            Return Lista(_lstRetencion, "SELECT * FROM retencion ORDER BY id")
        End Get
        Set(value As List(Of retencion))
            _lstRetencion = value
        End Set
    End Property

    Private _lstPercepciones As List(Of percepcion)
    Public Property lstPercepciones As List(Of percepcion)
        Get
            Return Lista(_lstPercepciones, "SELECT * FROM percepcion ORDER BY id")
        End Get
        Set(value As List(Of percepcion))
            _lstPercepciones = value
        End Set
    End Property

    Private _lstServicio As List(Of servicio)
    Public Property lstServicio As List(Of servicio)
        Get
            Return Lista(_lstServicio, "SELECT * FROM servicio ORDER BY descripcion")
        End Get
        Set(value As List(Of servicio))
            _lstServicio = value
        End Set
    End Property

    Private _lstTarjetaPlasticoActivos As List(Of tarjeta_plastico)
    Public Property lstTarjetaPlasticoActivos As List(Of tarjeta_plastico)
        Get
            ' Only rows whose activo is exactly 1 are loaded; NULL or 0 are left out.
            Return Lista(_lstTarjetaPlasticoActivos, "SELECT * FROM tarjeta_plastico WHERE activo = 1 ORDER BY descripcion")
        End Get
        Set(value As List(Of tarjeta_plastico))
            _lstTarjetaPlasticoActivos = value
        End Set
    End Property

    Private _lstCaracteristicaActivas As List(Of caracteristica)
    ''' <summary>The characteristics not taken down (fecha_baja empty or the 1900-01-01 mark).</summary>
    Public Property lstCaracteristicaActivas As List(Of caracteristica)
        Get
            ' This uses the same not-taken-down test on fecha_baja as lstListaPrecioActivas.
            Return Lista(_lstCaracteristicaActivas, "SELECT * FROM caracteristica WHERE fecha_baja IS NULL OR fecha_baja <= '1900-01-01' ORDER BY id")
        End Get
        Set(value As List(Of caracteristica))
            _lstCaracteristicaActivas = value
        End Set
    End Property

    Private _lstPtoVta As List(Of pto_vta)
    Public Property lstPtoVta As List(Of pto_vta)
        Get
            Return Lista(_lstPtoVta, "SELECT * FROM pto_vta ORDER BY id")
        End Get
        Set(value As List(Of pto_vta))
            _lstPtoVta = value
        End Set
    End Property

    ''' <summary>The points of sale of the session's branch.</summary>
    Public ReadOnly Property lstPtoVtaSucursal As List(Of pto_vta)
        Get
            ' This is not cached, so it always uses the session's current branch.
            Return EntidadBase.Listar(Of pto_vta)("SELECT * FROM pto_vta WHERE sucursal_id = @s ORDER BY id", Nothing, "@s", Sesion.Sucursal.id)
        End Get
    End Property

    Private _lstMaterial As List(Of material)
    Public Property lstMaterial As List(Of material)
        Get
            Return Lista(_lstMaterial, "SELECT * FROM material ORDER BY id")
        End Get
        Set(value As List(Of material))
            _lstMaterial = value
        End Set
    End Property

    Private _lstAfipTablas As List(Of afip_tablas)
    Public Property lstAfipTablas As List(Of afip_tablas)
        Get
            Return Lista(_lstAfipTablas, "SELECT * FROM afip_tablas ORDER BY id")
        End Get
        Set(value As List(Of afip_tablas))
            _lstAfipTablas = value
        End Set
    End Property

    Private _lstFormularioConfiguracion As List(Of formulario_configuracion)
    Public Property lstFormularioConfiguracion As List(Of formulario_configuracion)
        Get
            Return Lista(_lstFormularioConfiguracion, "SELECT * FROM formulario_configuracion ORDER BY id")
        End Get
        Set(value As List(Of formulario_configuracion))
            _lstFormularioConfiguracion = value
        End Set
    End Property

    ''' <summary>The brands, all or only the active ones.</summary>
    Public Function get_TodasMarcas(Optional soloActivas As Boolean = False) As List(Of marca)
        ' Rows are read raw so that Activa can check their activo and baja columns before each one
        ' is mapped with CargarFila.
        Dim dt = EntidadBase.Consultar("SELECT * FROM marca ORDER BY descripcion", Nothing, Nothing)
        Dim l As New List(Of marca)
        For Each r As DataRow In dt.Rows
            If soloActivas AndAlso Not Activa(r) Then Continue For
            Dim m As New marca
            m.CargarFila(r)
            l.Add(m)
        Next
        Return l
    End Function

    ''' <summary>
    ''' This defaults to active brands only, the opposite of get_TodasMarcas.
    ''' </summary>
    Public Function TodasMarcasActivas(Optional soloActivas As Boolean = True) As List(Of marca)
        Return get_TodasMarcas(soloActivas)
    End Function

    ''' <summary>The VAT rates (%) that an invoice line may take, with 0 first when asked.</summary>
    Public Function lst_iva(Optional incluirCero As Boolean = True) As List(Of Decimal)
        Dim l As New List(Of Decimal)
        If incluirCero Then l.Add(0D)
        ' The rates are fixed in code and returned in this order, with 21 right after the optional
        ' 0.
        l.AddRange({21D, 10.5D, 27D, 5D, 2.5D})
        Return l
    End Function

    ''' <summary>The VAT rates of the VAT credit taxes (impuesto of grupo IVA and tipo CREDITO), 0 first when asked.</summary>
    Public Function get_lst_iva_credito(Optional incluirCero As Boolean = True) As List(Of Decimal)
        Dim l As New List(Of Decimal)
        If incluirCero Then l.Add(0D)
        ' Distinct rates come from the database, highest first, after the optional 0.
        For Each r As DataRow In EntidadBase.Consultar(
                "SELECT DISTINCT valor FROM impuesto WHERE grupo = 'IVA' AND tipo = 'CREDITO' AND valor IS NOT NULL ORDER BY valor DESC",
                Nothing, Nothing).Rows
            Dim v = CDec(r(0))
            ' The Contains check keeps a 0 rate from the table from appearing twice when
            ' incluirCero has already added 0.
            If Not l.Contains(v) Then l.Add(v)
        Next
        ' If the table gives no rates, the fixed list is used instead. For example, with
        ' incluirCero true and no matching taxes the count is 1, so the result is 0, 21, 10.5, 27,
        ' 5, 2.5.
        If l.Count = If(incluirCero, 1, 0) Then l.AddRange(lst_iva(False))
        Return l
    End Function

    Public Function lst_iva_credito(Optional incluirCero As Boolean = True) As List(Of Decimal)
        Return get_lst_iva_credito(incluirCero)
    End Function

    ''' <summary>The luxury-tax rates (%), the usual one last.</summary>
    Public ReadOnly Property lst_suntuario As List(Of Decimal)
        Get
            ' 0 is always the first rate.
            Dim l As New List(Of Decimal) From {0D}
            Dim v = parametro.GetValor("PORCENTAJE IMPUESTO SUNTUARIO", "20", "Porcentaje del impuesto suntuario (interno) de las facturas de compra.", ClsEnumerados.Acceso.Sistema, "CONTABLE")
            ' A non-numeric or zero value gives just 0. The default of 20 gives 0 and 20.
            If IsNumeric(v) AndAlso CDec(v) <> 0 Then l.Add(CDec(v))
            Return l
        End Get
    End Property

    ''' <summary>The invoice types a test (non-fiscal) purchase may take.</summary>
    Public ReadOnly Property lst_FacturaTipoCompraPrueba As List(Of String)
        Get
            Dim v = parametro.GetValor("TIPOS FACTURA COMPRA PRUEBA", "X, PRESUPUESTO", "Tipos de comprobante de compra que no son fiscales, separados por coma.", ClsEnumerados.Acceso.Sistema, "CONTABLE")
            ' The default "X, PRESUPUESTO" gives X and PRESUPUESTO: each piece is trimmed, and
            ' empty pieces from doubled or trailing commas are dropped. The parameter is read
            ' again on each access.
            Return v.Split(","c).Select(Function(s) s.Trim).Where(Function(s) s <> "").ToList
        End Get
    End Property

    ''' <summary>The declared length of a text column (65535 for TEXT, 0 when the column is not found).</summary>
    Public Function getLengthColumn(tabla As String, columna As String) As Decimal
        ' DATABASE() limits the lookup to the connection's current schema, so a table with the
        ' same name in another schema is not read.
        Dim v = EntidadBase.Escalar("SELECT CHARACTER_MAXIMUM_LENGTH FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @t AND COLUMN_NAME = @c",
                                    Nothing, Nothing, "@t", tabla, "@c", columna)
        If v Is Nothing Then Return 0D
        Return CDec(v)
    End Function

    Public ReadOnly Property Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS As Boolean
        Get
            ' Passes through the configuration's setting as it stands; nothing is cached here.
            Return cfg_Configuracion.Param_ACTUALIZA_COSTOS_PRODUCTOS_FABRICADOS
        End Get
    End Property

    Public ReadOnly Property Usuario As usuario
        Get
            ' Returns the session's current user on each read.
            Return Sesion.Usuario
        End Get
    End Property

End Class
