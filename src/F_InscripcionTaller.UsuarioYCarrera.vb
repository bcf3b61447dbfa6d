' Handles part of the workshop enrollment form. It deletes an enrolled subject through a stored
' procedure. It checks the current Windows account's directory group membership. It turns career
' keys and workshop levels into display text, and applies the repeat-professor rules before a
' workshop is enrolled. It also works out the attempt number and exam type to record, and
' refreshes the group listing for the active level. These members share form state: the connection
' sqlconexion, cupo_activo, clave_carrera, nivel_taller and TIPO_APLICACION.
' Elimina_Materia_Inscrita_BD can change cupo_activo, and Actualiza_Listado_Alumnos only refreshes
' when cupo_activo is INTERMEDIO or TOTAL.
Imports System.Data.SqlClient
Imports inscripciones_Taller.connection.SqlClient
Imports System.DirectoryServices
Imports System.Security.Principal
Imports inscripciones_Taller.clases_genericas
Imports System.Drawing.Printing
Imports System.Text
Imports dll_para_Inscribir_taller
Imports Calcular_No_Oportunidad

Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

#Region "Atributos"

    ''' <summary>
    ''' Regresa_Clave_carrera_Nombre compares the account name against these six values. A match
    ''' fixes the career key without asking the user; any other account gets the career selection
    ''' dialog.
    ''' </summary>
    Private Const ARQ As String = "coordarquitectos"
    Private Const GRAF As String = "coordgraficos"
    Private Const IND As String = "coordindustriales"
    Private Const EDIF As String = "coordedificadores"
    Private Const URB As String = "coordurbano"
    Private Const RES As String = "coordrestauracion"
#End Region

#Region "Variables Generales"

#End Region

#Region "Controles"
#End Region

#Region "Declaraciones de Eventos"

#End Region

#Region "Metodos De Interfaz Gráfica"

    ''' <summary>
    ''' Runs the deletion stored procedure and treats the first cell of the first result table as a
    ''' status code. -1 means the deletion was refused, -3 means the procedure failed, and 1 means
    ''' success. Only 1 returns CORRECTO. An empty result, any other code or an exception all return
    ''' ERRORR. For -1 and 1, cupo_activo is also refreshed from a second result table.
    ''' </summary>
    Private Function Elimina_Materia_Inscrita_BD(ByVal clave_unica As String, ByVal clave_materia As String, ByVal clave_grupo As String, ByVal ciclo As String, ByVal periodo As String, ByVal clave_carrera As String, ByVal nivel_materia As Short, ByVal plan As Short, ByVal generacion As Short) As EDO_CONSULTA_BD
        Dim ds_resultado_eliminar_materia As DataSet = New DataSet
        ' The procedure runs through the adapter's SelectCommand, so Fill gathers every result set
        ' it returns as separate tables in the DataSet.
        Dim da_eliminar_materia As SqlDataAdapter = New SqlDataAdapter("Elimina_Materia_InscritaxClaveUnica2", sqlconexion)
        da_eliminar_materia.SelectCommand.CommandType = CommandType.StoredProcedure
        'Parámetro clave_unica
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_unica", SqlDbType.Decimal, 7))
        ' clave_unica arrives as a string but is bound to a Decimal parameter. The conversion
        ' happens when the command executes, so a non-numeric key fails inside the Try and ends as
        ' ERRORR.
        da_eliminar_materia.SelectCommand.Parameters.Item("@clave_unica").Value = clave_unica
        'Parámetro clave_grupo
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_grupo", SqlDbType.VarChar, 3))
        da_eliminar_materia.SelectCommand.Parameters.Item("@clave_grupo").Value = clave_grupo
        'Parámetro clave_materia
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_materia", SqlDbType.Decimal, 5))

        da_eliminar_materia.SelectCommand.Parameters.Item("@clave_materia").Value = clave_materia
        'Parámetro clave_ciclo_escolar
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_ciclo_escolar", SqlDbType.Char, 9))
        da_eliminar_materia.SelectCommand.Parameters.Item("@clave_ciclo_escolar").Value = ciclo
        'Parámetro periodo
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@periodo", SqlDbType.Char, 2))
        da_eliminar_materia.SelectCommand.Parameters.Item("@periodo").Value = periodo
        'Parámetro clave_carrera_materia
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_carrera_materia", SqlDbType.VarChar, 3))
        da_eliminar_materia.SelectCommand.Parameters.Item("@clave_carrera_materia").Value = clave_carrera
        'Parámetro nivel_materia
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@nivel_materia", SqlDbType.SmallInt))
        da_eliminar_materia.SelectCommand.Parameters.Item("@nivel_materia").Value = nivel_materia
        'Parámetro carrera        
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@carrera", SqlDbType.Char, 3))
        ' The same clave_carrera feeds both @clave_carrera_materia and @carrera, so this method
        ' always treats the subject's career and the student's career as the same.
        da_eliminar_materia.SelectCommand.Parameters.Item("@carrera").Value = clave_carrera

        'Parámetro plan
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@plan", SqlDbType.Int, 4))
        da_eliminar_materia.SelectCommand.Parameters.Item("@plan").Value = plan
        'Parámetro generaciòn
        da_eliminar_materia.SelectCommand.Parameters.Add(New SqlClient.SqlParameter("@generacion", SqlDbType.Int, 4))
        da_eliminar_materia.SelectCommand.Parameters.Item("@generacion").Value = generacion

        Try
            ' The connection is opened explicitly, so Fill leaves it open. It is then closed in
            ' the success branches or in Finally.
            sqlconexion.Open()
            da_eliminar_materia.Fill(ds_resultado_eliminar_materia)
            ' When the procedure returns no rows, no message is shown and control falls through to
            ' the final ERRORR.
            If Not ds_resultado_eliminar_materia Is Nothing AndAlso ds_resultado_eliminar_materia.Tables.Count > 0 AndAlso ds_resultado_eliminar_materia.Tables(0).Rows.Count > 0 Then
                sqlconexion.Close()
                If Not da_eliminar_materia Is Nothing Then
                    da_eliminar_materia.Dispose()
                    da_eliminar_materia = Nothing
                End If
                ' Status -1: the user is told the subject was not removed, but the quota mode is
                ' still updated if the procedure sent it.
                If (ds_resultado_eliminar_materia.Tables(0).Rows(0).Item(0) = -1) Then
                    MessageBox.Show("NO se logró Eliminar la Materia.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Update()
                    If (ds_resultado_eliminar_materia.Tables.Count > 1 AndAlso ds_resultado_eliminar_materia.Tables(1).Rows.Count > 0) Then
                        ' The second table's first cell is read as a Boolean: True selects
                        ' CUPOS.TOTAL and False selects CUPOS.INTERMEDIO. If that table is missing
                        ' or empty, cupo_activo keeps its previous value.
                        Dim resultado_cupo_activo As Boolean = CType(ds_resultado_eliminar_materia.Tables(1).Rows(0).Item(0), Boolean)
                        If (resultado_cupo_activo = True) Then
                            Me.cupo_activo = CUPOS.TOTAL
                        Else
                            Me.cupo_activo = CUPOS.INTERMEDIO
                        End If
                    End If
                    If Not ds_resultado_eliminar_materia Is Nothing Then
                        ds_resultado_eliminar_materia.Dispose()
                        ds_resultado_eliminar_materia = Nothing
                    End If
                    Return EDO_CONSULTA_BD.ERRORR

                ElseIf (CType(ds_resultado_eliminar_materia.Tables(0).Rows(0).Item(0), Integer) = -3) Then
                    MessageBox.Show("NO se logró Eliminar la Materia, ocurrió un error al intentarlo." & vbCrLf & vbCrLf & "Favor de volver a intentarlo", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Update()
                    If Not ds_resultado_eliminar_materia Is Nothing Then
                        ds_resultado_eliminar_materia.Dispose()
                        ds_resultado_eliminar_materia = Nothing
                    End If
                    Return EDO_CONSULTA_BD.ERRORR

                ElseIf (ds_resultado_eliminar_materia.Tables(0).Rows(0).Item(0) = 1) Then
                    If (ds_resultado_eliminar_materia.Tables.Count > 1 AndAlso ds_resultado_eliminar_materia.Tables(1).Rows.Count > 0) Then
                        Dim resultado_cupo_activo As Boolean = CType(ds_resultado_eliminar_materia.Tables(1).Rows(0).Item(0), Boolean)
                        If (resultado_cupo_activo = True) Then
                            Me.cupo_activo = CUPOS.TOTAL
                        Else
                            Me.cupo_activo = CUPOS.INTERMEDIO
                        End If
                    End If

                    If Not ds_resultado_eliminar_materia Is Nothing Then
                        ds_resultado_eliminar_materia.Dispose()
                        ds_resultado_eliminar_materia = Nothing
                    End If
                    Return EDO_CONSULTA_BD.CORRECTO
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió una excepción al eliminar la Materia", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Update()
        Finally
            ' Finally runs even after the Returns above, so the connection is closed on every
            ' path. The branches set the DataSet to Nothing first, which stops it being disposed
            ' twice.
            If (sqlconexion.State = ConnectionState.Open) Then
                sqlconexion.Close()
            End If
            If Not ds_resultado_eliminar_materia Is Nothing Then
                ds_resultado_eliminar_materia.Dispose()
                ds_resultado_eliminar_materia = Nothing
            End If
        End Try
        ' Reached for an empty result, an unrecognised status code such as 0 or -2, or after the
        ' exception message.
        Return EDO_CONSULTA_BD.ERRORR
    End Function

#Region "Verifica el Usuario en el Directorio Activo"
    '''' <summary>
    '''' Funciòn que se encarga de validar si el usuario actual de Windows es un coordinador de taller
    '''' </summary>
    Private Function Validar_Usuario(Optional ByRef usuario As String = "")
        ' The domain prefix is stripped from the current Windows account name. A non-empty usuario
        ' passed by reference replaces that name entirely. The function has no declared return
        ' type, so it returns a boxed Boolean as Object.
        Dim identity As String = WindowsIdentity.GetCurrent.Name
        identity = identity.Replace("GARBELOR\", "")
        If (usuario <> "") Then
            identity = usuario
        End If
        ' A DirectoryEntry with no path binds to the default directory root of the current
        ' context. The search matches the account by sAMAccountName and loads only memberOf.
        Dim buscador As New DirectorySearcher(New DirectoryEntry())
        buscador.Filter = String.Format("sAMAccountName=" + identity)
        buscador.PropertiesToLoad.Add("memberOf")


        Dim salida As New System.Text.StringBuilder
        Dim propiedades As SearchResult = Nothing
        Try
            ' Any lookup failure, such as no reachable directory, is treated like an unknown
            ' account, and the function returns False.
            propiedades = buscador.FindOne
        Catch ex As Exception
            propiedades = Nothing
        End Try
        If Not propiedades Is Nothing Then
            Dim cont_grupos_usuario As Integer = propiedades.Properties("memberOf").Count
            If (cont_grupos_usuario = 0) Then
            Else
                Dim index As Integer = 0
                For index = 0 To cont_grupos_usuario - 1
                    ' All group distinguished names are joined with line breaks and then
                    ' substring-searched. A match anywhere in any name counts, including a
                    ' container part of the path.
                    salida.Append(propiedades.Properties("memberOf")(index))
                    salida.Append(vbCrLf)
                Next
                If (salida.ToString.Contains("grupo-computacion") OrElse salida.ToString.Contains("SupervisoresEscolarVisual")) Then
                    ' On success the resolved account name is written back to usuario, so a caller
                    ' passing "" learns which account was validated.
                    usuario = identity
                    Return True
                End If

            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Creates a LoginForm1, returns what its IsAuthenticated reports, and disposes the form on
    ''' both the True and the False path.
    ''' </summary>
    Private Function Autentifica_Usuario() As Boolean
        Dim dlg As LoginForm1 = New LoginForm1()

        If (dlg.IsAuthenticated()) Then
            If Not dlg Is Nothing Then
                dlg.Dispose()
                dlg = Nothing
            End If
            Return True
        End If

        If Not dlg Is Nothing Then
            dlg.Dispose()
            dlg = Nothing
        End If

        Return False
    End Function
#End Region

    ''' <summary>
    ''' Outside SIAA mode, one of the six known coordinator accounts yields its fixed key and name.
    ''' For example, "coordgraficos" gives "002" and "DISEÑO GRÁFICO". In that case only the ByRef
    ''' outputs change; Me.clave_carrera is not updated. In SIAA mode the name is derived from the
    ''' existing Me.clave_carrera.
    ''' </summary>
    Private Function Regresa_Clave_carrera_Nombre(ByVal usuario As String, ByRef clave_carrera As String, ByRef nombre As String) As Boolean
        If (Me.TIPO_APLICACION <> F_InscripcionTaller.SIAA) Then
            If (usuario = ARQ) Then
                clave_carrera = "001"
                nombre = "ARQUITECTURA"
                Return True
            ElseIf usuario = GRAF Then
                clave_carrera = "002"
                nombre = "DISEÑO GRÁFICO"
                Return True
            ElseIf (usuario = IND) Then
                clave_carrera = "003"
                nombre = "DISEÑO INDUSTRIAL"
                Return True
            ElseIf usuario = EDIF Then
                clave_carrera = "004"
                nombre = "EDIFICACIÓN Y ADMINISTRACIÓN DE OBRAS"
                Return True
            ElseIf usuario = URB Then
                clave_carrera = "020"
                nombre = "DISEÑO URBANO Y DEL PAISAJE"
                Return True
            ElseIf usuario = RES Then
                clave_carrera = "021"
                nombre = "CONSERVACIÓN Y RESTAURACIÓN DE BIENES CULTURALES MUEBLES"
                Return True
            Else
                ' Any other account must choose a career in F_Carreras, shown over
                ' panel_principal. If the user accepts, the dialog fills the ByRef key and name,
                ' and the key is also copied to Me.clave_carrera. If the user cancels, the
                ' function returns False and nothing is copied.
                Dim dlg_carrera As F_Carreras = New F_Carreras
                If dlg_carrera.Inicia_Dlg_Carreras(panel_principal, clave_carrera, nombre) Then
                    Me.clave_carrera = clave_carrera
                    If Not dlg_carrera Is Nothing Then
                        dlg_carrera.Dispose()
                        dlg_carrera = Nothing
                    End If
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            ' In SIAA mode the result is True even when the stored key is unknown and the name
            ' comes back as "".
            nombre = Muestra_Nombre_Carrera(Me.clave_carrera)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Covers the same six keys as the coordinator mapping; any other value, including Nothing,
    ''' returns "".
    ''' </summary>
    Private Function Muestra_Nombre_Carrera(ByVal clave_carrera As String) As String
        Select Case (clave_carrera)
            Case "001"
                Return "ARQUITECTURA"
            Case "002"
                Return "DISEÑO GRÁFICO"
            Case "003"
                Return "DISEÑO INDUSTRIAL"
            Case "004"
                Return "EDIFICACIÓN Y ADMINISTRACIÓN DE OBRAS"
            Case "020"
                Return "DISEÑO URBANO Y DEL PAISAJE"
            Case "021"
                Return "CONSERVACIÓN Y RESTAURACIÓN DE BIENES CULTURALES MUEBLES"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns the level label and also moves lab_nivel_taller as a side effect. It sits at x=550
    ''' for career 001, whose labels carry a number and workshop name, and at x=700 for Roman
    ''' numerals. For example, NIVELES.V gives "5 - SIGLO XXI" for career 001 and "V" for any other
    ''' career.
    ''' </summary>
    Private Function RegresaNivelTallerArabigo(ByVal nivel_taller As NIVELES, ByVal carrera As String) As String
        If (carrera = "001") Then
            Me.lab_nivel_taller.Location = New System.Drawing.Point(550, 106)
            Select Case (nivel_taller)
                Case NIVELES.I
                    Return "1 - FRANCISCO MARROQUÍN (CONFRONTA)"
                Case NIVELES.II
                    Return "2 - LABORATORIO DE ARQUITECTURA"
                Case NIVELES.III
                    Return "3 - T_TRES"
                Case NIVELES.IV
                    Return "4 - T_CUATRO"
                Case NIVELES.V
                    Return "5 - SIGLO XXI"
                Case NIVELES.VI
                    Return "6 - HÁBITAT SUSTENTABLE"
                Case NIVELES.VII
                    Return "7 - ESPACIO_NOMBRE_CONTEXTO"
                Case NIVELES.VIII
                    Return "8 - ERNESTINA DE LA MAZA (ICONOCLASTA)"
                Case NIVELES.IX
                    Return "9 - HÁBITAT NATURA"
                Case NIVELES.X
                    Return "10 - LUIS BARRAGÁN"
                Case NIVELES.INTERDISCIPLINARIO
                    Return "INTERDISCIPLINARIO"
                Case Else
                    Return "SOLO TALLERES NIVEL X"
            End Select
        Else
            Me.lab_nivel_taller.Location = New System.Drawing.Point(700, 106)
            Select Case (nivel_taller)
                Case NIVELES.I
                    Return "I"
                Case NIVELES.II
                    Return "II"
                Case NIVELES.III
                    Return "III"
                Case NIVELES.IV
                    Return "IV"
                Case NIVELES.V
                    Return "V"
                Case NIVELES.VI
                    Return "VI"
                Case NIVELES.VII
                    Return "VII"
                Case NIVELES.VIII
                    Return "VIII"
                Case NIVELES.X
                    Return "X"
                ' For careers other than 001 there is no IX or INTERDISCIPLINARIO case, so those
                ' levels, like any unlisted value, yield "0".
                Case Else
                    Return "0"
            End Select
        End If


    End Function

    ''' <summary>
    ''' Reads the inscribe_en_mapa flag for a career, cycle and period through its own connection
    ''' built from My.Settings.Meztli, not the shared sqlconexion. The first row's value is returned
    ''' as a Short. No row or any error returns -1, so callers must treat -1 as "no setting".
    ''' </summary>
    Private Function Regresa_InscribeTallerXMapa_TE(ByVal carrera As String, ByVal ciclo As String, ByVal periodo As String) As Short
        Dim instruccion_SQL_Select As String
        Dim dt_resultado_inscribe_en_mapa As DataTable = New DataTable
        Dim sqlconexion As SqlClient.SqlConnection = New SqlClient.SqlConnection(My.Settings.Meztli)
        Dim da_inscribe_en_mapa As SqlDataAdapter

        instruccion_SQL_Select = " select inscribe_en_mapa from InscripcionTalleresxMapaxCarrera where clave_carrera = @clave_carrera" _
            & " and clave_ciclo_escolar = @clave_ciclo_escolar" _
            & " and periodo = @periodo"

        da_inscribe_en_mapa = New SqlDataAdapter(instruccion_SQL_Select, sqlconexion)
        da_inscribe_en_mapa.SelectCommand.CommandType = CommandType.Text
        ' Nothing arguments become "" because AddWithValue with a Nothing value would leave the
        ' parameter without a value; the query then simply finds no row.
        da_inscribe_en_mapa.SelectCommand.Parameters.AddWithValue("@clave_carrera", If(carrera, ""))
        da_inscribe_en_mapa.SelectCommand.Parameters.AddWithValue("@clave_ciclo_escolar", If(ciclo, ""))
        da_inscribe_en_mapa.SelectCommand.Parameters.AddWithValue("@periodo", If(periodo, ""))
        Try
            sqlconexion.Open()
            da_inscribe_en_mapa.Fill(dt_resultado_inscribe_en_mapa)
            da_inscribe_en_mapa.Dispose()
            sqlconexion.Close()
            If (Not dt_resultado_inscribe_en_mapa Is Nothing AndAlso dt_resultado_inscribe_en_mapa.Rows.Count > 0) Then
                ' If the column holds DBNull, the Short conversion throws and the Catch turns the
                ' result into -1.
                Return CType(dt_resultado_inscribe_en_mapa.Rows(0).Item("inscribe_en_mapa"), Short)
            Else
                dt_resultado_inscribe_en_mapa = Nothing
            End If
        Catch ex As Exception
            dt_resultado_inscribe_en_mapa = Nothing
        End Try
        If (sqlconexion.State = ConnectionState.Open) Then
            sqlconexion.Close()
        End If
        da_inscribe_en_mapa.Dispose()
        Return -1
    End Function

    ''' <summary>
    ''' Decides whether a workshop may be taken with the professor whose RPE is given, using the
    ''' rows in dt_datos_talleres. An empty or missing table allows it. For career 020 only the
    ''' first row matters: a different, trimmed RPE allows it. For career 003 every row is checked.
    ''' Any other career with rows falls through to the final refusal with an empty professor list.
    ''' The rpe_profesor and profesor columns must not be DBNull, because the String conversions
    ''' would throw.
    ''' </summary>
    Private Function CASO_Inscripcion_TallerxRPE_Diferente(ByVal rpe_profesor As String, ByVal dt_datos_talleres As DataTable, ByVal carrera As String)
        Dim mensaje As String = ""
        If (Not dt_datos_talleres Is Nothing AndAlso dt_datos_talleres.Rows.Count > 0) Then
            If (carrera = "020") Then
                If (CType(dt_datos_talleres.Rows(0).Item("rpe_profesor"), String).Trim <> rpe_profesor.Trim) Then
                    Return True
                Else
                    mensaje = CType(dt_datos_talleres.Rows(0).Item("profesor"), String)
                End If
            ElseIf (carrera = "003") Then
                Dim bandera As Boolean = False
                For index As Short = 0 To dt_datos_talleres.Rows.Count - 1
                    ' Example: rows with RPEs "123" and "456" and a candidate of " 456 " match
                    ' after trimming. The workshop is refused and both professors' names are
                    ' listed in the message.
                    If (CType(dt_datos_talleres.Rows(index).Item("rpe_profesor"), String).Trim = rpe_profesor.Trim) Then
                        bandera = True
                    End If
                    If (mensaje = "") Then
                        mensaje = CType(dt_datos_talleres.Rows(index).Item("profesor"), String)
                    Else
                        mensaje = mensaje + vbNewLine + CType(dt_datos_talleres.Rows(index).Item("profesor"), String)
                    End If
                Next
                If (bandera) Then
                    MessageBox.Show("NO es posible Inscribir TALLER, con el profesor que lo llevó en las 2 oportunidades anteriores." + vbNewLine + vbNewLine + mensaje, _
                                "AVISO", MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                    Return False
                Else
                    Return True
                End If
            End If
        Else
            Return True
        End If
        ' Shared refusal for career 020 when the RPE matches, and for careers other than 020 and
        ' 003 when the table has rows. The result returned is False.
        MessageBox.Show("NO es posible Inscribir TALLER, con el profesor que la llevó la oportunidad anterior." + vbNewLine + vbNewLine + mensaje, _
                   "AVISO", MessageBoxButtons.OK, _
                   MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' Same rule as the overload above, except that for career 003 level X (10) is always allowed,
    ''' whoever taught before. Careers 020 and other careers behave exactly as in the three-argument
    ''' version.
    ''' </summary>
    Private Function CASO_Inscripcion_TallerxRPE_Diferente(ByVal rpe_profesor As String, ByVal dt_datos_talleres As DataTable, ByVal carrera As String, ByVal nivel As Short)
        Dim mensaje As String = ""
        If (Not dt_datos_talleres Is Nothing AndAlso dt_datos_talleres.Rows.Count > 0) Then
            If (carrera = "020") Then
                If (CType(dt_datos_talleres.Rows(0).Item("rpe_profesor"), String).Trim <> rpe_profesor.Trim) Then
                    Return True
                Else
                    mensaje = CType(dt_datos_talleres.Rows(0).Item("profesor"), String)
                End If
            ElseIf (carrera = "003") Then
                If (nivel <> NIVELES.X) Then
                    Dim bandera As Boolean = False
                    ' Same full-table scan as the three-argument overload; it is reached only when
                    ' the level is not X.
                    For index As Short = 0 To dt_datos_talleres.Rows.Count - 1
                        If (CType(dt_datos_talleres.Rows(index).Item("rpe_profesor"), String).Trim = rpe_profesor.Trim) Then
                            bandera = True
                        End If
                        If (mensaje = "") Then
                            mensaje = CType(dt_datos_talleres.Rows(index).Item("profesor"), String)
                        Else
                            mensaje = mensaje + vbNewLine + CType(dt_datos_talleres.Rows(index).Item("profesor"), String)
                        End If
                    Next
                    If (bandera) Then
                        MessageBox.Show("NO es posible Inscribir TALLER, con el profesor que lo llevó en las 2 oportunidades anteriores." + vbNewLine + vbNewLine + mensaje, _
                                    "AVISO", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        Else
            Return True
        End If
        MessageBox.Show("NO es posible Inscribir TALLER, con el profesor que la llevó la oportunidad anterior." + vbNewLine + vbNewLine + mensaje, _
                   "AVISO", MessageBoxButtons.OK, _
                   MessageBoxIcon.Exclamation)
        Return False
    End Function

    Private Function Regresa_Nombre_Taller(ByVal nivel_taller As NIVELES, ByVal carrera As String) As String

        If (carrera = "001") Then
            Select Case (nivel_taller)
                Case NIVELES.I
                    Return "  FRANCISCO MARROQUÍN (CONFRONTA)"
                Case NIVELES.II
                    Return "  LABORATORIO DE ARQUITECTURA"
                Case NIVELES.III
                    Return "  T_TRES"
                Case NIVELES.IV
                    Return "  T_CUATRO"
                Case NIVELES.V
                    Return "  SIGLO XXI"
                Case NIVELES.VI
                    Return "  HÁBITAT SUSTENTABLE"
                Case NIVELES.VII
                    Return "  ESPACIO_NOMBRE_CONTEXTO"
                Case NIVELES.VIII
                    Return "  ERNESTINA DE LA MAZA (ICONOCLASTA)"
                Case NIVELES.IX
                    Return "  HÁBITAT NATURA"
                Case NIVELES.X
                    Return "  LUIS BARRAGÁN"
                Case NIVELES.INTERDISCIPLINARIO
                    Return ""
            End Select
        End If
        Return ""
    End Function

#Region "Forma Principal"
    ''' <summary>
    ''' Refreshes the student panel first and then rebuilds the group listing for the current level.
    ''' </summary>
    Private Sub ActualizarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActualizarToolStripMenuItem.Click
        Muestra_Datos_Alumno(False, Nothing)
        Actualiza_Listado_Alumnos()

    End Sub

    ''' <summary>
    ''' Rebuilds the listing only when cupo_activo is INTERMEDIO or TOTAL; any other value just
    ''' repaints the form. Actualiza_CupoActivo_TE must succeed first. The level's groups are then
    ''' taken from the career's workshops for the enrollment cycle and period and stored in
    ''' lista_gruposxnivel. Only then are the group panels updated.
    ''' </summary>
    Private Sub Actualiza_Listado_Alumnos()

        Select Case Me.cupo_activo
            Case CUPOS.INTERMEDIO, CUPOS.TOTAL

                If (Me.Actualiza_CupoActivo_TE(Me.cupo_activo, Me.clave_carrera, Me.nivel_taller)) Then
                    lista_gruposxnivel = Regresa_Lista_Grupos_TallerxNivel(nivel_taller, Consulta_Talleres_BD(Me.clave_carrera, Me.ciclo_inscripcion, Me.periodo_inscripcion))
                    If (Not lista_gruposxnivel Is Nothing AndAlso lista_gruposxnivel.Count > 0) Then
                        If (Not Actualiza_Inscritos_PanelesxGrupos(lista_gruposxnivel)) Then
                            ' When the panel update reports failure, the focus returns to the
                            ' student key box so the user can start again.
                            Me.tb_clave_unica_tl.Select()
                            Me.tb_clave_unica_tl.Focus()
                        Else

                        End If
                    Else
                        ' An empty group list is reported using the same level text the header
                        ' label shows.
                        MessageBox.Show("NO Existen Grupos para el Nivel: " + RegresaNivelTallerArabigo(nivel_taller, Me.clave_carrera), "ERROR", _
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Update()

                    End If
                Else
                    MessageBox.Show("Ocurrió un error al Actualizar", "ERROR", _
                               MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Update()
                End If
            Case Else
                Me.Update()
        End Select

    End Sub

    Private Sub CerrarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CerrarToolStripMenuItem.Click
        Me.Close()
    End Sub
#End Region

#Region "Cupo Cerrado"
    ''' <summary>
    ''' Calcular y Actualizar los campos oportunidad (de tipo salmallint) y tipo_examen (de tipo smallint) 
    ''' </summary>
    ''' <param name="clave_unica">Clave única del alumno</param>
    ''' <param name="clave_materia">Clave de la Materia</param>
    ''' <param name="ciclo">El ciclo 2010-2011</param>
    ''' <param name="periodo">El periodo '01' ..</param>
    ''' <param name="cadena_conexion">Ya con el usuario UPN en donde se tiene acceso a la Base de kardex, y la base de datso ue se está consultando</param>
    ''' <param name="clave_tipo_examen">El tipo de examen 3=Extraordinario</param>
    ''' <param name="carrera">La carrera que se esta evaluando </param>
    ''' <param name="plan">El plan del alumno</param>
    ''' <param name="oportunidad_insertar">La oportunidad que se puede insertar</param>
    ''' <param name="tipo_examen_insertar">El tipo de examen que se quiere insertar</param>
    ''' <param name="insertar_kardex">Define si es realmente una inscripción o es una simulación</param>
    ''' <remarks>
    ''' No aplica la oportunidad
    ''' </remarks>
    Private Sub Calcular_Numero_Oportunidad(ByVal clave_unica As String, ByVal clave_materia As String, ByVal ciclo As String, ByVal periodo As String, _
                                                         ByVal cadena_conexion As String, ByVal clave_tipo_examen As Short, ByVal carrera As String, ByVal plan As Short, _
                                                         ByRef oportunidad_insertar As Short, ByRef tipo_examen_insertar As Short, _
                                                         ByVal insertar_kardex As Boolean)
        Dim evaluaciones As String = ""
        Dim no_oportunidad As Short = 0
        Dim no_oportunidad_examen As Short = 0

        Try
            ' Both outputs are reset before any work, so a failure in the calculation leaves 0 and
            ' 0 and only shows the exception text.
            oportunidad_insertar = 0
            tipo_examen_insertar = 0
            '3=Extraordinario
            Dim CALCULAR As CCalcularNoOportunidad = New CCalcularNoOportunidad(clave_unica, clave_materia, ciclo, periodo, cadena_conexion, clave_tipo_examen + 3, carrera, plan, 3)
            ' The generation is read from the text of lab_generacion, so that label must already
            ' show the student's data before this runs.
            CALCULAR.Calcula_Oportunidad_Nueva(evaluaciones, no_oportunidad, no_oportunidad_examen, "", Me.lab_generacion.Text)

            CALCULAR = Nothing
            '/////////////////////////////////////////////////////////////////
            'DETERMINAR SI ES UNA INSCRIPCIÓN O ES UNA SIMULACIÓN
            '/////////////////////////////////////////////////////////////////
            If (insertar_kardex) Then
                ' For a real enrollment past the second attempt, exam type 4 is recorded, with the
                ' exam attempt number, or 1 when that is 0. Example: no_oportunidad 3 with
                ' no_oportunidad_examen 0 gives 1 and 4. no_oportunidad 2 gives 2 and the type
                ' passed in.
                If (no_oportunidad > 2) Then
                    oportunidad_insertar = IIf(no_oportunidad_examen = 0, 1, no_oportunidad_examen)
                    tipo_examen_insertar = 4 'Indica que es un examen "especial"
                Else
                    oportunidad_insertar = no_oportunidad
                    tipo_examen_insertar = clave_tipo_examen
                End If
            Else
                ' Si es Una simulación la oportunidad mostrada es la que se tiene que buscar
                oportunidad_insertar = no_oportunidad
                ' A simulation always reports the raw calculated attempt and the requested exam
                ' type, with no special-exam substitution.
                tipo_examen_insertar = clave_tipo_examen
            End If
            '/////////////////////////////////////////////////////////////////
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "AVISO", MessageBoxButtons.OK, _
                                   MessageBoxIcon.Warning)
        End Try

    End Sub

    Private Function Regresa_Tipo_Ingreso() As Int32
        ' Needs a student already loaded into DS_Alumno. An empty first table, or a DBNull
        ' tipo_ingreso, makes this throw because the method has no guard.
        Return CType(Me.DS_Alumno.Tables(0).Rows(0).Item("tipo_ingreso"), Int32)
    End Function
#End Region

#End Region

End Class
