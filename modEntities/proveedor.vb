''' <summary>A supplier: an entity the company buys from.</summary>
Public Class proveedor
    Inherits EntidadBase

    Public Property id As Integer
    Public Property entidad_id As Integer
    Public Property razon_social As String
    Public Property condicioniva As String
    Public Property legajo As String
    Public Property proveedor_categoria_id As Integer
    Public Property observaciones As String
    Public Property baja As Date

    Public Function FillByproveedor(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

    Private _Entidad As entidad
    Public Property Entidad As entidad
        Get
            Return Adic.Relacion(_Entidad, entidad_id)
        End Get
        Set(value As entidad)
            _Entidad = value
        End Set
    End Property

    Private _Proveedor_categoria As proveedor_categoria
    Public Property Proveedor_categoria As proveedor_categoria
        Get
            Return Adic.Relacion(_Proveedor_categoria, proveedor_categoria_id)
        End Get
        Set(value As proveedor_categoria)
            _Proveedor_categoria = value
        End Set
    End Property

    ''' <summary>The business name, or the entity's surname and name when it has none.</summary>
    Public ReadOnly Property v_ProveedorAyN As String
        Get
            If Not String.IsNullOrWhiteSpace(razon_social) Then Return razon_social
            Return Entidad.AyN
        End Get
    End Property

    Private _lst_Cliente_Sucursal As List(Of cliente_sucursal)
    ''' <summary>The branches (delivery points) of the supplier's entity.</summary>
    Public Property lst_Cliente_Sucursal As List(Of cliente_sucursal)
        Get
            Return Adic.Hijos(_lst_Cliente_Sucursal, "entidad_id", entidad_id)
        End Get
        Set(value As List(Of cliente_sucursal))
            _lst_Cliente_Sucursal = value
        End Set
    End Property

    ''' <summary>
    ''' Balance of the supplier's current account up to <paramref name="fecha"/>: credits less debits
    ''' of the journal entries of its entity in the accounts under CUENTA MADRE PROVEEDOR.
    ''' </summary>
    Public Function CuentaCte(fecha As Date) As Decimal
        Dim madre = parametro.GetValor("CUENTA MADRE PROVEEDOR", "21100000", "Cuenta madre de deuda con proveedores (Pasivo).", ClsEnumerados.Acceso.Superusuario, "CONTABLE")
        Dim v = Escalar("SELECT SUM(ld.haber - ld.debe) FROM libro_diario ld JOIN cuenta c ON c.id = ld.cuenta_id" &
                        " WHERE ld.entidad_id = @e AND (c.madre_id = @m OR c.id = @m) AND ld.fechahora < @f",
                        Nothing, Nothing, "@e", entidad_id, "@m", If(IsNumeric(madre), CInt(madre), 0), "@f", fecha.Date.AddDays(1))
        Return If(v Is Nothing, 0D, CDec(v))
    End Function

    Private Const SqlBase As String = "SELECT p.* FROM proveedor p LEFT JOIN entidad e ON e.id = p.entidad_id WHERE 1 = 1"

    ''' <summary>
    ''' The suppliers that match every filter given (empty / 0 ones are skipped): part of the business
    ''' name, CUIT, file number, id, VAT condition, with the taken-down ones when asked, and of the categories listed.
    ''' </summary>
    Public Shared Function FillListByFilter(conn As MySqlConnection, Optional razon_social As String = "", Optional cuit As String = "",
                                            Optional legajo As String = "", Optional proveedor_id As Integer = 0, Optional condicioniva As String = "",
                                            Optional incluirBaja As Boolean = False, Optional categoriasIds As List(Of Integer) = Nothing) As List(Of proveedor)
        Dim pars As New List(Of Object) From {"@rs", If(razon_social, ""), "@cuit", If(cuit, ""), "@leg", If(legajo, ""), "@id", proveedor_id, "@civa", If(condicioniva, "")}
        Dim sql = SqlBase &
                  " AND (@rs = '' OR p.razon_social LIKE CONCAT('%', @rs, '%'))" &
                  " AND (@cuit = '' OR REPLACE(e.cuit, '-', '') = REPLACE(@cuit, '-', ''))" &
                  " AND (@leg = '' OR p.legajo = @leg) AND (@id = 0 OR p.id = @id) AND (@civa = '' OR p.condicioniva = @civa)"
        If Not incluirBaja Then sql &= " AND (p.baja IS NULL OR p.baja <= '1900-01-01')"
        If categoriasIds IsNot Nothing Then sql &= " AND p.proveedor_categoria_id " & EnIds(categoriasIds, pars)
        Return Listar(Of proveedor)(sql & " ORDER BY p.razon_social", conn, pars.ToArray)
    End Function

    ''' <summary>
    ''' Like FillListByFilter, leaving out the suppliers whose category the session user's role has
    ''' restricted (a rol_restriccion row of formulario "proveedor_categoria" whose seccion is the category id).
    ''' </summary>
    Public Shared Function FillListConRestricciones(conn As MySqlConnection, Optional razon_social As String = "", Optional cuit As String = "",
                                                    Optional incluirBaja As Boolean = False, Optional soloConCategoria As Boolean = False,
                                                    Optional proveedor_categoria_id As Integer = 0, Optional categoriasIds As List(Of Integer) = Nothing) As List(Of proveedor)
        Dim pars As New List(Of Object) From {"@rs", If(razon_social, ""), "@cuit", If(cuit, ""), "@cat", proveedor_categoria_id,
                                              "@rol", ClsVariablesSesion.Instancia.Usuario.rol_id}
        Dim sql = SqlBase &
                  " AND (@rs = '' OR p.razon_social LIKE CONCAT('%', @rs, '%'))" &
                  " AND (@cuit = '' OR REPLACE(e.cuit, '-', '') = REPLACE(@cuit, '-', ''))" &
                  " AND (@cat = 0 OR p.proveedor_categoria_id = @cat)" &
                  " AND NOT EXISTS (SELECT 1 FROM rol_restriccion rr WHERE rr.rol_id = @rol AND rr.formulario = 'proveedor_categoria'" &
                  "                 AND rr.seccion = CAST(p.proveedor_categoria_id AS CHAR))"
        If soloConCategoria Then sql &= " AND p.proveedor_categoria_id > 0"
        If Not incluirBaja Then sql &= " AND (p.baja IS NULL OR p.baja <= '1900-01-01')"
        If categoriasIds IsNot Nothing Then sql &= " AND p.proveedor_categoria_id " & EnIds(categoriasIds, pars)
        Return Listar(Of proveedor)(sql & " ORDER BY p.razon_social", conn, pars.ToArray)
    End Function

    ''' <summary>The suppliers whose business name, entity name, CUIT or file number contains <paramref name="texto"/>.</summary>
    Public Function FillListByVarios(conn As MySqlConnection, texto As String) As List(Of proveedor)
        Return Listar(Of proveedor)(SqlBase & " AND (p.razon_social LIKE CONCAT('%', @t, '%') OR CONCAT_WS(' ', e.apellido, e.nombre) LIKE CONCAT('%', @t, '%')" &
                                    " OR e.cuit LIKE CONCAT('%', @t, '%') OR p.legajo = @t) ORDER BY p.razon_social", conn, "@t", If(texto, ""))
    End Function

    Public Shared Function FillListByIDS(ids As List(Of Integer), conn As MySqlConnection) As List(Of proveedor)
        Dim pars As New List(Of Object)
        Return Listar(Of proveedor)("SELECT * FROM proveedor WHERE id " & EnIds(ids, pars) & " ORDER BY razon_social", conn, pars.ToArray)
    End Function

End Class
