' Lets the operator switch the workshop level and the active quota type for the current enrollment
' cycle, and looks up a student by numeric key before enrollment. Both menu handlers take a value
' from a modal dialog, read or write the quota in CupoActivoxNivelxCarrera, then rebuild or
' refresh the group panels from the workshops of the form's carrera, cycle and period. The key
' handler runs on Enter: EsNumerico filters the key, Consulta_Alumno2_BD fetches the enrollment
' date and hour that Valida_Hora_Fecha_Inscripcion checks, and only then Consulta_Alumno_TE loads
' the record that Muestra_Datos_Alumno shows. Each query opens and closes the shared sqlconexion
' itself, so one query cannot start while another holds it open. Muestra_Datos_Alumno also sets
' the plan that the next lookup sends and the bandera_existe_alumno flag.
Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

#Region "CAMBIAR NIVEL O CUPO ACTIVO PARA EL CICLO EN CURSO"

    ''' <summary>
    ''' Lets the operator pick a new workshop level. The While True block makes a single pass, and
    ''' Exit While or Exit Sub leaves it. The level is applied only if its quota type can be read,
    ''' and the group panels are then rebuilt from the current carrera, cycle and period, filtered
    ''' to that level. Cancelling the dialog (NIVELES.NINGUNO) changes nothing but still passes
    ''' through the wait label and focus reset at the end.
    ''' </summary>
    Private Sub CambiarNivelDeInscripciónToolStripMenuItem_Click(
       sender As Object, e As EventArgs) Handles CambiarNivelDeInscripciónToolStripMenuItem.Click

        Dim nivel_seleccionado As NIVELES
        Dim dlg_niveles As F_Nivel

        While True
            'Selecciona un Nivel
            dlg_niveles = New F_Nivel
            nivel_seleccionado = dlg_niveles.Inicia_Dlg_Niveles(panel_principal, clave_carrera)

            ' The wait label appears after the dialog closes, even on cancel. It is hidden again
            ' at the end or on the early exit below.
            Me.lab_esperar.Text = ACTUALIZANDO
            Me.lab_esperar.Visible = True
            Me.lab_esperar.Refresh()

            ' Only the dialog's return value is used, so the dialog is disposed as soon as it
            ' returns.
            If Not dlg_niveles Is Nothing Then
                dlg_niveles.Dispose()
                dlg_niveles = Nothing
            End If

            If nivel_seleccionado <> NIVELES.NINGUNO Then
                Dim nivel_anterior As NIVELES = Me.nivel_taller
                'Asigna el Nuevo Nivel
                Me.nivel_taller = nivel_seleccionado
                lab_nivel_taller.Text = RegresaNivelTallerArabigo(nivel_taller, clave_carrera)
                lab_nivel_taller.Refresh()

                'Actualiza etiqueta de nivel de taller
                lab_nivel_taller.Refresh()
                ' For carrera "001" the caption reads "Taller" at x 404. Other carreras get the
                ' longer "Nivel de Taller" at x 550, both at y 106.
                If clave_carrera = "001" Then
                    Me.Label1.Location = New Point(404, 106)
                    Me.Label1.Text = "Taller"
                Else
                    Me.Label1.Location = New Point(550, 106)
                    Me.Label1.Text = "Nivel de Taller"
                End If
                Me.Label1.Refresh()

                ' Reads the quota type of the new level into cupo_activo by reference. On False
                ' the field keeps its old value, and the else branch below restores the level.
                If Regresa_CupoActivo_TE(cupo_activo, clave_carrera, nivel_taller) Then
                    'Despliega paneles por grupo
                    Elimina_Paneles_Existentes()

                    'Desaparece los datos del alumno hasta que inserte una calve
                    Me.Muestra_Datos_Alumno(False, Nothing)

                    'Obtiene los grupos al Cambiar de nivel de Taller
                    lista_gruposxnivel = Regresa_Lista_Grupos_TallerxNivel(nivel_taller, Consulta_Talleres_BD(Me.clave_carrera, Me.ciclo_inscripcion, Me.periodo_inscripcion))

                    ' With an empty or missing list, the old panels stay removed and the student
                    ' data stays hidden; only the "no groups" message is shown.
                    If lista_gruposxnivel IsNot Nothing AndAlso lista_gruposxnivel.Count > 0 Then

                        'Asigna el número de grupos y despliega los grupos y el estado de inscripcion 
                        If Not Ajustar_Numero_PanelesxGrupos_inicial(lista_gruposxnivel, False) Then
                            ' Leaving early skips the shared cleanup at the end, so it is repeated
                            ' here: the wait label is reset to VALIDANDO and hidden, and focus
                            ' goes back to the key box.
                            panel_principal.Refresh()
                            Me.lab_esperar.Text = VALIDANDO
                            Me.lab_esperar.Visible = False
                            Me.lab_esperar.Refresh()
                            Me.tb_clave_unica_tl.Select()
                            Me.tb_clave_unica_tl.Focus()

                            Exit Sub
                        End If

                    Else
                        ' The message uses the same carrera "001" wording rule as the caption
                        ' above.
                        If clave_carrera = "001" Then
                            MessageBox.Show("NO Existen Grupos para el Taller: " & RegresaNivelTallerArabigo(nivel_taller, clave_carrera), _
                            "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            MessageBox.Show("NO Existen Grupos para el Nivel: " & RegresaNivelTallerArabigo(nivel_taller, clave_carrera), _
                            "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                        Me.Update()
                    End If
                Else
                    ' Without the quota of the new level, the level and its label go back to the
                    ' previous one, which the panels still show.
                    Me.nivel_taller = nivel_anterior
                    lab_nivel_taller.Text = RegresaNivelTallerArabigo(nivel_taller, clave_carrera)
                    MessageBox.Show("Ocurrió un error al consultar la BD, NO se cambió el NIVEL", _
                    "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Me.Update()
                End If
            End If

            Exit While
        End While

        ' Shared exit for cancel, success and error: the wait label goes back to VALIDANDO and
        ' hides, and focus returns to the key box.
        Me.lab_esperar.Text = VALIDANDO
        Me.lab_esperar.Visible = False
        Me.lab_esperar.Refresh()
        Me.tb_clave_unica_tl.Select()
        Me.tb_clave_unica_tl.Focus()

    End Sub

    ''' <summary>
    ''' Switches the current level between the intermediate and the total quota, using the same
    ''' single-pass While as the level handler. Only CUPOS.INTERMEDIO and CUPOS.TOTAL are applied.
    ''' Any other dialog result shows a warning and changes nothing.
    ''' </summary>
    Private Sub CambiarTipoDeCupoToolStripMenuItem_Click(
            sender As Object, e As EventArgs) Handles CambiarTipoDeCupoToolStripMenuItem.Click

        Dim cupo_seleccionado As CUPOS
        Dim dlg_cupos As F_Cupo

        While True
            'Selecciona un Cupo
            dlg_cupos = New F_Cupo
            cupo_seleccionado = dlg_cupos.Inicia_Dlg_Cupos(panel_principal)

            If Not dlg_cupos Is Nothing Then
                dlg_cupos.Dispose()
                dlg_cupos = Nothing
            End If

            ' cupo_activo takes the new type before the table is updated, so it keeps that value
            ' even when Actualiza_CupoActivo_TE returns False.
            Select Case cupo_seleccionado
                Case CUPOS.INTERMEDIO, CUPOS.TOTAL

                    'Asigna el nuevo tipo de cupo
                    cupo_activo = cupo_seleccionado

                    'Actualiza cupos de grupos por nivel(el tipo de cupo sólo se actualiza para los niveles 3 o 4)
                    If Actualiza_CupoActivo_TE(Me.cupo_activo, Me.clave_carrera, Me.nivel_taller) Then

                        'Actualiza: Datos en paneles
                        lista_gruposxnivel = Regresa_Lista_Grupos_TallerxNivel(nivel_taller, Consulta_Talleres_BD(Me.clave_carrera, Me.ciclo_inscripcion, Me.periodo_inscripcion))

                        ' Unlike the level change, the existing panels are not removed here; the
                        ' new list goes to Actualiza_Inscritos_PanelesxGrupos. When that returns
                        ' False, the handler refocuses the key box and leaves early.
                        If lista_gruposxnivel IsNot Nothing AndAlso lista_gruposxnivel.Count > 0 Then
                            'Actualiza número de grupos y despliega los grupos y el estado de inscripcion 
                            If Not Actualiza_Inscritos_PanelesxGrupos(lista_gruposxnivel) Then

                                'Pon en estado original
                                Me.tb_clave_unica_tl.Select()
                                Me.tb_clave_unica_tl.Focus()

                                'Sale del proceso de cambio de cupo
                                Exit Sub
                            End If
                        Else
                            ' An empty list leaves the old panels on screen, while the new quota
                            ' has already been written to the table.
                            MessageBox.Show("NO Existen Grupos para el Nivel: " & RegresaNivelTallerArabigo(nivel_taller, clave_carrera), _
                            "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            Me.Update()
                        End If
                    Else
                        MessageBox.Show("Ocurrió un error al cambiar el Tipo de Cupo", _
                        "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        Me.Update()
                    End If

                ' Covers the dialog being closed without a choice, or any value other than the two
                ' quota types.
                Case Else
                    MessageBox.Show("NO HIZO EL CAMBIO DE TIPO DE CUPO", _
                                         "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Me.Update()
            End Select

            Exit While
        End While

        Me.tb_clave_unica_tl.Select()
        Me.tb_clave_unica_tl.Focus()

    End Sub

    ''' <summary>
    ''' Writes the quota type for one carrera and level: TOTAL stores 1 in cupo_total_activo and
    ''' INTERMEDIO stores 0. The adapter only carries the command, and ExecuteNonQuery runs the
    ''' UPDATE. Returns True only when at least one row changed, so a carrera and level with no row
    ''' in the table yields False. The level enters the SQL as its enum number, and the carrera as a
    ''' parameter.
    ''' </summary>
    Private Function Actualiza_CupoActivo_TE(
            ByVal cupo_activo As CUPOS, ByVal clave_carrera As String, _
            ByVal nivel As NIVELES) As Boolean

        Dim SqlAdapter As SqlClient.SqlDataAdapter = Nothing
        Dim query As String

        ' The two branches differ only in the stored bit. Any other cupo leaves SqlAdapter as
        ' Nothing, so the SelectCommand access inside the Try throws and the function returns
        ' False.
        If cupo_activo = CUPOS.TOTAL Then

            query = "update CupoActivoxNivelxCarrera set " & _
            " cupo_total_activo = 1 " & _
            " where clave_carrera = @clave_carrera" & _
            " and nivel_materia = " & nivel

            SqlAdapter = New SqlClient.SqlDataAdapter(query, sqlconexion)
            SqlAdapter.SelectCommand.Parameters.AddWithValue("@clave_carrera", clave_carrera)

        ElseIf cupo_activo = CUPOS.INTERMEDIO Then

            query = "update CupoActivoxNivelxCarrera set " & _
            " cupo_total_activo = 0 " & _
            " where clave_carrera = @clave_carrera" & _
            " and nivel_materia = " & nivel

            SqlAdapter = New SqlClient.SqlDataAdapter(query, sqlconexion)
            SqlAdapter.SelectCommand.Parameters.AddWithValue("@clave_carrera", clave_carrera)

        End If

        ' Errors are swallowed. On every path that does not return True, the connection is closed
        ' and the adapter disposed below.
        Try
            sqlconexion.Open()

            SqlAdapter.SelectCommand.CommandType = CommandType.Text

            If SqlAdapter.SelectCommand.ExecuteNonQuery() > 0 Then
                sqlconexion.Close()

                If Not SqlAdapter Is Nothing Then
                    SqlAdapter.Dispose()
                    SqlAdapter = Nothing
                End If

                Return True
            End If
        Catch Excepcion As Exception

        End Try

        If sqlconexion.State = ConnectionState.Open Then
            sqlconexion.Close()
        End If

        If Not SqlAdapter Is Nothing Then
            SqlAdapter.Dispose()
            SqlAdapter = Nothing
        End If

        Return False

    End Function

    ''' <summary>
    ''' Reads the quota type of one carrera and level into the ByRef cupo_activo, which is written
    ''' only when the function returns True. NIVELES.INTER always counts as TOTAL without a query.
    ''' Otherwise the first row's cupo_total_activo decides: true gives TOTAL, false gives
    ''' INTERMEDIO. No row, or any exception, returns False and leaves cupo_activo unchanged.
    ''' </summary>
    Private Function Regresa_CupoActivo_TE(
            ByRef cupo_activo As CUPOS, ByVal clave_carrera As String,
            ByVal nivel As NIVELES) As Boolean

        Dim query As String
        Dim SqlAdapter As SqlClient.SqlDataAdapter
        Dim DT As New DataTable

        SqlAdapter = Nothing

        If nivel = NIVELES.INTER Then
            cupo_activo = CUPOS.TOTAL
            Return True
        End If

        query = "select cupo_total_activo from CupoActivoxNivelxCarrera " & _
        " where clave_carrera = @clave_carrera" & _
        " and nivel_materia = " & nivel

        SqlAdapter = New SqlClient.SqlDataAdapter(query, sqlconexion)
        SqlAdapter.SelectCommand.Parameters.AddWithValue("@clave_carrera", clave_carrera)

        Try
            sqlconexion.Open()

            SqlAdapter.SelectCommand.CommandType = CommandType.Text

            ' The connection is already open, so Fill leaves it open. It is closed explicitly on
            ' both the success and the failure paths.
            SqlAdapter.Fill(DT)

            If Not SqlAdapter Is Nothing Then
                SqlAdapter.Dispose()
                SqlAdapter = Nothing
            End If

            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                sqlconexion.Close()

                ' A DBNull in this column makes CBool throw, and the Catch turns that into False.
                If CBool(DT.Rows(0).Item("cupo_total_activo")) Then
                    cupo_activo = CUPOS.TOTAL
                Else
                    cupo_activo = CUPOS.INTERMEDIO
                End If

                If Not DT Is Nothing Then
                    DT.Dispose()
                    DT = Nothing
                End If

                Return True
            End If
        Catch excepcion As Exception

        End Try

        If Me.sqlconexion.State = ConnectionState.Open Then
            Me.sqlconexion.Close()
        End If

        If Not SqlAdapter Is Nothing Then
            SqlAdapter.Dispose()
            SqlAdapter = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return False

    End Function

#End Region

    ''' <summary>
    ''' Turns the bytes in the row's fotografia column into a Bitmap. Data that is not a valid image
    ''' makes the Bitmap constructor throw; the message is shown and Nothing is returned.
    ''' Muestra_Datos_Alumno then leaves the picture as it was.
    ''' </summary>
    Friend Function Carga_Imagen_Bitmap(ByVal foto_row As Data.DataRow) As Bitmap
        Try
            ' The column value is converted straight to a byte array, so a non-binary value also
            ' ends in the Catch.
            Dim imagendatos() As Byte = foto_row.Item("fotografia")
            Dim bmp As New Bitmap(New System.IO.MemoryStream(imagendatos))

            Return bmp

        Catch excepcion As Exception
            MessageBox.Show(excepcion.Message, "No se puede mostrar fotografía", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Me.Update()
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills or clears the student section, found by position. Cell (COL_DAT_ALU, 0) of
    ''' panel_principal holds a TableLayoutPanel: its cell (0,0) is the photo PictureBox, (1,1) is
    ''' the key TextBox, and (1,0) is a nested TableLayoutPanel whose column 0, rows 1, 3, 5 and 7,
    ''' show name, generation, plan and carrera. Any change to that layout breaks these casts. When
    ''' muestra is True, row must hold all five columns read here. When it is False, row is ignored
    ''' and may be Nothing.
    ''' </summary>
    Private Sub Muestra_Datos_Alumno(
                            ByVal muestra As Boolean,
                            ByVal row As DataRow)

        Dim fotografia_alumno As Bitmap = Nothing

        If muestra Then

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
            GetControlFromPosition(0, 1), TextBox).Text = row.Item("nombre")

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
                       GetControlFromPosition(0, 3), Label).Text = row.Item("generacion")

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
                                  GetControlFromPosition(0, 5), Label).Text = row.Item("clave_plan_estudios")

            ' The key handler sends this plan to Consulta_Alumno2_BD on the next lookup.
            Me.plan = row.Item("clave_plan_estudios")

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
            GetControlFromPosition(0, 7), Label).Text = row.Item("carrera")


            If fotografia_alumno IsNot Nothing Then
                fotografia_alumno.Dispose()
                fotografia_alumno = Nothing
            End If

            ' Without a photo, or when the photo cannot be decoded, the PictureBox keeps whatever
            ' image it showed before.
            If row.Item("fotografia") IsNot System.DBNull.Value Then

                fotografia_alumno = Carga_Imagen_Bitmap(row)

                If fotografia_alumno IsNot Nothing Then

                    CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                                      TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Image = fotografia_alumno

                    CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                          TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Refresh()

                End If

            End If

            bandera_existe_alumno = True
        Else
            ' Clearing sets every field to "?" and the photo to the nfoto resource. It then
            ' empties the key box and focuses it, so the next key can be typed at once.
            bandera_existe_alumno = False

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
            GetControlFromPosition(0, 1), TextBox).Text = "?"

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
            GetControlFromPosition(0, 3), Label).Text = "?"

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
            GetControlFromPosition(0, 5), Label).Text = "?"

            CType(CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 0), TableLayoutPanel). _
            GetControlFromPosition(0, 7), Label).Text = "?"

            If fotografia_alumno IsNot Nothing Then
                fotografia_alumno.Dispose()
                fotografia_alumno = Nothing
            End If

            'Limpia imagen
            CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                  TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Image = My.Resources.nfoto

            CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                  TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Refresh()

            CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Text = ""
            CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Refresh()
            CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Focus()
            CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).SelectAll()

        End If

    End Sub

    ''' <summary>
    ''' Decides from the first row whether the student may enroll now. A past date always passes and
    ''' a future date always fails. On the same day only the hour is compared: hora_inscripcion is
    ''' read as text up to its first '.', so "10.30" gives 10 and the student passes from 10:00 on,
    ''' with minutes ignored. At 9:59 the check fails and the message shows "a las 10:30". The text
    ''' must contain a '.', because IndexOf returns -1 otherwise and Substring throws.
    ''' </summary>
    Private Function Valida_Hora_Fecha_Inscripcion(
                                   ByVal DT As DataTable) As Boolean

        If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
            ' Today has no time part, so this matches only when the stored value is midnight of
            ' the current day.
            If Today.Date = CDate(DT.Rows(0).Item("fecha_inscripcion")) Then

                If Date.Now.Hour >= CDbl(CStr(DT.Rows(0).Item("hora_inscripcion")).Substring(0,
                         CStr(DT.Rows(0).Item("hora_inscripcion")).IndexOf("."))) Then

                    Return True
                Else
                    ' The date text is cut four characters after its last '/'. This keeps the date
                    ' and drops the time when the culture writes the year after the last slash.
                    MessageBox.Show("Tu Hora y Fecha de Inscripción es: " & _
                    CDate(DT.Rows(0).Item("fecha_inscripcion")).Date.ToString.Substring(
                       0, CDate(DT.Rows(0).Item("fecha_inscripcion")).Date.ToString.LastIndexOf("/") + 5) &
                        " a las " & CStr(DT.Rows(0).Item("hora_inscripcion")).Replace(".",
                                                                       ":"), "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Return False
                End If
            Else

                ' A past date passes whatever the hour.
                If Today.Date > CDate(DT.Rows(0).Item("fecha_inscripcion")) Then
                    Return True
                Else
                    MessageBox.Show("Tu Hora y Fecha de Inscripción es: " & _
                    CDate(DT.Rows(0).Item("fecha_inscripcion")).Date.ToString.Substring(
                    0, CDate(DT.Rows(0).Item("fecha_inscripcion")).Date.ToString.LastIndexOf("/") + 5) &
                    " a las " & CStr(DT.Rows(0).Item("hora_inscripcion")).Replace(".",
                                                                      ":"), "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Return False
                End If
            End If

        Else
            MessageBox.Show("NO ES TU HORA DE INSCRIPCION")

            Return False
        End If

    End Function

    ''' <summary>
    ''' Runs the student lookup when Enter is pressed; any other key only keeps the box's background
    ''' beige. The checks run in this order: key present, digits only, enrollment slot found and
    ''' open, then general data loaded. Each failure empties the key box and returns focus to
    ''' tb_clave_unica_tl so the operator can type again.
    ''' </summary>
    Private Sub tb_clave_unica_tl_KeyPress(
         sender As Object, e As KeyPressEventArgs) Handles tb_clave_unica_tl.KeyPress

        Dim alerta_alumno_dt As DataTable
        Dim datos_alumno_dt As DataTable

        If e.KeyChar = ChrW(Keys.Enter) Then

            Me.tb_clave_unica_tl.BackColor = Color.Beige
            Me.tb_clave_unica_tl.Refresh()

            ' The key is read from cell (1,1) of the student panel, the same cell that
            ' Muestra_Datos_Alumno clears and focuses.
            clave_unica = CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Text

            If Not clave_unica = "" Then
                ' EsNumerico shows its own error and clears the box, so a False result needs no
                ' handling here.
                If Me.EsNumerico(clave_unica) Then

                    ' lab_generacion shows "?" until a student is displayed, and Val reads it as 0.
                    ' plan is whatever the last displayed student set, and 0 before any student
                    ' was shown.
                    alerta_alumno_dt = Consulta_Alumno2_BD(clave_unica, sqlconexion, Me.ciclo_inscripcion,
                                                Me.periodo_inscripcion, CShort(Val(Me.lab_generacion.Text)), plan,
                                                clave_carrera)

                    ' No row ends in the same notice about a missing enrollment date, whether the
                    ' procedure returned nothing or the query failed after showing its own error.
                    If alerta_alumno_dt IsNot Nothing AndAlso alerta_alumno_dt.Rows.Count > 0 Then

                        'Valida que pueda inscribir con relación a Fecha Hora inscripcion
                        If Valida_Hora_Fecha_Inscripcion(alerta_alumno_dt) Then  'dentro de su rango de inscripción


                            'Consulta datos generales del alumno
                            datos_alumno_dt = Consulta_Alumno_TE(clave_unica, sqlconexion)

                            ' Consulta_Alumno_TE returns only students with an active 'L' carrera,
                            ' so a key that passed the date check can still end up here as not
                            ' existing.
                            If datos_alumno_dt IsNot Nothing AndAlso datos_alumno_dt.Rows.Count > 0 Then

                                Me.Muestra_Datos_Alumno(True, datos_alumno_dt.Rows(0))

                            Else

                                Me.Muestra_Datos_Alumno(False, Nothing)

                                CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                                            TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Text = ""

                                MessageBox.Show("¡ LA CLAVE NO EXISTE !", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                Me.Update()

                                Me.tb_clave_unica_tl.Select()
                                Me.tb_clave_unica_tl.Focus()

                            End If
                        Else
                            'Regresa a estado original
                            'Selecciona nuevamente la clave si el alumno no se encuenta

                            CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                                        TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Text = ""

                            Me.Update()

                            Me.tb_clave_unica_tl.Select()
                            Me.tb_clave_unica_tl.Focus()
                        End If

                    Else
                        'Regresa a estado original
                        'Selecciona nuevamente la clave si el alumno no se encuenta

                        CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                                    TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Text = ""

                        Me.Update()

                        Me.tb_clave_unica_tl.Select()
                        Me.tb_clave_unica_tl.Focus()

                        ' Here the message box comes after the focus calls, so it opens with the
                        ' key box already emptied.
                        MessageBox.Show("El Alumno NO tiene asignada FECHA DE INSCRIPCIÓN", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End If
            Else
                ' Clearing the student section first keeps an earlier student's data from staying
                ' on screen beside the error.
                Me.Muestra_Datos_Alumno(False, Nothing)

                MessageBox.Show("¡ CAPTURA UNA CLAVE !", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Me.Update()

                Me.tb_clave_unica_tl.Select()
                Me.tb_clave_unica_tl.Focus()
            End If
        Else
            Me.tb_clave_unica_tl.BackColor = Color.Beige
            Me.tb_clave_unica_tl.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Runs the stored procedure Consulta_Carrera_Plan_Generacion3 and returns its rows, or Nothing
    ''' when it returns none or fails. The key is a digit string sent as an Int parameter, so a key
    ''' outside the Int range fails inside the Try and shows the exception text. The adapter uses
    ''' the connection passed in, while Open and Close act on the form's field; the key handler
    ''' passes that field, so both are the same connection.
    ''' </summary>
    Private Function Consulta_Alumno2_BD(
                    ByVal clave_unica As String,
                    ByVal sqlconexion As SqlClient.SqlConnection,
                    ByVal ciclo As String, ByVal periodo As String,
                    ByVal generacion As Short, ByVal plan As Short, ByVal carrera As String) As DataTable

        Dim SqlAdapter As New SqlClient.SqlDataAdapter("Consulta_Carrera_Plan_Generacion3", sqlconexion)
        Dim DT As New DataTable

        SqlAdapter.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_unica", SqlDbType.Int, 7))
        SqlAdapter.SelectCommand.Parameters("@clave_unica").Value = clave_unica
        SqlAdapter.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@ciclo", SqlDbType.Char, 9))
        SqlAdapter.SelectCommand.Parameters("@ciclo").Value = ciclo
        SqlAdapter.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@periodo", SqlDbType.Char, 2))
        SqlAdapter.SelectCommand.Parameters("@periodo").Value = periodo
        SqlAdapter.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@generacion", SqlDbType.Int, 4))
        SqlAdapter.SelectCommand.Parameters("@generacion").Value = generacion
        SqlAdapter.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@plan", SqlDbType.Int, 4))
        SqlAdapter.SelectCommand.Parameters("@plan").Value = plan
        SqlAdapter.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@carrera", SqlDbType.Char, 3))
        SqlAdapter.SelectCommand.Parameters("@carrera").Value = carrera
        SqlAdapter.SelectCommand.CommandType = CommandType.StoredProcedure

        Try

            Me.sqlconexion.Open()

            SqlAdapter.Fill(DT)

            ' The connection is closed here only on success; the shared block below closes it on
            ' every other path.
            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then

                Me.sqlconexion.Close()

                If SqlAdapter IsNot Nothing Then
                    SqlAdapter.Dispose()
                    SqlAdapter = Nothing
                End If

                Return DT

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message + "Ocurrió una excepción al consultar datos", _
                            "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Me.Update()

        End Try

        If Me.sqlconexion.State = ConnectionState.Open Then
            Me.sqlconexion.Close()
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the student's name (paternal surname, maternal surname and given name joined by
    ''' spaces), plan, generation, photo and carrera name. Only active Alumnoscarreras rows with
    ''' clave_grado 'L' are used. A student with several matching carreras returns several rows, and
    ''' the key handler shows only the first. Nothing is returned when there are no rows, or on an
    ''' exception after a message box.
    ''' </summary>
    Private Function Consulta_Alumno_TE(
                           ByVal clave_unica As String, ByVal sqlconexion As SqlClient.SqlConnection) As DataTable

        Dim query As String =
            "select a.apellido_paterno + ' ' + a.apellido_materno " & _
            " + ' ' + a.nombre as nombre, c.clave_carrera, " & _
            "c.clave_plan_estudios, c.generacion, a.fotografia," & _
            " ca.nombre as carrera from alumnos as a inner join Alumnoscarreras as c " & _
            "on a.clave_unica = c.clave_unica inner join carreras as ca on " & _
            "ca.clave_carrera = c.clave_carrera  where a.clave_unica = @clave_unica" & _
            " and c.Activo = 1 and c.clave_grado = 'L' "

        Dim SqlAdapter As New SqlClient.SqlDataAdapter(query, sqlconexion)
        Dim DT As New DataTable

        SqlAdapter.SelectCommand.Parameters.AddWithValue("@clave_unica", clave_unica)
        SqlAdapter.SelectCommand.CommandType = CommandType.Text

        Try
            Me.sqlconexion.Open()

            SqlAdapter.Fill(DT)

            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                Me.sqlconexion.Close()

                If SqlAdapter IsNot Nothing Then
                    SqlAdapter.Dispose()
                    SqlAdapter = Nothing
                End If

                Return DT
            End If
        Catch excepcion As Exception
            MessageBox.Show("Ocurrió una excepción al inscribir la materia", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Update()
        End Try

        If Me.sqlconexion.State = ConnectionState.Open Then
            Me.sqlconexion.Close()
        End If

        If DT IsNot Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns True when each character of the key passes IsNumeric, so an empty string also
    ''' passes; the key handler rejects empty input before calling. On the first failing character
    ''' it also clears the student section, shows the error, empties the key box and refocuses it,
    ''' so the caller only needs to stop.
    ''' </summary>
    Private Function EsNumerico(ByVal clave_unica As String) As Boolean

        For i As Integer = 0 To clave_unica.Length - 1
            If Not IsNumeric(clave_unica(i)) Then
                Me.Muestra_Datos_Alumno(False, Nothing)
                MessageBox.Show(" ¡ LA CLAVE UNICA SOLO LLEVA NUMEROS !",
                                              "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Update()
                CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                                              TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Text = ""

                CType(CType(Me.panel_principal.GetControlFromPosition(COL_DAT_ALU, 0),
                                              TableLayoutPanel).GetControlFromPosition(1, 1), TextBox).Refresh()
                Me.tb_clave_unica_tl.Select()
                Me.tb_clave_unica_tl.Focus()
                Return False
            End If
        Next

        Return True

    End Function

End Class
