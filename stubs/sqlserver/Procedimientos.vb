' STAND-IN: this is not SQL Server. It keeps the tables in SQLite and answers, on them, the text
' queries and the stored procedures that the program calls.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Public Module Procedimientos

    Private base As SqliteConnection
    Private ReadOnly candado As New Object

    ''' <summary>Grupos de taller de una carrera en un ciclo y periodo, con materia y profesor.</summary>
    Private Const GRUPOS As String =
        "select g.nivel, g.nivel_materia, g.clave_materia, m.nombre, g.clave_grupo, g.rpe_profesor, g.salon, g.capacidad," &
        " g.capacidad_intermedia, p.nombre as nombre_profesor, p.fotografia from grupos_taller g" &
        " inner join materias m on m.clave_materia = g.clave_materia inner join profesores p on p.rpe_profesor = g.rpe_profesor" &
        " where g.clave_ciclo_escolar = @ciclo and g.periodo = @periodo and g.clave_carrera = @carrera" &
        " order by g.nivel, g.clave_materia, g.clave_grupo"

    Private Const CUPO_NIVEL As String =
        "select cupo_total_activo from CupoActivoxNivelxCarrera where clave_carrera = @clave_carrera_materia and nivel_materia = @nivel_materia"

    Public Sub Main(ByVal args() As String)
        Dim raiz As String = AppContext.BaseDirectory
        While Not File.Exists(Path.Combine(raiz, "db", "schema.sql"))
            raiz = Path.GetDirectoryName(raiz.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim datos As String = If(args.Length > 0, args(0), Path.Combine(raiz, "stubs", "sqlserver", "muestra.sql"))
        ' The database lives only in memory and is rebuilt from the schema and sample files at
        ' each start, so every change is lost when the process ends, unlike SQL Server, which
        ' keeps its databases on disk.
        base = New SqliteConnection("Data Source=:memory:")
        base.Open()
        For Each archivo As String In {Path.Combine(raiz, "db", "schema.sql"), datos}
            Using comando As New SqliteCommand(File.ReadAllText(archivo), base)
                comando.ExecuteNonQuery()
            End Using
        Next
        Tds.Atiende(1433)
    End Sub

    ''' <summary>Corre T-SQL en SQLite; el + de cadenas de T-SQL se lee como ||.</summary>
    Public Function Ejecuta(ByVal sql As String, ByVal parametros As Dictionary(Of String, Object)) As List(Of Resultado)
        Dim texto As String = sql
        ' Quoted literals are matched first, so a + inside one is left alone, and only a + with a
        ' quoted literal on either side becomes SQLite's ||; for example 'a' + x becomes 'a' || x,
        ' while x + y stays x + y and is added as numbers, unlike T-SQL, where + joins any two
        ' strings.
        sql = Regex.Replace(texto, "'(?:[^']|'')*'|\+", Function(m) If(m.Value = "+" AndAlso
            (texto.Substring(0, m.Index).TrimEnd().EndsWith("'") OrElse texto.Substring(m.Index + 1).TrimStart().StartsWith("'")), "||", m.Value))
        Dim resultados As New List(Of Resultado)
        ' All sessions share one connection under one lock, so statements from different clients
        ' never run at the same time, unlike SQL Server, which runs sessions concurrently.
        SyncLock candado
            Using comando As New SqliteCommand(sql, base)
                For Each p In parametros
                    comando.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
                Next
                Using lector As SqliteDataReader = comando.ExecuteReader()
                    Do
                        If lector.FieldCount > 0 Then
                            resultados.Add(Lee(lector))
                        End If
                    Loop While lector.NextResult()
                    If resultados.Count = 0 Then resultados.Add(New Resultado With {.Cuenta = lector.RecordsAffected})
                End Using
            End Using
        End SyncLock
        Return resultados
    End Function

    Private Function Lee(ByVal lector As SqliteDataReader) As Resultado
        Dim res As New Resultado With {.Columnas = New List(Of String), .Tipos = New List(Of String)}
        For c As Integer = 0 To lector.FieldCount - 1
            res.Columnas.Add(lector.GetName(c))
        Next
        While lector.Read()
            Dim fila(lector.FieldCount - 1) As Object
            lector.GetValues(fila)
            res.Filas.Add(fila)
        End While
        For c As Integer = 0 To lector.FieldCount - 1
            res.Tipos.Add(Tipo(lector, res, c))
        Next
        Return res
    End Function

    ''' <summary>Tipo TDS de una columna: por su tipo declarado, o por sus valores.</summary>
    Private Function Tipo(ByVal lector As SqliteDataReader, ByVal res As Resultado, ByVal c As Integer) As String
        Dim declarado As String = ""
        Try
            declarado = lector.GetDataTypeName(c).ToLowerInvariant()
        Catch ex As InvalidOperationException
        End Try
        ' Only bit, datetime, binary, int, float and text reach the client; any other declared
        ' type, such as decimal or date, is judged by the values in its rows, or sent as text when
        ' none fit, unlike SQL Server, which reports each column's own type.
        If declarado.StartsWith("bit") Then Return "bit"
        If declarado.StartsWith("datetime") Then Return "datetime"
        If declarado.Contains("binary") Then Return "binary"
        If declarado.Contains("int") Then Return "int"
        If declarado.StartsWith("char") OrElse declarado.StartsWith("varchar") Then Return "text"
        For Each fila As Object() In res.Filas
            If TypeOf fila(c) Is Long Then Return "int"
            If TypeOf fila(c) Is Double Then Return "float"
            If TypeOf fila(c) Is Byte() Then Return "binary"
            If TypeOf fila(c) Is String Then Return "text"
        Next
        Return "text"
    End Function

    Private Function Filas(ByVal sql As String, ByVal p As Dictionary(Of String, Object)) As List(Of Object())
        Return Ejecuta(sql, p)(0).Filas
    End Function

    ''' <summary>
    ''' Corre el cambio de un procedimiento de inscripción y regresa su estado (el que da el cambio;
    ''' -3 si SQLite falla) y, sólo cuando el nivel tiene renglón de cupo, el cupo activo como
    ''' segundo resultado.
    ''' </summary>
    Private Function Estado(ByVal p As Dictionary(Of String, Object), ByVal cambio As Func(Of Integer)) As List(Of Resultado)
        Dim cupo As Resultado = Ejecuta(CUPO_NIVEL, p)(0)
        Dim codigo As Integer
        Try
            codigo = cambio()
        Catch ex As SqliteException
            codigo = -3
        End Try
        Dim res As New Resultado With {.Columnas = New List(Of String) From {"resultado"}, .Tipos = New List(Of String) From {"int"}}
        res.Filas.Add(New Object() {codigo})
        If cupo.Filas.Count = 0 Then Return New List(Of Resultado) From {res}
        Return New List(Of Resultado) From {res, cupo}
    End Function

    ''' <summary>
    ''' Cuenta los inscritos del grupo contra su cupo activo (total o intermedio, según el nivel);
    ''' sin renglón de cupo para el nivel cuenta el total.
    ''' </summary>
    Private Function Grupo_Lleno(ByVal p As Dictionary(Of String, Object), ByVal materia As String, ByVal grupo As String) As Boolean
        Dim q As New Dictionary(Of String, Object)(p) From {{"@m", p(materia)}, {"@g", p(grupo)}}
        Dim fila As Object() = Filas("select case when c.cupo_total_activo = 0 then g.capacidad_intermedia else g.capacidad end," &
            " (select count(*) from inscripciones i where i.clave_ciclo_escolar = g.clave_ciclo_escolar and i.periodo = g.periodo" &
            " and i.clave_materia = g.clave_materia and i.clave_grupo = g.clave_grupo) from grupos_taller g" &
            " left join CupoActivoxNivelxCarrera c on c.clave_carrera = g.clave_carrera and c.nivel_materia = g.nivel_materia" &
            " where g.clave_ciclo_escolar = @clave_ciclo_escolar and g.periodo = @periodo and g.clave_materia = @m and g.clave_grupo = @g", q).FirstOrDefault()
        Return fila IsNot Nothing AndAlso CLng(fila(1)) >= CLng(fila(0))
    End Function

    Public Function Procedimiento(ByVal nombre As String, ByVal p As Dictionary(Of String, Object)) As List(Of Resultado)
        Select Case nombre
            Case "Consulta_Datos_Inscripcion2"
                Return Ejecuta("select clave_materia, nombre from materias;" &
                               " select clave_materia, clave_materia_revalidada from revalidaciones;" &
                               " select clave_ciclo_escolar, periodo, ciclo_meses from CICLOSESCOLARES;" &
                               " select rpe_profesor, nombre from profesores;" &
                               " select cupo_total_activo from CupoActivoxNivelxCarrera where clave_carrera = @carrera and nivel_materia = @nivel;" &
                               GRUPOS & ";" &
                               " select id_tipo_modalidad from modalidades_inscripcion" &
                               " where clave_ciclo_escolar = @ciclo and periodo = @periodo and clave_carrera = @carrera", p)
            Case "Consulta_Grupos_TalleresxCicloxPeriodoxCarrera"
                Return Ejecuta(GRUPOS, p)
            Case "Consulta_Grupos_TalleresxCicloxPeriodoxTallerVertical"
                p("@carrera") = "001"
                Return Ejecuta(GRUPOS, p)
            Case "Consulta_Inscritos_TallerxCicloxPeriodoxGrupo"
                Return Ejecuta("select i.clave_unica, a.apellido_paterno || ' ' || a.apellido_materno || ' ' || a.nombre as alumno" &
                               " from inscripciones i inner join alumnos a on a.clave_unica = i.clave_unica" &
                               " where i.clave_ciclo_escolar = @ciclo and i.periodo = @periodo and i.clave_materia = @clave_mat" &
                               " and i.clave_grupo = @grupo order by alumno", p)
            Case "Consulta_Carrera_Plan_Generacion3"
                Return Ejecuta("select f.fecha_inscripcion, f.hora_inscripcion from Alumnoscarreras c" &
                               " inner join fechas_inscripcion f on f.clave_carrera = c.clave_carrera and f.generacion = c.generacion" &
                               " where c.clave_unica = @clave_unica and c.clave_carrera = @carrera and c.Activo = 1" &
                               " and f.clave_ciclo_escolar = @ciclo and f.periodo = @periodo", p)
            Case "Inserta_Materia_InscritaxClaveUnica5"
                Return Estado(p, Function()
                                     If Filas("select 1 from inscripciones where clave_unica = @clave_unica and clave_ciclo_escolar = @clave_ciclo_escolar" &
                                              " and periodo = @periodo and clave_materia = @clave_materia", p).Count > 0 Then Return -1
                                     If Grupo_Lleno(p, "@clave_materia", "@clave_grupo") Then Return -2
                                     Ejecuta("insert into inscripciones (clave_unica, clave_ciclo_escolar, periodo, clave_materia, clave_grupo, rpe_profesor," &
                                             " nivel_materia, clave_carrera_materia, num_oportunidad, cadena_autoriza, tipo_modalidad, actualiza_inscrito," &
                                             " clave_plan_estudios, carrera, generacion, usuario) values (@clave_unica, @clave_ciclo_escolar, @periodo," &
                                             " @clave_materia, @clave_grupo, @rpe_profesor, @nivel_materia, @clave_carrera_materia, @num_oportunidad," &
                                             " @cadena_autoriza, @tipo_modalidad, @actualiza_inscrito, @plan, @carrera, @generacion, @usuario)", p)
                                     Return 1
                                 End Function)
            Case "Actualiza_Materia_InscritaxClaveUnica2"
                Return Estado(p, Function()
                                     If Grupo_Lleno(p, "@clave_materia_new", "@clave_grupo_new") Then Return -2
                                     Return If(Ejecuta("update inscripciones set clave_materia = @clave_materia_new, clave_grupo = @clave_grupo_new," &
                                         " rpe_profesor = @rpe_profesor_new, nivel_materia = coalesce((select g.nivel_materia from grupos_taller g" &
                                         " where g.clave_ciclo_escolar = @clave_ciclo_escolar and g.periodo = @periodo and g.clave_materia = @clave_materia_new" &
                                         " and g.clave_grupo = @clave_grupo_new), @nivel_materia)" &
                                         " where clave_unica = @clave_unica and clave_ciclo_escolar = @clave_ciclo_escolar and periodo = @periodo" &
                                         " and clave_materia = @clave_materia_ins and clave_grupo = @clave_grupo_ins", p)(0).Cuenta = 0, -1, 1)
                                 End Function)
            Case "Elimina_Materia_InscritaxClaveUnica2"
                Return Estado(p, Function() If(Ejecuta("delete from inscripciones where clave_unica = @clave_unica and clave_ciclo_escolar = @clave_ciclo_escolar" &
                                                       " and periodo = @periodo and clave_materia = @clave_materia and clave_grupo = @clave_grupo", p)(0).Cuenta = 0, -1, 1))
        End Select
        Throw New InvalidOperationException("Could not find stored procedure '" & nombre & "'.")
    End Function

End Module
