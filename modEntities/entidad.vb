''' <summary>A person or company the system deals with (supplier, client, user, cost centre...).</summary>
Public Class entidad
    Inherits EntidadBase

    Public Property id As Integer
    Public Property apellido As String
    Public Property nombre As String
    Public Property tipo_documento As String
    Public Property nro_documento As String
    Public Property cuit As String
    Public Property cuil As String
    Public Property iva As String
    Public Property sexo As String
    Public Property direccion As String
    Public Property localidad_id As Integer
    Public Property telefono As String
    Public Property celular As String
    Public Property email As String
    Public Property observacion As String
    Public Property tipo As String
    Public Property baja As Date

    ''' <summary>Surname and name, as lists show a person.</summary>
    Public ReadOnly Property AyN As String
        Get
            Return Trim(apellido & " " & nombre)
        End Get
    End Property

    Public ReadOnly Property ApeyNom As String
        Get
            Return AyN
        End Get
    End Property

    ''' <summary>The phone numbers of the entity, joined.</summary>
    Public ReadOnly Property v_telefonos As String
        Get
            Return String.Join(" / ", {telefono, celular}.Where(Function(t) Not String.IsNullOrWhiteSpace(t)))
        End Get
    End Property

    Private _lst_Proveedor As List(Of proveedor)
    ''' <summary>The suppliers that are this entity.</summary>
    Public Property lst_Proveedor As List(Of proveedor)
        Get
            Return Adic.Hijos(_lst_Proveedor, "entidad_id", id)
        End Get
        Set(value As List(Of proveedor))
            _lst_Proveedor = value
        End Set
    End Property

    Private _lstEntidadCuenta As List(Of entidad_cuenta)
    ''' <summary>The bank accounts of the entity.</summary>
    Public Property lstEntidadCuenta As List(Of entidad_cuenta)
        Get
            Return Adic.Hijos(_lstEntidadCuenta, "entidad_id", id)
        End Get
        Set(value As List(Of entidad_cuenta))
            _lstEntidadCuenta = value
        End Set
    End Property

    Private _lstEntidadCaracteristica As List(Of entidad_caracteristica)
    Public Property lstEntidadCaracteristica As List(Of entidad_caracteristica)
        Get
            Return Adic.Hijos(_lstEntidadCaracteristica, "entidad_id", id)
        End Get
        Set(value As List(Of entidad_caracteristica))
            _lstEntidadCaracteristica = value
        End Set
    End Property

    ''' <summary>
    ''' The warehouses assigned to the entity (deposito_entidad), only those not taken down when
    ''' <paramref name="soloActivos"/>, and only those whose warehouse exists and is active when <paramref name="soloDepositoActivo"/>.
    ''' </summary>
    Public Function vLstDepositoEntidadProv(Optional soloActivos As Boolean = True, Optional soloDepositoActivo As Boolean = False) As List(Of deposito_entidad)
        Dim sql = "SELECT de.* FROM deposito_entidad de WHERE de.entidad_id = @e" &
                  If(soloActivos, " AND (de.baja IS NULL OR de.baja <= '1900-01-01')", "") &
                  If(soloDepositoActivo, " AND EXISTS (SELECT 1 FROM deposito d WHERE d.id = de.deposito_id AND (d.baja IS NULL OR d.baja <= '1900-01-01'))", "") &
                  " ORDER BY de.id"
        Return Listar(Of deposito_entidad)(sql, Nothing, "@e", id)
    End Function

    Public Function FillByentidad(id As Integer, conn As MySqlConnection) As Boolean
        Return Cargar(id, conn)
    End Function

    ''' <summary>The entity that has the CUIT or document number given (digits compared, dashes ignored) and is a supplier; Nothing when none.</summary>
    Public Shared Function FillByCuitDniProv(cuitDni As String) As entidad
        Dim nro = New String(If(cuitDni, "").Where(Function(c) Char.IsDigit(c)).ToArray)
        If nro = "" Then Return Nothing
        Dim l = Listar(Of entidad)("SELECT e.* FROM entidad e WHERE (REPLACE(e.cuit, '-', '') = @n OR REPLACE(e.nro_documento, '-', '') = @n)" &
                                   " ORDER BY EXISTS (SELECT 1 FROM proveedor p WHERE p.entidad_id = e.id) DESC, e.id LIMIT 1", Nothing, "@n", nro)
        Return l.FirstOrDefault
    End Function

    ''' <summary>
    ''' The entities that match every filter given (empty ones are skipped): surname, name, document
    ''' or CUIT, CUIT, and tipo ("TODOS" for every type: PROVEEDOR, CLIENTE...), up to a maximum of rows (0: no limit).
    ''' </summary>
    Public Shared Function FillListByFilter(conn As MySqlConnection, Optional apellido As String = "", Optional nombre As String = "",
                                            Optional nro_documento As String = "", Optional cuit As String = "",
                                            Optional tipo As String = "TODOS", Optional maximo As Integer = 0) As List(Of entidad)
        Dim sql = "SELECT * FROM entidad WHERE (@a = '' OR apellido LIKE CONCAT('%', @a, '%'))" &
                  " AND (@n = '' OR nombre LIKE CONCAT('%', @n, '%'))" &
                  " AND (@d = '' OR nro_documento = @d OR REPLACE(cuit, '-', '') = REPLACE(@d, '-', ''))" &
                  " AND (@c = '' OR REPLACE(cuit, '-', '') = REPLACE(@c, '-', ''))" &
                  " AND (@t = 'TODOS' OR tipo = @t) ORDER BY apellido, nombre" & If(maximo > 0, " LIMIT @max", "")
        Return Listar(Of entidad)(sql, conn, "@a", If(apellido, ""), "@n", If(nombre, ""), "@d", If(nro_documento, ""), "@c", If(cuit, ""), "@t", If(tipo, "TODOS"), "@max", maximo)
    End Function

    Public Shared Function FillListByEntidadIds(ids As List(Of Integer), conn As MySqlConnection) As List(Of entidad)
        Dim pars As New List(Of Object)
        Return Listar(Of entidad)("SELECT * FROM entidad WHERE id " & EnIds(ids, pars) & " ORDER BY id", conn, pars.ToArray)
    End Function

End Class
