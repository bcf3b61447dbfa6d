' Handles a click on any taller group button. The button's name is parsed into subject, group,
' professor and level keys, and the student's tables are loaded into DS_Alumno. An external
' validator then decides whether the subject may be enrolled directly. Depending on its answer,
' the handler inserts a new enrollment, deletes one it flags for republishing, or moves an
' existing enrollment to the clicked group. It then reloads the group panels so the seat counts
' match the database. State shared across clicks lives in form fields such as borro, cupo_activo
' and lista_gruposxnivel; GRUPOS holds one group's data and the enums index dataset tables and
' encode query outcomes.
Imports System.Data.SqlClient
Imports Calcular_No_Oportunidad
Imports dll_para_Inscribir_taller
Imports Valida_Inscripcion_Taller

Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

    '*****************************************************************************************
    'TODO LO REFERENTE AL MANEJO DE LA INSCRIPCION A TALLER ESTA CONTENIDO EN ESTE ARCHI  *****
    'SOLO EXISTE UN BOTON DE CLICK PARA TODOS LOS GRUPOS DE LA CONTROL ARRAY        *****
    '*****************************************************************************************
    Private Sub Click_Grupo(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Work runs only when a student is loaded and borro is False. When borro is True, the Else
        ' branch below only clears the flag, so the click that follows a delete or a free-sample
        ' result is absorbed and simply re-arms the handler.
        If bandera_existe_alumno And Not borro Then
            'SI SE OPRIMIO UN BOTON
            lab_esperar.Text = VALIDANDO

            lab_esperar.Visible = True
            ' Refresh paints the wait label at once. Everything after this runs blocking database
            ' work on the UI thread, so without it the label would not appear until the handler
            ' finished.
            lab_esperar.Refresh()
            ' Reset on each click so a value from an earlier click is not reused; the validator
            ' receives it and it is later passed to the insert and the update.
            tipo_modalidad = 0
            ' Guarantees Inicia_Dlg_Alumno receives a dataset; every later read addresses its
            ' tables by TABLAS_ALUMN position.
            If DS_Alumno Is Nothing Then
                DS_Alumno = New DataSet
            End If

            Dim rpe_profesor As String = ""
            Dim clave_matxtrelacion As String = ""
            Dim si_cumplerequisito As Boolean = True
            Dim cadena_autoriza As String = ""
            Dim nombre_ctrl As String = ""
            Dim se_revalido As Boolean = False
            ' sender is Object, so .name is resolved late-bound. The clicked control's name is the
            ' only thing that identifies the group, and it is also handed to the validator.
            Dim nombre_ctrl_click As String = sender.name
            Dim es_muestralibre As Boolean = False

            Dim nivel_materia As String = ""
            Dim cupo_inscribe As CUPOS

            ' mat_republicar, se_revalido, si_cumplerequisito and es_muestralibre are filled by
            ' the validator and, when it refuses direct enrollment, pick which Else branch runs.
            Dim mat_republicar As Boolean

            ' Fills the form fields clave_materia and clave_grupo and the locals rpe_profesor and
            ' nivel_materia from the control name. On False the whole handler skips straight to
            ' hiding the wait label.
            If Regresa_Datos_Materia(sender.name, clave_materia, clave_grupo, rpe_profesor, nivel_materia) Then

                ' The form is built with the parsed keys, used only to run Inicia_Dlg_Alumno
                ' against DS_Alumno, and disposed right after.
                Dim frm_datos_alumno As New F_Alumno(clave_materia, clave_grupo, ciclo_inscripcion, periodo_inscripcion, clave_carrera, sqlconexion, clave_unica, lab_generacion.Text) 'DEBE SER EL 1ER DATO
                Dim oportunidad_aux As Short = 0

                frm_datos_alumno.Inicia_Dlg_Alumno(clave_unica, DS_Alumno)
                If Not frm_datos_alumno Is Nothing Then
                    frm_datos_alumno.Dispose()
                    frm_datos_alumno = Nothing
                End If
                If Not DS_Alumno Is Nothing Then
                    ' Computed before the validator is built because it is one of the validator's
                    ' constructor arguments.
                    tipo_ingreso = Regresa_Tipo_Ingreso()

                    '*******************************************************************************
                    'AQUI SE MOVIERON LA FORMA EN QUE SE MUESTRAN LOS DATOS DEL ALUMNO ******
                    'PARA DEJARLA DEL MOMENTO LO DEJO COMO ESTABA PORQUE CONSULTAR_BD LEE PLAN_ALUMNO
                    Muestra_Datos_Alumno(True, DS_Alumno.Tables(TABLAS_ALUMN.DATOS).Rows(0))

                    ' Starts as ERRORR, so the student panel is refreshed only after an insert or
                    ' update that actually returns CORRECTO.
                    Dim estado As EDO_CONSULTA_BD = EDO_CONSULTA_BD.ERRORR
                    Dim obj_valida_inscripcion As CdllInscribirTaller
                    ' Reads Rows(0) of DATOS and PLAN, so both tables must hold at least one row.
                    ' The plan number is taken from the first column of PLAN and converted with
                    ' CInt.
                    obj_valida_inscripcion = New CdllInscribirTaller(clave_unica, clave_materia,
                                                                          clave_carrera, CInt(DS_Alumno.Tables(TABLAS_ALUMN.PLAN).Rows(0).Item(0)),
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.DATOS).Rows(0).Item("generacion"),
                                                                          nivel_materia, My.Settings.Meztli, DS_Alumno.Tables(TABLAS_ALUMN.KARDEX),
                                                                          area, ciclo_actual, periodo_actual, ciclo_inscripcion, periodo_inscripcion,
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.TALLER_INSCRITO), DS_DatosInscripcion,
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.DATOS).Rows(0).Item("clave_carrera"),
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.DATOS).Rows(0).Item("clave_plan_estudios"),
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.EXISTE_EN_PLAN),
                                                                          ciclo_actual, periodo_actual,
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.PRE_INSC),
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.MAT_AUTORIZ_REVAL),
                                                                          DS_Alumno.Tables(TABLAS_ALUMN.MAT_AUTORIZ),
                                                                          tipo_ingreso,
                                                                          "015")

                    ' True means the clicked subject may be enrolled directly. False leads to the
                    ' branches below, chosen by the output flags in the order republish,
                    ' revalidation, requirement message and free sample.
                    If obj_valida_inscripcion.Valida_Materia_Inscribirla(clave_matxtrelacion, si_cumplerequisito,
                                                                  se_revalido, nombre_ctrl, nombre_ctrl_click,
                                                                  mat_republicar, cadena_autoriza, panel_principal, tipo_modalidad, es_muestralibre,
                                                                     modalidad_inscripcion, lab_generacion.Text) Then
                        If Not obj_valida_inscripcion Is Nothing Then
                            obj_valida_inscripcion = Nothing
                        End If
                        ' Copy taken before the insert. The insert receives cupo_inscribe, and the
                        ' comparison after it reloads the group panels only when cupo_inscribe no
                        ' longer matches cupo_activo.
                        cupo_inscribe = cupo_activo
                        ' Created only on the direct path, after the second validation succeeds,
                        ' to compute the attempt number stored with the new enrollment.
                        Dim objeto_cal_oportunidad As CCalcularNoOportunidad
                        ' Receives the same My.Settings.Meztli value that is given to the other
                        ' library objects in this handler.
                        Dim objeto_valida_inscri As CValidaInscripcionTaller = New CValidaInscripcionTaller(My.Settings.Meztli)
                        Dim bandera_valida_inscripcion As Boolean = False
                        Dim cupo_valida As CUPOS

                        ' When the first validator returned a related key, that key is used for
                        ' this check and for the attempt count. The insert below still stores
                        ' clave_materia.
                        If Not clave_matxtrelacion = "" Then

                            bandera_valida_inscripcion =
                            objeto_valida_inscri.Valida_Inscripcion_Taller(clave_matxtrelacion, clave_carrera,
                                                                            rpe_profesor, ciclo_inscripcion,
                                                                            periodo_inscripcion, clave_unica, plan, cupo_valida,
                                                                            True, False, "", clave_grado, nivel)
                        Else


                            bandera_valida_inscripcion =
                            objeto_valida_inscri.Valida_Inscripcion_Taller(clave_materia, clave_carrera,
                                                                            rpe_profesor, ciclo_inscripcion,
                                                                            periodo_inscripcion, clave_unica, plan, cupo_valida,
                                                                            True, False, "", clave_grado, nivel)

                        End If


                        If bandera_valida_inscripcion Then 'DETERMINA QUE CUMPLIO CON TODO LO NECESARIO PARA PODER INSCRIBIR
                            Dim solo_oportuni As Short = 0
                            Dim msg_oportuni As String = ""

                            If Not clave_matxtrelacion = "" Then
                                'SABEMOS QUE ES MODALIDAD EN LINIA O ES MATERIA QUE SE INSCRIBE POR EQUIVALENCIA
                                objeto_cal_oportunidad = New CCalcularNoOportunidad(clave_unica, clave_matxtrelacion, ciclo_inscripcion,
                                              periodo_inscripcion, My.Settings.Meztli, 1, clave_carrera, plan, 0)
                                ' Writes the attempt number into oportunidad_aux, which starts at
                                ' 0, and the insert then records it.
                                objeto_cal_oportunidad.Calcula_Oportunidad_Nueva(oportunidad_aux, solo_oportuni, 0, msg_oportuni, lab_generacion.Text)
                                ' cupo_inscribe is handed to the insert. The insert may replace
                                ' it, and the comparison after this block depends on that.
                                estado = Inserta_Materia_Inscrita_BD(clave_unica, clave_grupo, clave_materia,
                                                     clave_carrera, oportunidad_aux, ciclo_inscripcion, periodo_inscripcion,
                                                     cupo_inscribe, rpe_profesor, nivel_materia,
                                                     cadena_autoriza, tipo_modalidad,
                                                     1, plan, clave_carrera, lab_generacion.Text, user)
                                ' Cleared so the next click is processed normally.
                                borro = False
                            Else
                                objeto_cal_oportunidad = New CCalcularNoOportunidad(clave_unica, clave_materia, ciclo_inscripcion,
                                              periodo_inscripcion, My.Settings.Meztli, 1, clave_carrera, plan, 0)
                                objeto_cal_oportunidad.Calcula_Oportunidad_Nueva(oportunidad_aux, solo_oportuni, 0, msg_oportuni, lab_generacion.Text)
                                estado = Inserta_Materia_Inscrita_BD(clave_unica, clave_grupo, clave_materia,
                                                     clave_carrera, oportunidad_aux, ciclo_inscripcion, periodo_inscripcion,
                                                     cupo_inscribe, rpe_profesor, nivel_materia, cadena_autoriza, tipo_modalidad,
                                                     1, plan, clave_carrera, lab_generacion.Text, user)
                                borro = False
                            End If
                            ' Refreshes the student panel only when the write succeeded. A failed
                            ' insert leaves the display untouched.
                            If estado = EDO_CONSULTA_BD.CORRECTO Then
                                Muestra_Datos_Alumno(False, Nothing)
                            End If
                            ' A changed seat value means the groups' counts moved. The new value
                            ' is kept as cupo_activo and the panels are rebuilt from a fresh
                            ' Consulta_Talleres_BD for nivel_taller.
                            If Not cupo_inscribe = cupo_activo Then
                                cupo_activo = cupo_inscribe
                                lista_gruposxnivel = Regresa_Lista_Grupos_TallerxNivel(nivel_taller,
                                                                                             Consulta_Talleres_BD(clave_carrera, ciclo_inscripcion, periodo_inscripcion))
                                If Not (lista_gruposxnivel Is Nothing) AndAlso lista_gruposxnivel.Count > 0 Then
                                    ' On failure the handler hides the label and returns early.
                                    ' This skips both the final panel reload and the focus return
                                    ' to tb_clave_unica_tl.
                                    If Not Actualiza_Inscritos_PanelesxGrupos(lista_gruposxnivel) Then
                                        lab_esperar.Visible = False
                                        lab_esperar.Refresh()
                                        Exit Sub
                                    End If
                                Else
                                    'NO HAY GRUPOS NO HAY CUPO
                                    MessageBox.Show("NO Existen Grupos para el Nivel: " + RegresaNivelTallerArabigo(nivel_taller, clave_carrera), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    ' Update repaints the form's invalidated areas right after the
                                    ' modal message closes.
                                    Update()
                                End If
                            End If
                        End If

                    Else
                        'SI ACTUALIZA PANELES
                        If Not obj_valida_inscripcion Is Nothing Then
                            ' Drops the validator reference before branching on its output flags.
                            obj_valida_inscripcion = Nothing
                        End If

                        'EL METODO DE INSCRIBIBIR NO DA CLAVE DE MATERIA COMO RESPUESTA AL INSERTAR A LA MISMA SI NO AL CUPO
                        If mat_republicar Then
                            'MARCAMOS SU MATERIA A REPUBLICAR
                            'BORRA  DEL CUPO
                            Dim solo_cve_mat = "", solo_cve_grupo = "", solo_rpe_profesor = ""

                            ' nombre_ctrl names the control of the enrollment the validator
                            ' returned. It is parsed the same way as the clicked button's name,
                            ' and a parse failure is reported as an inscription error.
                            If Regresa_Datos_Materia(nombre_ctrl, solo_cve_mat, solo_cve_grupo, solo_rpe_profesor, nivel_materia) Then
                                ' Deletes the enrollment whose keys were parsed from nombre_ctrl,
                                ' not the clicked group. nivel_materia was overwritten by that
                                ' parse, so the delete receives the level of the nombre_ctrl
                                ' control.
                                If Elimina_Materia_Inscrita_BD(clave_unica, solo_cve_mat, solo_cve_grupo,
                                                     ciclo_inscripcion, periodo_inscripcion, clave_carrera,
                                                     nivel_materia, plan, lab_generacion.Text) = EDO_CONSULTA_BD.CORRECTO Then
                                    ' Set only when the delete returns CORRECTO, so the next click
                                    ' is absorbed by the borro check at the top.
                                    borro = True
                                End If
                            Else
                                ' Reached when nombre_ctrl cannot be parsed. Nothing is deleted
                                ' and borro keeps its value.
                                MessageBox.Show("Ocurrió un error al inscribir", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Update()
                            End If
                        ElseIf se_revalido Then
                            'LABS O ALG
                            '*****ACTUALIZA EL CUPO SI TODO CUMPLIO
                            'OBTENER LA CLAVE DE LA MATERIA PROPIA DE LA MISMA COMO HO
                            'SI SE INSCRIBIO OK ESTE CODIGO SI NO AQUI TERMINA
                            'UPDATE DIRECTAMENTE SOBRE EL CUPO DENTRO DE BD, SI CUMPLIO

                            'ORIGINALMENTE SI CUMPLE PERO NO ESTA O ES REVALIDADA
                            ' son laboratorios
                            Dim objeto_valida_inscri As CValidaInscripcionTaller = New CValidaInscripcionTaller(My.Settings.Meztli)
                            ' This path repeats the second validation of the direct path but ends
                            ' in an update instead of an insert.
                            Dim bandera_valida_inscripcion As Boolean = False
                            Dim cupo_valida As CUPOS

                            ' Same key choice as the direct path: the related key when present,
                            ' otherwise the clicked subject.
                            If Not clave_matxtrelacion = "" Then

                                bandera_valida_inscripcion =
                                objeto_valida_inscri.Valida_Inscripcion_Taller(clave_matxtrelacion, clave_carrera,
                                                                                rpe_profesor, ciclo_inscripcion,
                                                                                periodo_inscripcion, clave_unica, plan, cupo_valida, True, False, "", clave_grado, nivel)
                            Else


                                bandera_valida_inscripcion =
                                objeto_valida_inscri.Valida_Inscripcion_Taller(clave_materia, clave_carrera,
                                                                                rpe_profesor, ciclo_inscripcion,
                                                                                periodo_inscripcion, clave_unica, plan, cupo_valida, True, False, "", clave_grado, nivel)

                            End If

                            If bandera_valida_inscripcion Then
                                Dim materia_a_actualizar As String = "", gpo_a_actualizar As String = "", rpe_a_actualizar As String = ""
                                ' Copy taken before the update so the comparison below can detect
                                ' whether the update replaced it.
                                Dim cupo_actualiza As CUPOS = cupo_activo

                                ' Parsing nombre_ctrl also overwrites nivel_materia, so the update
                                ' receives the level parsed from that control.
                                If Regresa_Datos_Materia(nombre_ctrl, materia_a_actualizar, gpo_a_actualizar, rpe_a_actualizar, nivel_materia) Then
                                    ' Receives the clicked group's keys and, separately, the keys
                                    ' parsed from nombre_ctrl. Both the new and the existing
                                    ' enrollment are identified in one call.
                                    estado = Actualiza_Materia_Inscrita_BD(clave_unica, clave_grupo, clave_materia, clave_carrera, ciclo_inscripcion,
                                                                           periodo_inscripcion, cupo_actualiza, rpe_profesor, nivel_materia, gpo_a_actualizar,
                                                                           materia_a_actualizar, rpe_a_actualizar, plan, clave_carrera, lab_generacion.Text)
                                    ' As on the direct path, the student panel is refreshed only
                                    ' after a successful write.
                                    If estado = EDO_CONSULTA_BD.CORRECTO Then
                                        Muestra_Datos_Alumno(False, Nothing)
                                    End If
                                    ' Same change test as the direct path: panels are reloaded
                                    ' here only when the update replaced cupo_actualiza.
                                    If Not cupo_actualiza = cupo_activo Then
                                        ' Stores the new seat value so later clicks compare
                                        ' against it.
                                        cupo_activo = cupo_actualiza
                                        lista_gruposxnivel = Regresa_Lista_Grupos_TallerxNivel(nivel_taller,
                                                                                     Consulta_Talleres_BD(clave_carrera, ciclo_inscripcion, periodo_inscripcion))
                                        If Not (lista_gruposxnivel Is Nothing) AndAlso lista_gruposxnivel.Count > 0 Then
                                            ' Same early exit as the direct path. The focus return
                                            ' at the end is skipped.
                                            If Not Actualiza_Inscritos_PanelesxGrupos(lista_gruposxnivel) Then
                                                lab_esperar.Visible = False
                                                lab_esperar.Refresh()
                                                Exit Sub
                                            End If

                                        Else
                                            'NO HAY GRUPOS NO HAY CUPO
                                            MessageBox.Show("NO Existen Grupos para el Nivel: " + RegresaNivelTallerArabigo(nivel_taller, clave_carrera), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Update()
                                        End If
                                    End If

                                Else
                                    ' A parse failure of nombre_ctrl is reported as an inscription
                                    ' error, and no update is attempted.
                                    MessageBox.Show("Ocurrió un error al inscribir", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Update()
                                End If

                            End If
                        ElseIf si_cumplerequisito Then
                            ' Reached only when the validator refused and set neither
                            ' mat_republicar nor se_revalido, with si_cumplerequisito left True,
                            ' which is also its starting value.
                            MessageBox.Show("NO cumple con los requisitos para INSCRIBIRLA", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Update()
                        ElseIf es_muestralibre Then
                            ' A free-sample result changes nothing in the database. It only sets
                            ' borro, so the next click is absorbed.
                            borro = True
                        End If
                    End If

                    'TODO ESTO ANTES ERA EL TIMER DE MANEJO DE INSCRIPCION ******

                    lista_gruposxnivel = Regresa_Lista_Grupos_TallerxNivel(nivel_taller,
                                                                                Consulta_Talleres_BD(clave_carrera, ciclo_inscripcion, periodo_inscripcion))
                    ' Runs after every outcome once the student's data loaded, even when a branch
                    ' above already rebuilt the panels. The panels therefore match the database
                    ' whatever path was taken.
                    If Not (lista_gruposxnivel Is Nothing) AndAlso lista_gruposxnivel.Count > 0 Then
                        'ACTUALIZA PANELES DEACUERDO A LOS CAMBIOS
                        If Not Actualiza_Inscritos_PanelesxGrupos(lista_gruposxnivel) Then
                            lab_esperar.Visible = False
                            lab_esperar.Refresh()
                        End If
                    Else
                        ' No groups for nivel_taller. The message shows the level as returned by
                        ' RegresaNivelTallerArabigo for the career.
                        MessageBox.Show("NO Existen Grupos para el Nivel: " + RegresaNivelTallerArabigo(nivel_taller, clave_carrera), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Update()
                    End If

                Else
                    ' DS_Alumno was Nothing after the loader ran. The student panel is refreshed
                    ' the same way as after a successful write, and no enrollment is attempted.
                    Muestra_Datos_Alumno(False, Nothing)
                    MessageBox.Show("Error al realizar la INSCRIPCION", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Update()
                End If

            End If

        Else
            ' Consumes the click that follows a delete or free-sample result and re-arms the
            ' handler.
            If borro Then
                borro = False
            End If
        End If

        lab_esperar.Visible = False
        lab_esperar.Refresh()

        ' Returns the caret to the student key box so the next student can be typed without using
        ' the mouse.
        tb_clave_unica_tl.Select()
        tb_clave_unica_tl.Focus()

    End Sub


    ''' <summary>
    ''' Holds one taller group's data for building the group panels. ptr_list lets each value carry
    ''' a list of other GRUPOS.
    ''' </summary>
    Public Structure GRUPOS

        '*******************************************************
        'INFORMACION QUE SE NECESITA PARA CONSULTAR LOS TALLERES DEL TRIMESTRE
        '*******************************************************
        Public clave_materia As String
        Public nombre_materia As String
        Public clave_grupo As String
        Public rpe_profesor As Integer
        Public nombre_salon As String
        Public dias As String '- En valor numérico, y que sume a 7. (ejemplo: M=1, Sab =6, etc. y para el caso de dos o tres días sería 10, 15, 20, 21, etc.)
        Public hora_inicio As Double
        Public hora_final As Double
        Public cupo_total As Short
        Public cupo_intermedio As Short
        Public nombre_profesor As String
        Public nivel As Short
        Public ptr_list As List(Of GRUPOS)
        '*******************************************************
        Public fotografia As Image

        ''' <summary>
        ''' Sets every field except dias, hora_inicio, hora_final and ptr_list. Those stay Nothing
        ''' or 0 until assigned through the public fields.
        ''' </summary>
        Public Sub New(ByVal clave_mat As String, ByVal materia As String, ByVal grupo As String,
                        ByVal rpe As Integer, ByVal salon As String, ByVal cupo_total1 As Short,
                        ByVal profesor As String, ByVal nivell As Short, ByVal cupo_medio As Short, ByVal foto As Image)
            clave_materia = clave_mat
            nombre_materia = materia
            clave_grupo = grupo
            rpe_profesor = rpe
            nombre_salon = salon
            cupo_total = cupo_total1
            nombre_profesor = profesor
            nivel = nivell
            cupo_intermedio = cupo_medio
            fotografia = foto
        End Sub

        ''' <summary>
        ''' These getters are Private, so only code inside the structure can call them. Code
        ''' elsewhere reads the public fields directly.
        ''' </summary>
        Private Function Regresa_Clave_Materia() As String
            Return clave_materia
        End Function

        Private Function Regresa_Nombre_Materia() As String
            Return nombre_materia
        End Function

        Private Function Regresa_Clave_Grupo() As String
            Return clave_grupo
        End Function

        ''' <summary>
        ''' Returns the Integer rpe_profesor as a String through implicit conversion, for example
        ''' 1234 becomes "1234".
        ''' </summary>
        Private Function Regresa_RPE() As String
            Return rpe_profesor
        End Function

        Private Function Regresa_Nombre_Salon() As String
            Return nombre_salon
        End Function

        Private Function Regresa_dias() As String
            Return dias
        End Function

        Private Function Regresa_Inicio() As Double
            Return hora_inicio
        End Function

        Private Function Regresa_Final() As Double
            Return hora_final
        End Function

        Private Function Regresa_Cupo_Total() As Short
            Return cupo_total
        End Function

        Private Function Regresa_Cupo_Intermedio() As Short
            Return cupo_intermedio
        End Function

        Private Function Regresa_Nombre_Profesor() As Short
            Return nombre_profesor
        End Function

    End Structure

    ''' <summary>
    ''' The values are not in declaration order. NIVELES is 1 and LINEA_CORTE is 2, so comparisons
    ''' must use the names and not the position in the list.
    ''' </summary>
    Private Enum MODALIDAD
        NO_HAY = 0
        LINEA_CORTE = 2
        NIVELES = 1
    End Enum

    ''' <summary>
    ''' Values are calendar month numbers, so a month taken from a date can be compared with them
    ''' directly.
    ''' </summary>
    Public Enum MESES_CICLO_ACTUAL
        ENERO = 1
        AGOSTO = 8
    End Enum

    ''' <summary>
    ''' Also calendar month numbers, kept apart from MESES_CICLO_ACTUAL so the two sets of months
    ''' can be tested separately.
    ''' </summary>
    Public Enum MESES_CICLO_MAS_1
        MAYO = 5
        JUNIO = 6
        JULIO = 7
        DIC = 12
    End Enum

    ''' <summary>
    ''' Three states for a subject's standing in the student's plan. Zero, the default for an unset
    ''' value, means not in the plan.
    ''' </summary>
    Public Enum MATERIA_PLAN
        NO_ESTA = 0
        SI_ESTA = 1
        SE_REVALIDA = 2
    End Enum

    ''' <summary>
    ''' ERRORR is 0, which is also the default for an unset value. CORRECTO is the only result the
    ''' click handler checks before refreshing the student panel.
    ''' </summary>
    Public Enum EDO_CONSULTA_BD
        CORRECTO = 1
        ERRORR = 0
        CUPO_LLENO = 2
        NO_EXISTE = 3
        YA_INSCRITA = 4
    End Enum

    ''' <summary>
    ''' Positions of tables in DS_Alumno, read as Tables(TABLAS_ALUMN.X). They must match the order
    ''' in which the tables are added to the dataset, or every read gets the wrong table.
    ''' </summary>
    Public Enum TABLAS_ALUMN
        DATOS = 0
        PLAN = 1
        TALLER_INSCRITO = 2
        KARDEX = 3
        EXISTE_EN_PLAN = 4
        PRE_INSC = 5
        MAT_AUTORIZ_REVAL = 6
        MAT_AUTORIZ = 7
        DAT_TALLER_KARDEX = 8
    End Enum

    ''' <summary>
    ''' Positional table indices for a second dataset. Like TABLAS_ALUMN, they depend on the order
    ''' in which its tables are filled.
    ''' </summary>
    Public Enum TABLAS_INSCRIP
        MATERIAS = 0
        MATREVAL = 1
        CICLOS_ESC = 2
        PROFES = 3
        CUPO_ACTIVO = 4
        GPOS_TALLER = 5
    End Enum

    ''' <summary>
    ''' Labels for the kinds of subject lists the form works with: enrolled, required, revalidated,
    ''' next, all and pre-enrolled.
    ''' </summary>
    Public Enum LMATERIAS
        INSCRITAS = 0
        REQUISITO = 1
        REQ_TALLER = 2
        REVALIDADAS = 3
        SIGUIENTES = 4
        TODAS = 5
        PRE_INSCRITAS = 6
        PRE_INSCRITASxSESION = 7
    End Enum

End Class
