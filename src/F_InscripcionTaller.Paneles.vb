' Builds and refreshes the grid of group cards on panel_principal, one card per workshop group,
' each showing the teacher's photo, a caption, the list of enrolled students and the group's
' quota. Ajustar_Numero_PanelesxGrupos_inicial runs at first load: it reuses the designer card at
' the start position and calls Crea_Paneles_Nuevos for every later slot, which clones the layout
' of TableLayoutPanel1 and TableLayoutPanel4. Actualiza_Inscritos_PanelesxGrupos later re-queries
' the enrolments and hands each group to Actualiza_Panel_Existente, which finds the card by its
' ListView name and rewrites it in place. Both entry points rebuild the shared DS_Inscritos from
' scratch. Both also read the form-level ciclo_inscripcion, periodo_inscripcion, plan,
' clave_carrera and cupo_activo, so those must be set before either is called.
Imports System.Data
Imports dll_para_Inscribir_taller
Imports Valida_Inscripcion_Taller

Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

    ' TRAE TODA LA INFORMACIÓN DE LOS GRUPOS Y CON BASE EN ELLA GENERA LOS PANELES    
    ' VARIABLES PARA LA INSCRIPCIÓN//PARA MANDAR COMO PARÁMETROS

    ' ESTE METODO NOS PERMITE ARMAR LA ESTRUCTURA DE PANELES, DADOS LOS PARÁMETROS NECESARIOS - SOLO AL INICIO
    Private Function Ajustar_Numero_PanelesxGrupos_inicial(ByVal lista_gruposxnivel As List(Of GRUPOS), ByVal cargar_inicio As Boolean) As Boolean
        ' COLUMNAS Y RENGLONES DE PANELES TLP
        Me.panel_principal.RowCount = 2
        Me.panel_principal.Update()
        ' Placement starts at COL_INI_PANEL in row 0, but every later row starts at column 0
        ' because the counter wraps to 0 below.
        Dim cont_paneles_colum As Short = COL_INI_PANEL
        Dim cont_paneles_ren As Short = 0
        Dim renglones_tlp = 2
        ' Read back after Consulta_Grupos_Taller_Inscritos_BD; the checks below accept only 1
        ' together with a table, or 0 without one.
        Dim hay_alumnos_inscritos As Short = -1
        ' Stays 0 when cupo_activo is neither TOTAL nor INTERMEDIO, so any non-null enrolment
        ' table then counts as full in the comparison below.
        Dim cupo_gpo As Short = 0
        Dim grupo As New GRUPOS
        Dim dt_inscritos As DataTable = Nothing
        Dim control_ As Control
        ' Both branches end with a new empty DataSet, disposing the old one first, so DS_Inscritos
        ' holds only this pass's tables; groups without students add no table, so a table's index
        ' need not match j.
        If Me.DS_Inscritos Is Nothing Then
            Me.DS_Inscritos = New DataSet
        Else
            If Me.DS_Inscritos IsNot Nothing Then
                Me.DS_Inscritos.Dispose()
                Me.DS_Inscritos = Nothing
                Me.DS_Inscritos = New DataSet
            End If
        End If
        ' An empty list gives an upper bound of -1, so the body never runs and only the row count
        ' has been reset.
        For j As Short = 0 To CShort(lista_gruposxnivel.Count - 1) Step 1
            grupo = lista_gruposxnivel(j)
            dt_inscritos = Consulta_Grupos_Taller_Inscritos_BD(grupo.clave_materia, ciclo_inscripcion, periodo_inscripcion, grupo.clave_grupo, hay_alumnos_inscritos, plan, clave_carrera)
            ' A table with flag 1 is kept; no table with flag 0 means an empty group and is
            ' accepted silently; every other combination, including a flag still at -1, aborts the
            ' whole load.
            If dt_inscritos IsNot Nothing And hay_alumnos_inscritos = 1 Then
                Me.DS_Inscritos.Tables.Add(dt_inscritos)
            Else
                If dt_inscritos Is Nothing And hay_alumnos_inscritos = 0 Then
                Else
                    MessageBox.Show("Ocurrió un error al consultar los grupos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Update()
                    ' Focus goes back to the clave única box so the user can start again from
                    ' there.
                    tb_clave_unica_tl.Select()
                    tb_clave_unica_tl.Focus()
                    Return False
                End If
            End If
            ' The cell at COL_DAT_ALU in row 0 gets no card, and the counters below still advance
            ' past it.
            If cont_paneles_colum = COL_DAT_ALU And cont_paneles_ren = 0 Then
            Else

                ' The first slot already holds the designer card, with a fixed inner layout:
                ' header panel at (0,1) holding the photo at (0,0) and caption at (1,0), ListView
                ' at (0,2), quota label at (0,3). Crea_Paneles_Nuevos reproduces these positions
                ' and Actualiza_Panel_Existente relies on them.
                If cont_paneles_colum = COL_INI_PANEL And cont_paneles_ren = 0 Then


                    control_ = Me.panel_principal.GetControlFromPosition(cont_paneles_colum, 0)
                    ' Career "001" shows the subject name under the teacher; any other career
                    ' shows the group key and classroom, e.g. grupo "3" in salon "A12" gives
                    ' "GRUPO : 3 en A12".
                    If clave_carrera <> "001" Then
                        CType(CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 1), TableLayoutPanel).GetControlFromPosition(1, 0), Label).Text = grupo.nombre_profesor & vbNewLine & vbNewLine & "GRUPO : " & grupo.clave_grupo & " en " & grupo.nombre_salon
                    Else
                        CType(CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 1), TableLayoutPanel).GetControlFromPosition(1, 0), Label).Text = grupo.nombre_profesor & vbNewLine & vbNewLine & grupo.nombre_materia
                    End If
                    CType(CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 1), TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Image = grupo.fotografia
                    ' The quota shown and compared is whichever of the two quotas cupo_activo
                    ' selects.
                    If cupo_activo = CUPOS.TOTAL Then
                        CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 3), Label).Text = "CUPO : " & grupo.cupo_total.ToString
                        cupo_gpo = grupo.cupo_total
                    ElseIf cupo_activo = CUPOS.INTERMEDIO Then
                        CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 3), Label).Text = "CUPO : " & grupo.cupo_intermedio.ToString
                        cupo_gpo = grupo.cupo_intermedio
                    End If
                    If dt_inscritos IsNot Nothing Then
                        ' Items are added with the row index as image index and then addressed as
                        ' Items(i), so this relies on the designer ListView having no items before
                        ' the first load.
                        For i As Short = 0 To CShort(dt_inscritos.Rows.Count - 1) Step 1
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Items.Add(CStr(i + 1), i)
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Items(i).SubItems.Add(CStr(dt_inscritos.Rows(i)("clave_unica")))
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Items(i).SubItems.Add(CStr(dt_inscritos.Rows(i)("alumno")))
                        Next
                        ' A card is full when enrolments reach the quota: a quota of 30 with 30 or
                        ' more rows greys the list and hides its selection, while 29 rows leave it
                        ' white and selectable.
                        If cupo_gpo <= dt_inscritos.Rows.Count Then
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).BackColor = Color.Gainsboro
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).ForeColor = Color.DarkGray
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).HideSelection = True
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Refresh()
                        Else
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).BackColor = Color.White
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).ForeColor = Color.Black
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).HideSelection = False
                            CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Refresh()
                        End If
                    Else
                        ' A group with no students always gets the open, white look.
                        CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).BackColor = Color.White
                        CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).ForeColor = Color.Black
                        CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).HideSelection = False
                        CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Refresh()
                    End If

                    ' Renames the designer ListView to the group key so later refreshes can find
                    ' this card.
                    CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Name = grupo.clave_materia & "_" & grupo.clave_grupo & "_" & CStr(grupo.rpe_profesor) & "_" & grupo.nivel.ToString

                    ' AddHandler does not check for an existing subscription. A second call with
                    ' cargar_inicio True makes Click_Grupo run twice per press on the designer card.
                    If cargar_inicio Then
                        AddHandler CType(CType(control_, TableLayoutPanel).GetControlFromPosition(0, 2), ListView).MouseDown, AddressOf Click_Grupo

                    Else

                    End If

                Else

                    ' Every other slot gets a freshly cloned card; label and photo names take j +
                    ' 1 as suffix, and the card and its ListView are named with the group key.
                    Me.panel_principal.Controls.Add(Me.Crea_Paneles_Nuevos("lab_nombre" & CStr(j + 1), "lab_cupo" & CStr(j + 1), grupo.clave_materia & "_" & grupo.clave_grupo & "_" & CStr(grupo.rpe_profesor) & "_" & grupo.nivel.ToString, grupo, "lab_foto" & CStr(j + 1), dt_inscritos, CStr(j + 1)), cont_paneles_colum, cont_paneles_ren)

                End If
            End If
            ' Three columns (0 to 2) are hard-wired here, independent of the
            ' panel_principal.ColumnCount that Actualiza_Panel_Existente scans.
            cont_paneles_colum += 1
            If cont_paneles_colum = 3 Then                        '' ESTO DEFINE EL # DE COLUMNAS==PANELES
                cont_paneles_colum = 0
                cont_paneles_ren += 1
            End If
            ' Rows grow one step ahead of placement: after the last column of row 1 the counters
            ' become column 0, row 2, which equals renglones_tlp 2, so RowCount rises to 3 before
            ' row 2 is used. This can leave one empty row after the last group.
            If cont_paneles_ren = renglones_tlp Then
                With Me.panel_principal
                    .RowCount += 1
                End With
                renglones_tlp += 1
            End If
        Next
        Me.panel_principal.Refresh()
        Return True
    End Function
    ''' <summary>
    ''' Re-reads enrolments for the given groups and rewrites the matching existing cards. It never
    ''' creates or removes cards, so a group whose key matches no card is queried but not shown. On
    ''' the first failed query it returns False, leaving earlier cards refreshed and later ones as
    ''' they were.
    ''' </summary>
    Private Function Actualiza_Inscritos_PanelesxGrupos(ByVal lista_gruposxnivel As List(Of GRUPOS)) As Boolean
        Dim dt_inscritos As DataTable
        Dim grupo As New GRUPOS
        Dim hay_alumnos_inscritos As Short = -1
        Dim cupo_gpo As Short = 0
        dt_inscritos = Nothing

        If Me.DS_Inscritos Is Nothing Then
            Me.DS_Inscritos = New DataSet
        Else
            If Me.DS_Inscritos IsNot Nothing Then
                Me.DS_Inscritos.Dispose()
                Me.DS_Inscritos = Nothing
                Me.DS_Inscritos = New DataSet
            End If
        End If
        ' Same query, acceptance rules and DS_Inscritos rebuild as the initial load, group by
        ' group.
        For j As Short = 0 To CShort(lista_gruposxnivel.Count - 1) Step 1
            grupo = lista_gruposxnivel(j)
            dt_inscritos = Consulta_Grupos_Taller_Inscritos_BD(grupo.clave_materia, ciclo_inscripcion, periodo_inscripcion, grupo.clave_grupo, hay_alumnos_inscritos, plan, clave_carrera)
            If dt_inscritos IsNot Nothing And hay_alumnos_inscritos = 1 Then
                Me.DS_Inscritos.Tables.Add(dt_inscritos)
            Else
                If dt_inscritos Is Nothing And hay_alumnos_inscritos = 0 Then
                Else
                    MessageBox.Show("Ocurrió un error al consultar los Grupos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Update()
                    tb_clave_unica_tl.Select()
                    tb_clave_unica_tl.Focus()

                    Return False
                End If
            End If
            ' Groups without students pass a null table here, which resets their card to an empty,
            ' open list.
            Actualiza_Panel_Existente(grupo, dt_inscritos)
        Next
        Me.panel_principal.Refresh()
        Return True
    End Function
    ''' <summary>
    ''' Builds a card by copying size, margin, grid counts and styles from the designer templates
    ''' TableLayoutPanel1 (card) and TableLayoutPanel4 (header), then fills it from grupo. The
    ''' ListView comes from Crea_ListView with the group key, the enrolment table and the active
    ''' quota. Nothing is added to the form here; the caller places the returned panel.
    ''' </summary>
    Private Function Crea_Paneles_Nuevos(ByVal nombre_lab_nombre As String, ByVal nombre_lab_cupo As String,
                                         ByVal name_list As String, ByVal grupo As GRUPOS, ByVal nombre_pb_foto As String, ByVal DT_inscritos As DataTable, ByVal indice As String) As TableLayoutPanel
        Dim new_tlp_grupo = New TableLayoutPanel
        Dim cupo_gpo As Short = 0
        new_tlp_grupo.Size = Me.TableLayoutPanel1.Size
        new_tlp_grupo.Margin = Me.TableLayoutPanel1.Margin
        new_tlp_grupo.ColumnCount = Me.TableLayoutPanel1.ColumnCount
        new_tlp_grupo.RowCount = Me.TableLayoutPanel1.RowCount
        ' The card's own name equals the group key also given to its ListView.
        new_tlp_grupo.Name = grupo.clave_materia & "_" & grupo.clave_grupo & "_" & CStr(grupo.rpe_profesor) & "_" & grupo.nivel.ToString


        ' Only the first column style and the first four row styles of the template are copied;
        ' row 0 of the new card receives no control here.
        Dim new_columstyle0 As New ColumnStyle(Me.TableLayoutPanel1.ColumnStyles(0).SizeType, Me.TableLayoutPanel1.ColumnStyles(0).Width)
        new_tlp_grupo.ColumnStyles.Add(new_columstyle0)

        Dim new_rowstyle0 As New RowStyle(Me.TableLayoutPanel1.RowStyles(0).SizeType, Me.TableLayoutPanel1.RowStyles(0).Height)
        new_tlp_grupo.RowStyles.Add(new_rowstyle0)

        Dim new_rowstyle1 As New RowStyle(Me.TableLayoutPanel1.RowStyles(1).SizeType, Me.TableLayoutPanel1.RowStyles(1).Height)
        new_tlp_grupo.RowStyles.Add(new_rowstyle1)

        Dim new_rowstyle2 As New RowStyle(Me.TableLayoutPanel1.RowStyles(2).SizeType, Me.TableLayoutPanel1.RowStyles(2).Height)
        new_tlp_grupo.RowStyles.Add(new_rowstyle2)

        Dim new_rowstyle3 As New RowStyle(Me.TableLayoutPanel1.RowStyles(3).SizeType, Me.TableLayoutPanel1.RowStyles(3).Height)
        new_tlp_grupo.RowStyles.Add(new_rowstyle3)

        Dim new_tlp_titulos As New TableLayoutPanel
        new_tlp_titulos.Size = Me.TableLayoutPanel4.Size
        new_tlp_titulos.Margin = Me.TableLayoutPanel4.Margin
        new_tlp_titulos.ColumnCount = Me.TableLayoutPanel4.ColumnCount
        new_tlp_titulos.RowCount = Me.TableLayoutPanel4.RowCount
        ' The header panel's name is the template's name plus indice, which the caller passes as j
        ' + 1, so each clone's name differs.
        new_tlp_titulos.Name = Me.TableLayoutPanel4.Name & indice
        ' agregamos columnas y renglones
        Dim new_columstyle0_header As New ColumnStyle(Me.TableLayoutPanel4.ColumnStyles(0).SizeType, Me.TableLayoutPanel4.ColumnStyles(0).Width)
        new_tlp_titulos.ColumnStyles.Add(new_columstyle0_header)
        Dim new_columstyle1_header As New ColumnStyle(Me.TableLayoutPanel4.ColumnStyles(1).SizeType, Me.TableLayoutPanel4.ColumnStyles(1).Width)
        new_tlp_titulos.ColumnStyles.Add(new_columstyle1_header)
        Dim new_rowstyle_header As New RowStyle(Me.TableLayoutPanel4.RowStyles(0).SizeType, Me.TableLayoutPanel4.RowStyles(0).Height)
        new_tlp_titulos.RowStyles.Add(new_rowstyle_header)


        'Crear PictureBox# 
        Dim new_profesor As New PictureBox
        new_profesor.Name = nombre_pb_foto
        ' The template header must hold a PictureBox at (0,0) and a Label at (1,0); these casts
        ' read their size and look.
        new_profesor.Size = CType(Me.TableLayoutPanel4.GetControlFromPosition(0, 0), PictureBox).Size
        new_profesor.SizeMode = CType(Me.TableLayoutPanel4.GetControlFromPosition(0, 0), PictureBox).SizeMode
        new_profesor.Image = grupo.fotografia
        'Crear Label#
        Dim new_nombre As New Label
        new_nombre.Margin = CType(Me.TableLayoutPanel4.GetControlFromPosition(1, 0), Label).Margin
        new_nombre.Size = CType(Me.TableLayoutPanel4.GetControlFromPosition(1, 0), Label).Size
        new_nombre.Font = CType(Me.TableLayoutPanel4.GetControlFromPosition(1, 0), Label).Font
        new_nombre.Name = nombre_lab_nombre
        If clave_carrera <> "001" Then
            new_nombre.Text = grupo.nombre_profesor & vbNewLine & vbNewLine & "GRUPO : " & grupo.clave_grupo & " en " & grupo.nombre_salon
        Else
            new_nombre.Text = grupo.nombre_profesor & vbNewLine & vbNewLine & grupo.nombre_materia
        End If
        new_tlp_titulos.Controls.Add(new_profesor, 0, 0)
        new_tlp_titulos.Controls.Add(new_nombre, 1, 0)
        'Crear Label#  CUPO
        Dim new_cupo As New Label
        new_cupo.Name = nombre_lab_cupo
        new_cupo.AutoSize = True
        ' With cupo_activo neither TOTAL nor INTERMEDIO the quota label stays empty and
        ' Crea_ListView receives 0.
        If cupo_activo = CUPOS.TOTAL Then
            new_cupo.Text = "CUPO : " & grupo.cupo_total
            cupo_gpo = grupo.cupo_total
        ElseIf cupo_activo = CUPOS.INTERMEDIO Then
            new_cupo.Text = "CUPO : " & grupo.cupo_intermedio
            cupo_gpo = grupo.cupo_intermedio
        End If
        ' Controls go to rows 1 to 3 in the same positions as the designer card, so both kinds of
        ' card can be read the same way.
        new_tlp_grupo.Controls.Add(new_tlp_titulos, 0, 1)
        new_tlp_grupo.Controls.Add(Me.Crea_ListView(name_list, DT_inscritos, cupo_gpo), 0, 2)
        new_tlp_grupo.Controls.Add(new_cupo, 0, 3)

        Return new_tlp_grupo
    End Function
    ''' <summary>
    ''' Scans panel_principal row by row, left to right, for the card whose row-2 ListView carries
    ''' grupo's key, and rewrites only that first match before returning; if no card matches,
    ''' nothing changes.
    ''' </summary>
    Private Sub Actualiza_Panel_Existente(ByVal grupo As GRUPOS, ByVal DT_inscritos As DataTable)
        Dim cupo_gpo As Short = 0
        'TENEMOS QUE BUSCAR EN LA TABLA DE CONTROLES y revisar si el nombre de la materia es igual.
        ' SI SOLO ES AGREGAR ALUMNOS REVISAMOS EL CONTROL DE ALUMNOS*******************
        For i As Short = 0 To CShort(Me.panel_principal.RowCount - 1) Step 1
            For j As Short = 0 To CShort(Me.panel_principal.ColumnCount - 1) Step 1
                ' The same cell skipped during the initial load is skipped here, so it is never
                ' read as a card.
                If j = COL_DAT_ALU And i = 0 Then

                Else

                    ' Empty cells return Nothing and are skipped; a filled cell is expected to
                    ' hold a card panel.
                    If CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel) IsNot Nothing Then
                        ' The ListView name is the only link between a group and its card. It is
                        ' built as materia_grupo_rpe_nivel here, twice in
                        ' Ajustar_Numero_PanelesxGrupos_inicial and once in Crea_Paneles_Nuevos,
                        ' and all four must stay identical. For example, materia "T01", grupo "3",
                        ' rpe 1234 and nivel 2 give "T01_3_1234_2".
                        If CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2).Name = grupo.clave_materia & "_" & grupo.clave_grupo & "_" & CStr(grupo.rpe_profesor) & "_" & grupo.nivel.ToString Then
                            ' Clear drops the columns as well as the items, so the three columns
                            ' are re-created before any row is added; the last argument is each
                            ' column's image key.
                            CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Clear()
                            CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Columns.Add("H0", "No.", 30, HorizontalAlignment.Center, "0")
                            CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Columns.Add("H1", "Clave Unica", 60, HorizontalAlignment.Center, "1")
                            CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Columns.Add("H2", "Alumnos", 225, HorizontalAlignment.Left, "2")

                            ' Only the quota label's text changes; the label itself is reused.
                            If cupo_activo = CUPOS.TOTAL Then
                                CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 3).Text = "CUPO: " & grupo.cupo_total.ToString
                                cupo_gpo = grupo.cupo_total
                            ElseIf cupo_activo = CUPOS.INTERMEDIO Then
                                CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 3).Text = "CUPO: " & grupo.cupo_intermedio.ToString
                                cupo_gpo = grupo.cupo_intermedio
                            End If

                            If DT_inscritos IsNot Nothing Then
                                ' The list was just cleared, so Items(s) is always the item added
                                ' on the line before.
                                For s As Short = 0 To CShort(DT_inscritos.Rows.Count - 1) Step 1
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Items.Add(CStr(s + 1), s)
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Items(s).SubItems.Add(CStr(DT_inscritos.Rows(s)("clave_unica")))
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Items(s).SubItems.Add(CStr(DT_inscritos.Rows(s)("alumno")))
                                Next
                                ' Same fullness rule as the initial load: quota 25 with 25 rows
                                ' greys the list, 24 leaves it white.
                                If cupo_gpo <= DT_inscritos.Rows.Count Then
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).BackColor = Color.Gainsboro
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).ForeColor = Color.DarkGray
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).HideSelection = True
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Refresh()

                                Else
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).BackColor = Color.White
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).ForeColor = Color.Black
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).HideSelection = False
                                    CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Refresh()
                                End If
                            Else
                                ' No students: the list is emptied again and shown open and
                                ' selectable.
                                CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Items.Clear()
                                CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).BackColor = Color.White
                                CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).ForeColor = Color.Black
                                CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).HideSelection = False
                                CType(CType(Me.panel_principal.GetControlFromPosition(j, i), TableLayoutPanel).GetControlFromPosition(0, 2), ListView).Refresh()
                            End If
                            ' Returning here means a second card carrying the same key would never
                            ' be refreshed.
                            Exit Sub
                        End If
                    End If
                End If
            Next
        Next
    End Sub

End Class
