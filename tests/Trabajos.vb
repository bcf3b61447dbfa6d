''' <summary>Una prueba corta por cada trabajo del programa, sobre los dos sustitutos.</summary>
Public Class Trabajos

    <Fact>
    Public Sub Inicio_Normal_Muestra_Los_Grupos_Del_Nivel_I_O_Cierra_Fuera_De_Periodo()
        ' With no arguments the career is chosen from a dialog, here the second entry. The outcome
        ' depends on today's month, matching the period rule: only December or January allow
        ' loading the groups.
        Dim forma = Abre({}, Elige(1))
        If Today.Month = 12 OrElse Today.Month = 1 Then
            Assert.Equal("DISEÑO GRÁFICO", Texto(forma, "lab_nombre_carrera"))
            Assert.Contains("100002", Alumnos(Lista(forma, "2101_002_5002_1")))
            Assert.NotNull(Lista(forma, "2101_001_5001_1"))
            forma.Close()
        Else
            Assert.NotEmpty(Mensajes)
            ' Outside that window at least one message appears, and the form is either disposed or
            ' shows no cards.
            Assert.True(forma.IsDisposed OrElse Lista(forma, "2101_002_5002_1") Is Nothing)
        End If
    End Sub

    <Fact>
    Public Sub Inicio_SIAA_Usa_Carrera_Ciclo_Y_Periodo_Dados()
        Dim forma = Abre(SIAA)
        Assert.Equal("DISEÑO GRÁFICO", Texto(forma, "lab_nombre_carrera"))
        Assert.Equal("I", Texto(forma, "lab_nivel_taller"))
        Assert.Contains("100002", Alumnos(Lista(forma, "2101_002_5002_1")))
        ' Re-running the query must leave table 5 with the same row count, so a reload does not
        ' add duplicate rows.
        Dim grupos As Integer = Campo(forma, "DS_DatosInscripcion").Tables(5).Rows.Count
        Llama(forma, "Consulta_Datos_Inscripcion_BD", "002", "2026-2027", "S2", 1S)
        Assert.Equal(grupos, Campo(forma, "DS_DatosInscripcion").Tables(5).Rows.Count)
        forma.Close()
    End Sub

    <Fact>
    Public Sub Enter_Sobre_La_Clave_Muestra_Al_Alumno()
        Dim forma = Abre(SIAA)
        Busca(forma, "100001")
        Assert.Equal("GARCÍA LÓPEZ ANA", Texto(forma, "TextBox1"))
        Assert.Equal("2023", Texto(forma, "lab_generacion"))
        Assert.Equal("2018", Texto(forma, "lab_plan_estudios"))
        Assert.Equal("DISEÑO GRÁFICO", Texto(forma, "lab_carrera"))
        Assert.Empty(Mensajes)
        forma.Close()
    End Sub

    <Fact>
    Public Sub Click_En_Un_Grupo_Inscribe_Mueve_Y_Quita_Al_Alumno()
        ' Switches the career to modality 1 for this scenario and restores 2 at the end; the
        ' database row is expected to record modality 1 and opportunity 1.
        Consulta("update modalidades_inscripcion set id_tipo_modalidad = 1 where clave_carrera = '002'")
        Dim forma = Abre(SIAA)
        Busca(forma, "100001")
        Click(forma, "2101_001_5001_1")
        Assert.Contains("100001", Alumnos(Lista(forma, "2101_001_5001_1")))
        Assert.Equal({1, 1}, Consulta("select num_oportunidad, tipo_modalidad from inscripciones where clave_unica = 100001").Rows(0).ItemArray.Select(Function(v) CInt(v)))

        ' A second click on a different group moves the student, and a third click on the group
        ' the student holds removes the inscription, both in the list and in the database.
        Busca(forma, "100001")
        Click(forma, "2101_002_5002_1")
        Assert.DoesNotContain("100001", Alumnos(Lista(forma, "2101_001_5001_1")))
        Assert.Contains("100001", Alumnos(Lista(forma, "2101_002_5002_1")))

        Busca(forma, "100001")
        Click(forma, "2101_002_5002_1")
        Assert.DoesNotContain("100001", Alumnos(Lista(forma, "2101_002_5002_1")))
        Assert.Equal(0, Consulta("select * from inscripciones where clave_unica = 100001").Rows.Count)
        Assert.Empty(Mensajes)
        Consulta("update modalidades_inscripcion set id_tipo_modalidad = 2 where clave_carrera = '002'")
        forma.Close()
    End Sub

    <Fact>
    Public Sub Cambiar_Nivel_Muestra_Los_Grupos_Del_Nivel_Elegido()
        Dim forma = Abre(SIAA)
        Contesta(Elige(1))
        Menu(forma, "CambiarNivelDeInscripciónToolStripMenuItem").PerformClick()
        Assert.Equal("II", Texto(forma, "lab_nivel_taller"))
        Assert.NotNull(Lista(forma, "2102_001_5003_2"))
        Assert.Null(Lista(forma, "2101_002_5002_1"))
        ' Rebuilds the level II cards by calling the internal steps directly; the last step
        ' returns True when given the group list and False.
        Llama(forma, "Elimina_Paneles_Existentes")
        Dim grupos = Llama(forma, "Regresa_Lista_Grupos_TallerxNivel", 2S, Llama(forma, "Consulta_Talleres_BD", "002", "2026-2027", "S2"))
        Assert.True(Llama(forma, "Ajustar_Numero_PanelesxGrupos_inicial", grupos, False))

        Consulta("delete from CupoActivoxNivelxCarrera where clave_carrera = '002' and nivel_materia = 1")
        Contesta(Elige(0))
        Menu(forma, "CambiarNivelDeInscripciónToolStripMenuItem").PerformClick()
        Assert.Equal({"Ocurrió un error al consultar la BD, NO se cambió el NIVEL"}, Mensajes)
        Assert.Equal("II", Texto(forma, "lab_nivel_taller"))
        Assert.NotNull(Lista(forma, "2102_001_5003_2"))
        Consulta("insert into CupoActivoxNivelxCarrera values ('002', 1, 0)")
        forma.Close()
    End Sub

    <Fact>
    Public Sub Cambiar_Tipo_De_Cupo_Guarda_El_Cupo_Y_Lo_Muestra()
        Dim forma = Abre(SIAA)
        Contesta(Elige(1))
        ' The menu handler is invoked directly with a null sender. Choosing the second entry
        ' stores True and shows a quota of 30; the first entry shows 25; closing the dialog only
        ' adds a message.
        Llama(forma, "CambiarTipoDeCupoToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal(True, Consulta("select cupo_total_activo from CupoActivoxNivelxCarrera where clave_carrera = '002' and nivel_materia = 1").Rows(0)(0))
        Assert.Equal("CUPO: 30", Texto(forma, "Label2"))
        Contesta(Elige(0))
        Llama(forma, "CambiarTipoDeCupoToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal("CUPO: 25", Texto(forma, "Label2"))
        Contesta(Sub(f) f.Close())
        Llama(forma, "CambiarTipoDeCupoToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal({"NO HIZO EL CAMBIO DE TIPO DE CUPO"}, Mensajes)
        forma.Close()
    End Sub

    <Fact>
    Public Sub Actualizar_Vuelve_A_Leer_Los_Inscritos()
        Dim forma = Abre(SIAA)
        ' The row is inserted behind the form's back, so it appears only after Actualizar rereads
        ' the inscriptions.
        Consulta("insert into inscripciones values (100005, '2026-2027', 'S2', 2101, '001', 5001, 1, '002', 1, '', 2, 1, 2005, '002', 2023, 'otro')")
        Menu(forma, "ActualizarToolStripMenuItem").PerformClick()
        Assert.Contains("100005", Alumnos(Lista(forma, "2101_001_5001_1")))
        Assert.True(Llama(forma, "Actualiza_Inscritos_PanelesxGrupos", Campo(forma, "lista_gruposxnivel")))
        Consulta("delete from inscripciones where clave_unica = 100005")
        forma.Close()
    End Sub

    <Fact>
    Public Sub Cerrar_Cierra_La_Forma()
        Dim forma = Abre(SIAA)
        Menu(forma, "CerrarToolStripMenuItem").PerformClick()
        Assert.True(forma.IsDisposed)
    End Sub

    <Fact>
    Public Sub Consulta_MateriasxPlanEstudio_TE_Da_El_Tipo_De_La_Materia_Del_Plan()
        Dim forma = Abre(SIAA)
        Dim clave_tipo As Int16 = 0
        ' The subject type comes back through the ByRef argument; a subject not in the plan
        ' returns False.
        Assert.True(forma.Consulta_MateriasxPlanEstudio_TE("2101", "2018", "002", clave_tipo))
        Assert.Equal(1S, clave_tipo)
        Assert.False(forma.Consulta_MateriasxPlanEstudio_TE("3101", "2018", "002", clave_tipo))
        forma.Close()
    End Sub

End Class
