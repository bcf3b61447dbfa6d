Imports dll_para_Inscribir_taller
Imports Calcular_No_Oportunidad

''' <summary>Las reglas en que descansan los trabajos.</summary>
Public Class Reglas

    ''' <summary>
    ''' Queues the dialog answer before F_Nivel is created, because Inicia_Dlg_Niveles opens its
    ''' list modally and the timer in Ayuda answers it while the call is still running; a queue
    ''' filled afterwards would come too late and leave the dialog open. A new empty
    ''' TableLayoutPanel is passed on each call.
    ''' </summary>
    Private Function Nivel(ByVal carrera As String, ByVal respuesta As Action(Of Form)) As NIVELES
        Contesta(respuesta)
        Return New F_Nivel().Inicia_Dlg_Niveles(New TableLayoutPanel, carrera)
    End Function

    <Fact>
    Public Sub F_Nivel_Convierte_La_Posicion_En_Nivel_Segun_La_Carrera()
        ' The same list position maps to different levels depending on the career: for "001",
        ' position 9 gives X, while for "002", position 8 already does. Closing the dialog without
        ' choosing gives NINGUNO.
        Assert.Equal(NIVELES.IV, Nivel("001", Elige(3)))
        Assert.Equal(NIVELES.X, Nivel("001", Elige(9)))
        Assert.Equal(NIVELES.INTER, Nivel("001", Elige(10)))
        Assert.Equal(NIVELES.SOLO_TALLER_X, Nivel("001", Elige(11)))
        Assert.Equal(NIVELES.II, Nivel("002", Elige(1)))
        Assert.Equal(NIVELES.X, Nivel("002", Elige(8)))
        Assert.Equal(NIVELES.NINGUNO, Nivel("002", Sub(f) f.Close()))
    End Sub

    <Fact>
    Public Sub El_Inicio_Rechaza_Cuenta_Sin_Grupo_Y_Carrera_No_Elegida()
        Dim forma = Abre(SIAA)
        ' "invitado" is rejected, while "supervisor" and "coordgraficos" are accepted.
        Assert.False(Llama(forma, "Validar_Usuario", "invitado"))
        Assert.True(Llama(forma, "Validar_Usuario", "supervisor"))
        ' An explicit array is passed so that Invoke copies any ByRef result back into args(0);
        ' the next assert checks that the account comes back unchanged.
        Dim args() As Object = {"coordgraficos"}
        Assert.True(Llama(forma, "Validar_Usuario", args))
        Assert.Equal("coordgraficos", args(0))
        forma.Close()

        ' With no arguments the form follows the Sub Main path and asks for the career. The queued
        ' answer closes that dialog unchosen, the timer collects the closing message by itself,
        ' and the form ends up disposed.
        forma = Abre({}, Sub(f) f.Close())
        Assert.Equal({"NO seleccionó la carrera, la Aplicación será cerrada"}, Mensajes)
        Assert.True(forma.IsDisposed)
    End Sub

    <Fact>
    Public Sub El_Periodo_De_Inscripcion_Sale_Del_Mes()
        Dim forma = Abre(SIAA)
        ' Each tuple holds the input date, the expected return value, and the two cycle/period
        ' pairs expected in the ByRef slots. A December date yields S2 and S1 of the same cycle, a
        ' June date yields S1 of the next cycle and S2 of the current one, a January date yields
        ' S2 twice, and an October date returns False with all four left empty.
        Dim casos = {(#12/10/2026#, True, "2026-2027", "S2", "2026-2027", "S1"),
                     (#6/10/2027#, True, "2027-2028", "S1", "2026-2027", "S2"),
                     (#1/15/2027#, True, "2026-2027", "S2", "2026-2027", "S2"),
                     (#10/10/2026#, False, "", "", "", "")}
        For Each caso In casos
            ' Positions 1 to 4 start empty and receive the ByRef strings; Skip(1).Take(4) reads
            ' them back in that order.
            Dim args() As Object = {caso.Item1, "", "", "", "", True}
            Assert.Equal(caso.Item2, Llama(forma, "Calcular_Periodo_PreInscripcion_Valido", args))
            Assert.Equal({caso.Item3, caso.Item4, caso.Item5, caso.Item6}, args.Skip(1).Take(4).Cast(Of String))
        Next
        forma.Close()
    End Sub

    ''' <summary>
    ''' Builds a table shaped like the schedule query, with hours written with a dot. An empty hour
    ''' yields a table with no rows, which exercises the no-schedule branch.
    ''' </summary>
    Private Function Horario(ByVal fecha As Date, ByVal hora As String) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("fecha_inscripcion", GetType(Date))
        dt.Columns.Add("hora_inscripcion")
        If hora <> "" Then dt.Rows.Add(fecha, hora)
        Return dt
    End Function

    <Fact>
    Public Sub La_Fecha_Y_Hora_De_Inscripcion_Admiten_O_Rechazan()
        Dim forma = Abre(SIAA)
        ' Yesterday at any hour and today at 0.00 are both accepted with no message.
        Assert.True(Llama(forma, "Valida_Hora_Fecha_Inscripcion", Horario(Today.AddDays(-1), "23.00")))
        Assert.True(Llama(forma, "Valida_Hora_Fecha_Inscripcion", Horario(Today, "0.00")))
        Assert.Empty(Mensajes)
        Assert.False(Llama(forma, "Valida_Hora_Fecha_Inscripcion", Horario(Today, (Now.Hour + 1) & ".30")))
        Assert.False(Llama(forma, "Valida_Hora_Fecha_Inscripcion", Horario(#1/15/2099#, "10.30")))
        Assert.False(Llama(forma, "Valida_Hora_Fecha_Inscripcion", Horario(Today, "")))
        ' Each of the three rejections adds exactly one message, in call order. The text shows the
        ' date month-first and turns the dot in the hour into a colon.
        Assert.Equal(3, Mensajes.Count)
        Assert.EndsWith("a las " & (Now.Hour + 1) & ":30", Mensajes(0))
        Assert.Equal("Tu Hora y Fecha de Inscripción es: 01/15/2099 a las 10:30", Mensajes(1))
        Assert.Equal("NO ES TU HORA DE INSCRIPCION", Mensajes(2))
        forma.Close()
    End Sub

    <Fact>
    Public Sub La_Busqueda_Rechaza_Claves_Sin_Inscripcion_Posible()
        Dim forma = Abre(SIAA)
        For Each caso In {("", "¡ CAPTURA UNA CLAVE !"), ("12a4", " ¡ LA CLAVE UNICA SOLO LLEVA NUMEROS !"),
                          ("100004", "El Alumno NO tiene asignada FECHA DE INSCRIPCIÓN"),
                          ("999999", "El Alumno NO tiene asignada FECHA DE INSCRIPCIÓN"),
                          ("100003", "Tu Hora y Fecha de Inscripción es: 01/15/2099 a las 10:30")}
            ' Contesta with no answers only clears Mensajes, so each case sees just its own
            ' message. TextBox1 showing "?" means no student was displayed, even for 100003, whose
            ' inscription time is still ahead.
            Contesta()
            Busca(forma, caso.Item1)
            Assert.Equal({caso.Item2}, Mensajes)
            Assert.Equal("?", Texto(forma, "TextBox1"))
        Next
        forma.Close()
    End Sub

    <Fact>
    Public Sub El_Nombre_De_La_Tarjeta_Da_Materia_Grupo_Profesor_Y_Nivel()
        Dim forma = Abre(SIAA)
        ' The card name splits on underscores into subject, group, professor and level, which come
        ' back through ByRef positions 1 to 4.
        Dim args() As Object = {"2101_002_5002_1", "", "", "", ""}
        Assert.True(Llama(forma, "Regresa_Datos_Materia", args))
        Assert.Equal({"2101", "002", "5002", "1"}, args.Skip(1).Cast(Of String))
        ' A name without that shape returns False; the literals passed here simply discard the
        ' outputs.
        Assert.False(Llama(forma, "Regresa_Datos_Materia", "lv_grupo0", "", "", "", ""))
        forma.Close()
    End Sub

    ''' <summary>
    ''' All columns are untyped, so every cell is text, and each ParamArray row fills the columns in
    ''' the order they were named. With no rows the result is an empty table that still has its
    ''' schema.
    ''' </summary>
    Private Function Tabla(ByVal columnas As String, ParamArray filas()() As Object) As DataTable
        Dim dt As New DataTable
        For Each c In columnas.Split(","c)
            dt.Columns.Add(c)
        Next
        For Each f In filas
            dt.Rows.Add(f)
        Next
        Return dt
    End Function

    ''' <summary>Valida la materia 2101 con las tablas dadas; regresa el resultado y las banderas.</summary>
    Private Function Valida(ByVal inscrito As DataTable, ByVal kardex As DataTable, ByVal en_plan As DataTable,
                            ByVal reval As DataTable, ByVal plan As String, ByRef banderas As Object()) As Boolean
        ' The second table is an equivalence list from 2101 to 2001; the plan 2005 case later gets
        ' "2001" back from it.
        Dim datos As New DataSet
        datos.Tables.Add(Tabla("clave_materia,nombre"))
        datos.Tables.Add(Tabla("clave_materia,clave_materia_revalidada", {"2101", "2001"}))
        Dim vacia = Tabla("clave_materia,clave_materia_revalidada")
        ' The arguments are positional, so their order must match the constructor. The plan goes
        ' in both as an integer and as text.
        Dim obj As New CdllInscribirTaller("100005", "2101", "002", CInt(plan), 2023, "1", CONEXION, kardex, 0, "2026-2027", "S1",
                                           "2026-2027", "S2", inscrito, datos, "002", plan, en_plan, "2026-2027", "S1",
                                           Tabla("clave_materia"), reval, Tabla("clave_materia"), 1, "015")
        ' The array is passed to Invoke, so ByRef parameters come back in it. Position 4 holds the
        ' card being clicked (group 001), and the tests read positions 0, 1, 2, 3, 5 and 8.
        banderas = {"", True, False, "", "2101_001_5001_1", False, "", Nothing, 0S, False, 2S, "2023"}
        Return obj.GetType().GetMethod("Valida_Materia_Inscribirla").Invoke(obj, banderas)
    End Function

    <Fact>
    Public Sub CdllInscribirTaller_Decide_Por_Inscripcion_Kardex_Plan_Y_Revalidacion()
        Dim b() As Object = Nothing
        Dim ninguno = Tabla("clave_materia,clave_grupo,rpe_profesor,nivel_materia")
        Dim limpio = Tabla("clave_materia,estado_materia,numero_oportunidad")
        Dim fuera = Tabla("clave_materia")

        ' When the student already holds the clicked group, position 5 comes back True and
        ' position 2 False, with position 3 naming that inscription's card.
        Assert.False(Valida(Tabla("clave_materia,clave_grupo,rpe_profesor,nivel_materia", {"2101", "001", "5001", "1"}), limpio, fuera, fuera, "2018", b))
        Assert.Equal({True, "2101_001_5001_1", False}, {b(5), b(3), b(2)})
        ' When the existing inscription is in group 002 instead, positions 5 and 2 swap values.
        Assert.False(Valida(Tabla("clave_materia,clave_grupo,rpe_profesor,nivel_materia", {"2101", "002", "5002", "1"}), limpio, fuera, fuera, "2018", b))
        Assert.Equal({False, "2101_002_5002_1", True}, {b(5), b(3), b(2)})

        ' A kardex row for 2101 blocks the subject even though it is in the plan, and position 1
        ' comes back True.
        Assert.False(Valida(ninguno, Tabla("clave_materia,estado_materia,numero_oportunidad", {"2101", "A", "1"}), Tabla("clave_materia", {"2101"}), fuera, "2018", b))
        Assert.Equal({True, False, False}, {b(1), b(2), b(5)})

        ' Clean kardex plus the subject in the plan gives True, an empty position 0, and 2 in
        ' position 8.
        Assert.True(Valida(ninguno, limpio, Tabla("clave_materia", {"2101"}), fuera, "2018", b))
        Assert.Equal({"", 2S}, {b(0), b(8)})

        ' A subject outside the plan fails under plan 2018, passes under 2005 through the
        ' equivalence in datos, and passes under 2018 through a revalidation row, whose target
        ' then lands in position 0.
        Assert.False(Valida(ninguno, limpio, fuera, fuera, "2018", b))
        Assert.True(Valida(ninguno, limpio, fuera, fuera, "2005", b))
        Assert.Equal("2001", b(0))
        Assert.True(Valida(ninguno, limpio, fuera, Tabla("clave_materia,clave_materia_revalidada", {"2101", "2102"}), "2018", b))
        Assert.Equal("2102", b(0))
    End Sub

    <Fact>
    Public Sub La_Oportunidad_Cuenta_Los_Intentos_Del_Kardex()
        Dim calculo As New CCalcularNoOportunidad("100006", "2101", "2026-2027", "S2", CONEXION, 1, "002", 2018, 3)
        Dim evaluaciones As String = "", no_oportunidad As Short, examenes As Short, mensaje As String = ""
        ' The outputs are ByRef and reused by the second call, which overwrites evaluaciones and
        ' mensaje with its own values.
        calculo.Calcula_Oportunidad_Nueva(evaluaciones, no_oportunidad, examenes, mensaje, "2023")
        Assert.Equal({"3", "3", "1", ""}, {evaluaciones, CStr(no_oportunidad), CStr(examenes), mensaje})
        calculo = New CCalcularNoOportunidad("100006", "2102", "2026-2027", "S2", CONEXION, 1, "002", 2018, 3)
        calculo.Calcula_Oportunidad_Nueva(evaluaciones, no_oportunidad, examenes, mensaje, "2023")
        Assert.Equal({"2", "La materia ya está aprobada"}, {evaluaciones, mensaje})
    End Sub

    <Fact>
    Public Sub Inscribir_Distingue_Ya_Inscrita_Y_Cupo_Lleno()
        Dim forma = Abre(SIAA)
        ' Only the student key changes between calls; the result is compared through ToString.
        Dim inserta = Function(clave As String) Llama(forma, "Inserta_Materia_Inscrita_BD", clave, "002", "2101", "002", 1S, "2026-2027", "S2",
                                                       CUPOS.INTERMEDIO, "5002", "1", "", 2S, 1S, 2018S, "002", 2023S, "prueba")
        Assert.Equal("YA_INSCRITA", inserta("100002").ToString())
        Assert.Equal("CORRECTO", inserta("100006").ToString())
        ' Only the two failures add messages; CORRECTO adds none.
        Assert.Equal("CUPO_LLENO", inserta("100005").ToString())
        Assert.Equal({"NO se logró Inscribir la Materia. Ya la tenía Inscrita.",
                      "NO se logró inscribir la Materia. El CUPO de la Materia está completo." & vbCrLf & vbCrLf &
                      "Favor de volver a intentar la inscripción en otro Grupo"}, Mensajes)
        ' Tests run one at a time (parallelization is disabled at assembly level) against the same
        ' database, so the row inserted for 100006 is removed to leave the data as the other tests
        ' expect it.
        Consulta("delete from inscripciones where clave_unica = 100006")
        forma.Close()
    End Sub

    ''' <summary>Sin renglón de cupo para el nivel, los procedimientos regresan sólo el estado, sin el segundo resultado.</summary>
    <Fact>
    Public Sub Inscribir_Mover_Y_Quitar_Con_Un_Solo_Resultado()
        ' Runs the whole inscribe, move and remove scenario with no quota row for level 1 in
        ' career 002, then puts the row back with 0 in its last column.
        Consulta("delete from CupoActivoxNivelxCarrera where clave_carrera = '002' and nivel_materia = 1")
        Call New Trabajos().Click_En_Un_Grupo_Inscribe_Mueve_Y_Quita_Al_Alumno()
        Consulta("insert into CupoActivoxNivelxCarrera values ('002', 1, 0)")
    End Sub

    <Fact>
    Public Sub Una_Materia_Aprobada_No_Cumple_Los_Requisitos()
        Dim forma = Abre(SIAA)
        ' The level is moved to II first so that the 2102 card exists to be clicked.
        Contesta(Elige(1))
        Menu(forma, "CambiarNivelDeInscripciónToolStripMenuItem").PerformClick()
        Busca(forma, "100006")
        Click(forma, "2102_001_5003_2")
        Assert.Equal({"NO cumple con los requisitos para INSCRIBIRLA"}, Mensajes)
        ' The rejection leaves the card's list empty.
        Assert.Empty(Alumnos(Lista(forma, "2102_001_5003_2")))
        forma.Close()
    End Sub

End Class
