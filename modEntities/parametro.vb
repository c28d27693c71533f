''' <summary>A setting of the system: a named value that the code reads, created with its default the first time.</summary>
Public Class parametro
    Inherits EntidadBase

    Public Property id As Integer
    Public Property nombre As String
    Public Property valor As String
    Public Property descripcion As String
    Public Property acceso As Integer
    Public Property grupo As String

    ''' <summary>
    ''' The value of the setting <paramref name="nombre"/>. When the row does not exist yet it is
    ''' created with <paramref name="valorDefecto"/>, its description, access level and group, and
    ''' that default is returned.
    ''' </summary>
    Public Shared Function GetValor(nombre As String, Optional valorDefecto As Object = "", Optional descripcion As String = "",
                                    Optional acceso As ClsEnumerados.Acceso = ClsEnumerados.Acceso.LECTURA, Optional grupo As String = "") As String
        Dim p As New parametro
        If p.CargarDonde("nombre = @nombre", Nothing, Nothing, "@nombre", nombre) Then Return If(p.valor, "")
        p.nombre = nombre
        p.valor = If(valorDefecto Is Nothing, "", CStr(valorDefecto))
        p.descripcion = descripcion
        p.acceso = CInt(acceso)
        p.grupo = grupo
        p.Insert(Nothing, Nothing)
        Return p.valor
    End Function

    ''' <summary>
    ''' The value of the setting <paramref name="nombre"/>, or "" when it does not exist; it is
    ''' created (empty) only when <paramref name="crear"/> is True.
    ''' </summary>
    Public Shared Function GetValor(nombre As String, crear As Boolean) As String
        If crear Then Return GetValor(nombre, "")
        Dim p As New parametro
        If p.CargarDonde("nombre = @nombre", Nothing, Nothing, "@nombre", nombre) Then Return If(p.valor, "")
        Return ""
    End Function

    ''' <summary>
    ''' The initial search range of a screen: up to today, from <paramref name="mesesDefecto"/>
    ''' months back, or as many months as the setting "BUSQUEDA INICIAL MESES &lt;pantalla&gt;" says.
    ''' </summary>
    Public Shared Sub GetBusquedaInicialDesdeHasta(ByRef desde As Date, ByRef hasta As Date, pantalla As String, Optional mesesDefecto As Integer = 1)
        Dim v = GetValor("BUSQUEDA INICIAL MESES " & pantalla.ToUpper, mesesDefecto,
                         "Meses hacia atrás que la pantalla " & pantalla & " busca al abrirse.")
        Dim meses As Integer = If(IsNumeric(v), CInt(v), mesesDefecto)
        hasta = ClsMain.FechaHoy
        desde = hasta.AddMonths(-meses)
    End Sub

End Class
