' Holds the data and layout routines of the workshop enrollment form.
' Consulta_Datos_Inscripcion_BD fills the shared DS_DatosInscripcion field, and
' Busca_Materia_Revalidada and Busca_Nombre_Materia later read that same DataSet by table index,
' so the load must run before those lookups. Regresa_Lista_Grupos_TallerxNivel turns a group table
' into the lista_gruposxnivel field, and Crea_ListView builds one list per group from a table of
' enrolled students. Elimina_Paneles_Existentes empties the panel grid before a rebuild. Each
' query method opens and closes the shared sqlconexion itself, so the connection must be closed on
' entry, because SqlConnection.Open throws on an open connection.
Imports System.Data.SqlClient
Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

    'Variables globales del DataSet y las que se obtienen de la primera consulta masiva--------------------------------------

    'Otras variables globales------------------------------------------------------------------------------------------------

    Private Sub Elimina_Paneles_Existentes()
        'Quitamos los controles existentes 
        For fila As Int16 = 0 To panel_principal.RowCount - 1
            ' Walks every cell of the grid and handles each one in one of three ways: it keeps the
            ' design-time cell, empties the first group panel, or disposes any generated panel.
            For columna As Int16 = 0 To panel_principal.ColumnCount - 1
                ' Both operands of And are evaluated here, which is harmless because both are
                ' simple comparisons.
                If columna = COL_DAT_ALU And fila = 0 Then
                    'No los quitamos, esos se originaron por diseño
                ElseIf columna = COL_INI_PANEL And fila = 0 Then
                    ' The first group panel at (COL_INI_PANEL, 0) is emptied and reused, not
                    ' disposed. Its inner panel at (0,1) holds a picture at (0,0) and a label at
                    ' (1,0). There is no null check on the outer panel, so that cell must hold a
                    ' TableLayoutPanel.
                    If CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1), System.Windows.Forms.TableLayoutPanel) IsNot Nothing Then
                        If CType(CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 0), System.Windows.Forms.PictureBox).Image IsNot Nothing Then
                            ' The bitmap is disposed before the reference is cleared, which
                            ' releases the image's resources and not just the reference to it.
                            CType(CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 0), System.Windows.Forms.PictureBox).Image.Dispose()
                            CType(CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 0), System.Windows.Forms.PictureBox).Image = Nothing
                        End If
                        CType(CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(1, 0), System.Windows.Forms.Label).Text = ""
                    End If
                    ' Row 3 of the panel holds a text control, which is blanked so no value from
                    ' the previous build is left behind.
                    CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 3).Text = ""
                    ' ListView.Clear removes the columns as well as the items, so the three
                    ' headers have to be added again right after it, or the reused list would have
                    ' no columns.
                    CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 2), System.Windows.Forms.ListView).Clear()
                    CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 2), System.Windows.Forms.ListView).Columns.Add("H0", "No.", 30, HorizontalAlignment.Center, "0")
                    CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 2), System.Windows.Forms.ListView).Columns.Add("H1", "Clave Unica", 60, HorizontalAlignment.Center, "1")
                    CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 2), System.Windows.Forms.ListView).Columns.Add("H2", "Alumnos", 225, HorizontalAlignment.Left, "2")
                Else
                    ' Other cells must hold a TableLayoutPanel or nothing. An empty cell gives
                    ' Nothing and is skipped, and any other control type makes CType throw.
                    If CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel) IsNot Nothing Then
                        If CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 0) IsNot Nothing Then
                            CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 0).Text = ""
                            ' Disposing a child control also removes it from its parent panel, so
                            ' each of the four slots is blanked and then released.
                            CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 0).Dispose()
                        End If
                        If CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1) IsNot Nothing Then
                            CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1).Text = ""
                            CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 1).Dispose()
                        End If
                        If CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 2) IsNot Nothing Then
                            CType(CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 2), System.Windows.Forms.ListView).Clear()
                            CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 2).Dispose()
                        End If
                        If CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 3) IsNot Nothing Then
                            CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 3).Text = ""
                            CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).GetControlFromPosition(0, 3).Dispose()
                        End If
                        ' Disposing the outer panel removes it from panel_principal, which leaves
                        ' the cell free for the next build.
                        CType(panel_principal.GetControlFromPosition(columna, fila), System.Windows.Forms.TableLayoutPanel).Dispose()
                    End If
                End If

            Next
        Next
    End Sub

    'Hacemos la consulta masiva con la clave de carrera y el plan de estudios que se seleccionó
    Private Function Consulta_Datos_Inscripcion_BD(ByVal carrera As String, ByVal ciclo As String, ByVal periodo As String, ByVal nivel As Int16) As DataSet
        ' The DataSet is created once and reused. Its tables are dropped before each Fill, so a
        ' second call holds only the new query's rows.
        If DS_DatosInscripcion Is Nothing Then DS_DatosInscripcion = New DataSet()
        DS_DatosInscripcion.Tables.Clear()

        'Se crea el comando pasándole como parámetors el nombre del procedimiento almacenado y la conexión.
        Dim da As New SqlDataAdapter("Consulta_Datos_Inscripcion2", sqlconexion)
        'Después ejecuta comando usando el DataAdapter y llena al dataset
        da.SelectCommand.CommandType = CommandType.StoredProcedure
        ' The parameter widths fix the input formats: a nine-character cycle, a two-character
        ' period such as "S1" or "S2", a career key of up to three characters, and a smallint
        ' level.
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@ciclo", SqlDbType.Char, 9))
        da.SelectCommand.Parameters("@ciclo").Value = ciclo
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@periodo", SqlDbType.Char, 2))
        da.SelectCommand.Parameters("@periodo").Value = periodo
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@carrera", SqlDbType.VarChar, 3))
        da.SelectCommand.Parameters("@carrera").Value = carrera
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@nivel", SqlDbType.SmallInt))
        da.SelectCommand.Parameters("@nivel").Value = nivel

        ' The Open call is inside the Try, so a failure to connect is reported the same way as a
        ' failure of the query itself.
        Try
            sqlconexion.Open()
            da.Fill(DS_DatosInscripcion)

            ' The call succeeds only when Fill produced at least one result set. The method
            ' returns the DataSet field itself, so the caller and the later lookups all share one
            ' instance.
            If DS_DatosInscripcion IsNot Nothing AndAlso DS_DatosInscripcion.Tables.Count > 0 Then
                sqlconexion.Close()
                If da IsNot Nothing Then
                    da.Dispose()
                    da = Nothing
                End If
                Return DS_DatosInscripcion
            End If
        Catch ex As Exception
            ' After an error the message is shown and control falls through to the cleanup below,
            ' so the caller gets Nothing. The same happens when Fill returned no tables.
            MessageBox.Show("Ocurrió un error al consultar los grupos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Update()
        End Try

        ' Closes the connection on the failure paths that left it open, so the next query can open
        ' it again.
        If sqlconexion.State = ConnectionState.Open Then sqlconexion.Close()
        Return Nothing
    End Function

    'Se consulta para el grupo seleccionado, si ya está inscrito el alumno, para indicarle que ya no puede inscribir otro taller
    Private Function Consulta_Grupos_Taller_Inscritos_BD(ByVal clave_mat As String, ByVal ciclo As String, ByVal periodo As String, ByVal grupo As String, ByRef hay_alumnos_inscritos As Int16, ByVal plan As Int16, ByVal carrera As String) As DataTable
        ' hay_alumnos_inscritos reports the outcome: 1 with the rows returned, 0 with Nothing when
        ' the query returns no rows, and -1 with Nothing on a -1 marker or an error.
        Dim DT_grupos As New DataTable

        'Se crea el comando pasándole como parámetors el nombre del procedimiento almacenado y la conexión.
        Dim da As New SqlDataAdapter("Consulta_Inscritos_TallerxCicloxPeriodoxGrupo", sqlconexion)
        'Después ejecuta comando usando el DataAdapter y llena al dataset
        da.SelectCommand.CommandType = CommandType.StoredProcedure
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@ciclo", SqlDbType.Char, 9))
        da.SelectCommand.Parameters("@ciclo").Value = ciclo
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@periodo", SqlDbType.Char, 2))
        da.SelectCommand.Parameters("@periodo").Value = periodo
        ' The key arrives as a string but is sent as an Int, so the provider must convert it when
        ' the command runs. A non-numeric key fails inside the Try and yields -1.
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_mat", SqlDbType.Int, 5))
        da.SelectCommand.Parameters("@clave_mat").Value = clave_mat
        da.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@grupo", SqlDbType.Char, 3))
        da.SelectCommand.Parameters("@grupo").Value = grupo

        Try
            sqlconexion.Open()
            da.Fill(DT_grupos)
            ' The connection is closed right after Fill, before the result is inspected, so none
            ' of the return paths below leave it open.
            sqlconexion.Close()
            If DT_grupos IsNot Nothing AndAlso DT_grupos.Rows.Count > 0 Then
                If da IsNot Nothing Then
                    da.Dispose()
                    da = Nothing
                End If
                ' The first cell of the first row acts as a marker. Any value other than -1 means
                ' the table holds enrolled rows. A -1 falls through to the end and gives -1 with
                ' Nothing, and a DBNull there makes the cast throw, which also ends in -1.
                If CType(DT_grupos.Rows(0)(0), Int32) <> -1 Then
                    hay_alumnos_inscritos = 1
                    Return DT_grupos
                ElseIf CType(DT_grupos.Rows(0)(0), Int32) = -1 Then
                End If
            Else
                ' An empty result is a separate case from the -1 marker: it means nobody is
                ' enrolled, so the flag is 0.
                hay_alumnos_inscritos = 0
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al consultar los grupos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Update()
        End Try
        If sqlconexion.State = ConnectionState.Open Then sqlconexion.Close()
        ' This point is reached on the -1 marker or after an exception, and both cases give -1.
        hay_alumnos_inscritos = -1
        Return Nothing
    End Function

    'Recibe la tabla de todos los grupos y regresa una lista de grupos filtrando sólo por el nivel que se eligió
    Private Function Regresa_Lista_Grupos_TallerxNivel(ByVal nivel_taller As Int16, ByVal DT_Grupos As DataTable) As List(Of GRUPOS)
        ' The first GRUPOS instance is always replaced before use, because grupo is only added
        ' after a constructor call inside the level filter.
        Dim grupo As New GRUPOS
        Dim bm As Bitmap
        Dim se_repitio As Boolean
        Dim g As GRUPOS

        ' Each call starts from a fresh list. A list returned by an earlier call is the same
        ' object that gets its entries set to Nothing here, so callers must not keep using an old
        ' result.
        If lista_gruposxnivel Is Nothing Then
            lista_gruposxnivel = New List(Of GRUPOS)
        Else
            If lista_gruposxnivel IsNot Nothing Then
                For posicion As Int16 = 0 To lista_gruposxnivel.Count - 1
                    lista_gruposxnivel.Item(posicion) = Nothing
                Next
                lista_gruposxnivel = Nothing
            End If
            lista_gruposxnivel = New List(Of GRUPOS)
        End If


        If DT_Grupos IsNot Nothing Then
            se_repitio = False
            For posicion = 0 To DT_Grupos.Rows.Count - 1
                ' Rows are filtered on the "nivel" column, but each group stores "nivel_materia".
                ' The two columns can differ, and only the first one decides which rows pass.
                If DT_Grupos.Rows(posicion).Item("nivel") = nivel_taller Then
                    ' A missing photo and a photo that Carga_Imagen_Bitmap cannot turn into a
                    ' bitmap both fall back to the nfoto resource, so every group carries an
                    ' image.
                    If DT_Grupos.Rows(posicion).Item("fotografia") Is System.DBNull.Value Then
                        ' The other columns are cast without DBNull checks, so a null in any of
                        ' them throws. This method does not catch that error.
                        grupo = New GRUPOS(CType(DT_Grupos.Rows(posicion).Item("clave_materia"), String), CType(DT_Grupos.Rows(posicion).Item("nombre"), String), CType(DT_Grupos.Rows(posicion).Item("clave_grupo"), String), CType(DT_Grupos.Rows(posicion).Item("rpe_profesor"), Int32), CType(DT_Grupos.Rows(posicion).Item("salon"), String), CType(DT_Grupos.Rows(posicion).Item("capacidad"), Int16), CType(DT_Grupos.Rows(posicion).Item("nombre_profesor"), String), CType(DT_Grupos.Rows(posicion).Item("nivel_materia"), Int16), CType(DT_Grupos.Rows(posicion).Item("capacidad_intermedia"), Int16), My.Resources.nfoto)
                    Else
                        bm = Carga_Imagen_Bitmap(DT_Grupos.Rows(posicion))
                        If bm IsNot Nothing Then
                            grupo = New GRUPOS(CType(DT_Grupos.Rows(posicion).Item("clave_materia"), String), CType(DT_Grupos.Rows(posicion).Item("nombre"), String), CType(DT_Grupos.Rows(posicion).Item("clave_grupo"), String), CType(DT_Grupos.Rows(posicion).Item("rpe_profesor"), Int32), CType(DT_Grupos.Rows(posicion).Item("salon"), String), CType(DT_Grupos.Rows(posicion).Item("capacidad"), Int16), CType(DT_Grupos.Rows(posicion).Item("nombre_profesor"), String), CType(DT_Grupos.Rows(posicion).Item("nivel_materia"), Int16), CType(DT_Grupos.Rows(posicion).Item("capacidad_intermedia"), Int16), bm)
                        Else
                            grupo = New GRUPOS(CType(DT_Grupos.Rows(posicion).Item("clave_materia"), String), CType(DT_Grupos.Rows(posicion).Item("nombre"), String), CType(DT_Grupos.Rows(posicion).Item("clave_grupo"), String), CType(DT_Grupos.Rows(posicion).Item("rpe_profesor"), Int32), CType(DT_Grupos.Rows(posicion).Item("salon"), String), CType(DT_Grupos.Rows(posicion).Item("capacidad"), Int16), CType(DT_Grupos.Rows(posicion).Item("nombre_profesor"), String), CType(DT_Grupos.Rows(posicion).Item("nivel_materia"), Int16), CType(DT_Grupos.Rows(posicion).Item("capacidad_intermedia"), Int16), My.Resources.nfoto)
                        End If
                    End If
                    ' Rows that repeat the same subject, teacher and group are treated as
                    ' duplicates, and the first one wins. For example, two rows for one group that
                    ' differ only in "salon" yield a single entry that uses the first row's room.
                    For Each g In lista_gruposxnivel
                        If g.clave_materia = grupo.clave_materia AndAlso g.rpe_profesor = grupo.rpe_profesor AndAlso g.clave_grupo = grupo.clave_grupo Then
                            se_repitio = True
                            Exit For
                        End If
                    Next
                    If Not se_repitio Then
                        lista_gruposxnivel.Add(grupo)
                    Else
                        ' The flag is reset so that the next row is checked from a clean state.
                        se_repitio = False

                    End If
                End If

            Next
        End If

        ' Returns the field itself, which is the same list any later call will clear.
        Return lista_gruposxnivel
    End Function

    ''' <summary>
    ''' Builds a group list by copying the settings of the design-time list lv_grupo0. The second
    ''' and third columns are always left-aligned, whatever the alignment of the template.
    ''' </summary>
    Private Function Crea_ListView(ByVal name_list As String, ByVal dt_inscritos As DataTable, ByVal cupo As Int16) As ListView
        Dim lv As New ListView
        lv.HeaderStyle = ColumnHeaderStyle.Nonclickable
        lv.BorderStyle = lv_grupo0.BorderStyle
        lv.Columns.Add(lv_grupo0.Columns(0).Name, lv_grupo0.Columns(0).Text, lv_grupo0.Columns(0).Width, HorizontalAlignment.Center, "0")
        lv.Columns.Add(lv_grupo0.Columns(1).Name, lv_grupo0.Columns(1).Text, lv_grupo0.Columns(1).Width, HorizontalAlignment.Left, "1")
        lv.Columns.Add(lv_grupo0.Columns(2).Name, lv_grupo0.Columns(2).Text, lv_grupo0.Columns(2).Width, HorizontalAlignment.Left, "2")
        lv.FullRowSelect = lv_grupo0.FullRowSelect
        lv.GridLines = lv_grupo0.GridLines
        lv.LabelWrap = lv_grupo0.LabelWrap
        lv.MultiSelect = lv_grupo0.MultiSelect
        lv.Scrollable = lv_grupo0.Scrollable
        lv.Name = name_list
        lv.Size = lv_grupo0.Size
        lv.View = lv_grupo0.View
        ' This copies the template's header style, and that copy is the value that takes effect.
        lv.HeaderStyle = lv_grupo0.HeaderStyle
        lv.Cursor = Cursors.Hand
        lv.BackColor = Color.White
        lv.ForeColor = Color.Black

        If dt_inscritos IsNot Nothing Then
            For posicion As Int16 = 0 To dt_inscritos.Rows.Count - 1
                ' The item text is the row number counted from 1. The second argument is an image
                ' index, not a position. Because the list starts empty, Items(posicion) is always
                ' the item just added.
                lv.Items.Add((posicion + 1).ToString, posicion)
                lv.Items(posicion).SubItems.Add(dt_inscritos.Rows(posicion)("clave_unica"))
                lv.Items(posicion).SubItems.Add(dt_inscritos.Rows(posicion)("alumno"))
            Next

            ' The list is grayed out when the enrolled count reaches the capacity. For example, a
            ' capacity of 20 with 20 rows is grayed, and so is a capacity of 0 with no rows. A
            ' table of Nothing leaves the list white.
            If cupo <= dt_inscritos.Rows.Count Then
                lv.BackColor = Color.Gainsboro
                lv.ForeColor = Color.DarkGray
            End If
        End If
        ' Every generated list shares the Click_Grupo handler on MouseDown.
        AddHandler lv.MouseDown, AddressOf Click_Grupo
        ' The list is returned without a parent, and the caller places it in a panel.
        Return lv
    End Function

    Private Sub Ajusta_TamañoLayout()
        ' The grid is given a fixed pixel size and margin, and nothing here adjusts them to the
        ' form's size.
        panel_principal.Margin = New Padding(10)
        panel_principal.Size = New Size(1151, 450)
    End Sub

    ''' <summary>
    ''' Parses text shaped as materia_grupo_rpe_nivel, where the group is exactly three characters
    ''' long. For example, "ABC12_G01_456_2" has its first '_' at index 5, giving materia "ABC12"
    ''' and group "G01". The rpe starts at 5+1+3+1=10 with length 13-10=3, giving "456", and nivel
    ''' is "2".
    ''' </summary>
    Private Function Regresa_Datos_Materia(ByVal cadena As String, ByRef clave_materia As String, ByRef clave_grupo As String, ByRef rpe_profesor As String, ByRef nivel As String) As Boolean
        Dim posicion As Integer
        Try
            posicion = cadena.IndexOf("_"c, 0)
            clave_materia = cadena.Substring(0, posicion)
            ' The character that follows the three-character group is skipped without checking
            ' that it is an underscore.
            clave_grupo = cadena.Substring((posicion + 1), 3)
            rpe_profesor = cadena.Substring(((posicion + 1) + 3) + 1, cadena.LastIndexOf("_") - (((posicion + 1) + 3) + 1))
            nivel = cadena.Substring((cadena.LastIndexOf("_") + 1))
        Catch ex As Exception
            ' Text with no '_' makes Substring throw, which returns False. The ByRef outputs
            ' assigned before the failure keep their new values.
            Return False
        End Try
        Return True
    End Function

    Private Function Busca_Materia_Revalidada(ByVal clave_materia As String, ByRef clave_materia_revalidada As String) As Boolean
        ' Table MATREVAL (1) must exist, and indexing a DataSet with fewer than two tables throws.
        ' A match counts only if the revalidated key also appears as a subject row in that same
        ' table, and the first match wins.
        If DS_DatosInscripcion IsNot Nothing AndAlso DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATREVAL) IsNot Nothing Then
            ' For each row whose clave_materia matches the input, the whole table is searched
            ' again for a row whose own clave_materia equals that row's revalidated key. If that
            ' search finds nothing, the outer loop moves on to the next matching row.
            For pos_kardex As Int16 = 0 To DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATREVAL).Rows.Count - 1
                If DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATREVAL).Rows(pos_kardex).Item("clave_materia") = clave_materia Then
                    For pos_equiv As Int16 = 0 To DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATREVAL).Rows.Count - 1
                        If DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATREVAL).Rows(pos_equiv).Item("clave_materia") = DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATREVAL).Rows(pos_kardex).Item("clave_materia_revalidada") Then
                            ' The value written out always equals the revalidated key that was
                            ' matched, read back from the row that confirmed it.
                            clave_materia_revalidada = DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATREVAL).Rows(pos_equiv).Item("clave_materia")
                            Return True
                        End If
                    Next
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the name from the first row with the given key, or "" when no row matches. Unlike
    ''' the revalidation lookup, there is no null check on the DataSet, so
    ''' Consulta_Datos_Inscripcion_BD must have filled it first.
    ''' </summary>
    Private Function Busca_Nombre_Materia(ByVal clave_materia As String) As String
        'Buscamos el nombre de la materia en la primera tabla de las consultas
        If DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATERIAS) IsNot Nothing Then
            For pos_mat As Int16 = 0 To DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATERIAS).Rows.Count - 1
                If DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATERIAS).Rows(pos_mat).Item("clave_materia") = clave_materia Then
                    Return CType(DS_DatosInscripcion.Tables(TABLAS_INSCRIP.MATERIAS).Rows(pos_mat).Item("nombre"), String)
                End If
            Next
        End If
        Return ""
    End Function

    Public Function Consulta_MateriasxPlanEstudio_TE(ByVal materia As String, ByVal plan As String, ByVal carrera As String, ByRef clave_tipo As Int16) As Boolean
        Dim DT_materiasxplan As New DataTable

        ' This is a parameterized text query, not a stored procedure. AddWithValue infers the
        ' parameter types from the string arguments.
        Dim da As New SqlDataAdapter("select clave_tipo from MateriasxPlanEstudio  where clave_plan_estudios = @plan and clave_carrera = @carrera and clave_materia = @materia", sqlconexion)
        da.SelectCommand.CommandType = CommandType.Text
        da.SelectCommand.Parameters.AddWithValue("@plan", plan)
        da.SelectCommand.Parameters.AddWithValue("@carrera", carrera)
        da.SelectCommand.Parameters.AddWithValue("@materia", materia)
        Try
            sqlconexion.Open()
            da.Fill(DT_materiasxplan)
            ' The adapter and connection are released before the result is read, so the success
            ' path leaves nothing open.
            da.Dispose()
            sqlconexion.Close()
            If DT_materiasxplan IsNot Nothing AndAlso DT_materiasxplan.Rows.Count > 0 Then
                ' Only the first matching row is read, and clave_tipo is written only when a row
                ' exists. Errors show a message and return False.
                clave_tipo = CType(DT_materiasxplan.Rows(0).Item("clave_tipo"), Int16)
                If DT_materiasxplan IsNot Nothing Then
                    DT_materiasxplan.Dispose()
                    DT_materiasxplan = Nothing
                End If
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al consultar la BD", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If DT_materiasxplan IsNot Nothing Then
                DT_materiasxplan.Dispose()
                DT_materiasxplan = Nothing
            End If
        End Try
        ' This point is reached when no row matched or after an exception. The connection is
        ' closed here as well, so the error path does not leave it open.
        da.Dispose()
        sqlconexion.Close()
        Return False
    End Function

    'Función que determina si la materia está pasada o no en el kárdex
    Private Function Esta_Pasada_Materia_Kardex(ByVal clave_materia As String, ByVal DT_Kardex As DataTable) As Boolean
        'Buscamos si la materia está pasada
        If DT_Kardex IsNot Nothing Then
            ' Returns True on the first row that has the subject key and state "A". Rows for the
            ' same subject in any other state are ignored, and a DBNull state makes the cast
            ' throw.
            For pos_kar As Int16 = 0 To DT_Kardex.Rows.Count - 1
                If DT_Kardex.Rows(pos_kar).Item("clave_materia") = clave_materia AndAlso CType(DT_Kardex.Rows(pos_kar).Item("estado_materia"), String) = "A" Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function


    Private Function Calcular_Periodo_PreInscripcion_Valido(ByVal fecha As Date, ByRef ciclo_inscripcion As String, ByRef periodo_inscripcion As String, ByRef ciclo_actual As String, ByRef periodo_actual As String, ByRef mostrar_mensaje As Boolean) As Boolean
        Dim segundo_anio As Int32
        ciclo_actual = ""
        periodo_actual = ""
        ' The month is tested against the MESES_CICLO_MAS_1 enum before MESES_CICLO_ACTUAL, so a
        ' month defined in both takes this first branch.
        If [Enum].IsDefined(GetType(MESES_CICLO_MAS_1), fecha.Month()) Then
            If Busca_Ciclo_Periodo_Actual_DT(fecha, ciclo_actual, periodo_actual, mostrar_mensaje) Then
                ' Any current period other than "S1" is treated as the second one.
                If periodo_actual = "S1" Then
                    ' An "S1" current period gives enrollment in "S2" of the same cycle.
                    periodo_inscripcion = "S2"
                    ciclo_inscripcion = ciclo_actual
                Else
                    periodo_inscripcion = "S1"
                    ' Characters 5 to 8 of the cycle hold its second year, so the cycle must be at
                    ' least nine characters long or Substring throws. This is not caught here. A
                    ' cycle ending in year N becomes the enrollment cycle "N-(N+1)" with period
                    ' "S1".
                    segundo_anio = CType(ciclo_actual.Substring(5, 4), Int32)
                    ciclo_inscripcion = CType(segundo_anio, String) + "-" + CType((segundo_anio + 1), String)
                End If
                Return True
            End If
        ElseIf [Enum].IsDefined(GetType(MESES_CICLO_ACTUAL), fecha.Month()) Then
            If Busca_Ciclo_Periodo_Actual_DT(fecha, ciclo_actual, periodo_actual, mostrar_mensaje) Then
                ' In this branch the enrollment targets the current cycle and period unchanged.
                periodo_inscripcion = periodo_actual
                ciclo_inscripcion = ciclo_actual
                Return True
            End If
        End If
        ' Returns False when the month is in neither enum or the lookup fails. The enrollment
        ' outputs are then left untouched, and the current cycle and period stay "" if the lookup
        ' was never called.
        Return False
    End Function


End Class
