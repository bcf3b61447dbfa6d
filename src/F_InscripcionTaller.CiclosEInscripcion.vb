' Finds the school cycle and semester for a date, lists the workshop groups for a career, enrolls
' a student in a subject or moves the student to another group, and works out the attempt number
' from a kardex table. Every database method shares the form's sqlconexion connection: each one
' opens it, reads through a SqlDataAdapter and closes it before returning, so none of them may be
' called while that connection is already open. Enrollment and update results come back as a
' numeric status code plus an optional quota flag, which are turned into EDO_CONSULTA_BD and CUPOS
' values. Failures are shown in a MessageBox followed by Update() and end as False, Nothing or
' ERRORR rather than a thrown exception.
Imports System.DirectoryServices
Imports System.Data.SqlClient
Imports Calcular_No_Oportunidad
Imports dll_para_Inscribir_taller.Clase_Inscripcion

Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

#Region "VARIABLES"
#End Region

#Region "PROCEDIMIENTO PRINCIPAL"


    ''' <summary>
    ''' Returns True only when some row of CICLOSESCOLARES matches the date, and then fills
    ''' ciclo_actual and periodo_actual from that row. In every other case it returns False with
    ''' both left empty. mostrar_mensaje is set to False only when the cycle table could not be
    ''' loaded; otherwise the caller's value is left as it was.
    ''' </summary>
    Friend Function Busca_Ciclo_Periodo_Actual_DT(ByVal fecha As Date, _
                                               ByRef ciclo_actual As String, _
                                               ByRef periodo_actual As String, ByRef mostrar_mensaje As Boolean) As Boolean
        Dim Dt_Ciclos As DataTable
        ' Regresa_CiclosEscolares_TE returns Nothing both on a query error and on an empty table,
        ' so both cases reach the Else branch below.
        Dt_Ciclos = Regresa_CiclosEscolares_TE(sqlconexion)

        ' The outputs and the shared ciclo_inscripcion and periodo_inscripcion fields are cleared
        ' first, so a False result never leaves values from an earlier call.
        ciclo_actual = ""
        periodo_actual = ""
        ciclo_inscripcion = ""
        periodo_inscripcion = ""

        ' Rows are checked in the order the query returned them, and the first row that passes
        ' every test wins.
        If Dt_Ciclos IsNot Nothing AndAlso Dt_Ciclos.Rows.Count > 0 Then
            Try
                For reng As Int16 = 0 To Dt_Ciclos.Rows.Count - 1
                    ' The cycle key holds two four-digit years at positions 0 and 5, as in
                    ' 2023-2024, and the date's year may match either one. A key that is too short
                    ' or not numeric throws, and the Catch below then ends the scan with False.
                    If (fecha.Year = CInt(CStr(Dt_Ciclos.Rows(reng).Item("clave_ciclo_escolar")).Substring(0, 4)) OrElse _
                           fecha.Year = CInt(CStr(Dt_Ciclos.Rows(reng).Item("clave_ciclo_escolar")).Substring(5, 4))) Then


                        ' The last four characters of ciclo_meses must also equal the date's year.
                        ' This picks which semester row of the cycle is meant: for 2023-2024 the
                        ' S1 row should end in 2023 and the S2 row in 2024.
                        If ((fecha.Year = CInt(CStr(Dt_Ciclos.Rows(reng).Item("ciclo_meses")).Substring(CStr(Dt_Ciclos.Rows(reng).Item("ciclo_meses")).Length - 4, 4)))) Then
                            If (CStr(Dt_Ciclos.Rows(reng).Item("periodo")) = "S1") Then
                                ' S1 covers August to December. For 2023-10-05, a 2023-2024 row
                                ' with periodo S1 and ciclo_meses ending in 2023 gives ciclo
                                ' 2023-2024 and periodo S1.
                                If (fecha.Month >= 8 AndAlso fecha.Month <= 12) Then
                                    ciclo_actual = CStr(Dt_Ciclos.Rows(reng).Item("clave_ciclo_escolar"))
                                    periodo_actual = CStr(Dt_Ciclos.Rows(reng).Item("periodo"))

                                    ' The strings were already copied into the ByRef outputs, so
                                    ' the table can be disposed before the early return.
                                    If Dt_Ciclos IsNot Nothing Then
                                        Dt_Ciclos.Dispose()
                                        Dt_Ciclos = Nothing
                                    End If
                                    Return True
                                End If
                            ElseIf (CStr(Dt_Ciclos.Rows(reng).Item("periodo")) = "S2") Then
                                ' S2 covers January to July. For 2024-03-15, the 2023-2024 row
                                ' with periodo S2 and ciclo_meses ending in 2024 matches, and the
                                ' method returns True.
                                If (fecha.Month >= 1 AndAlso fecha.Month <= 7) Then
                                    ciclo_actual = CStr(Dt_Ciclos.Rows(reng).Item("clave_ciclo_escolar"))
                                    periodo_actual = CStr(Dt_Ciclos.Rows(reng).Item("periodo"))

                                    If Dt_Ciclos IsNot Nothing Then
                                        Dt_Ciclos.Dispose()
                                        Dt_Ciclos = Nothing
                                    End If
                                    Return True
                                End If
                            End If
                        End If
                    End If
                Next
            Catch exp As Exception
                ' Any parsing or conversion error shows the full exception text and falls through
                ' to return False, leaving the outputs empty.
                MessageBox.Show(exp.ToString(), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Update()
            End Try
        Else
            ' Reached when the cycle table is Nothing or empty. Only this branch clears
            ' mostrar_mensaje, which tells the caller that the user has already been warned.
            MessageBox.Show("Faltan Datos para realizar la Inscripción" & vbCrLf _
                            & vbCrLf & "Favor de cerrar y volver a ejecutar el Programa", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Update()
            mostrar_mensaje = False
        End If
        If Dt_Ciclos IsNot Nothing Then
            Dt_Ciclos.Dispose()
            Dt_Ciclos = Nothing
        End If
        ' Also reached when the table had rows but none matched the date, for example a year that
        ' appears in no cycle key.
        Return False
    End Function

    ''' <summary>
    ''' Loads every cycle key, period and month-range row. It returns the filled table only when it
    ''' has at least one row. An empty table or any exception gives Nothing, after the connection is
    ''' closed and the adapter and table are disposed.
    ''' </summary>
    Friend Function Regresa_CiclosEscolares_TE(ByRef sqlconection As SqlConnection) As DataTable

        Dim Sql As String = "SELECT clave_ciclo_escolar, periodo, ciclo_meses " & _
                            " FROM CICLOSESCOLARES"

        Dim SqlData As New SqlDataAdapter(Sql, sqlconection)
        Dim my_tabla As New DataTable

        SqlData.SelectCommand.CommandType = CommandType.Text
        Try
            If True Then
                ' Open throws if the connection is already open, and the Catch then reports it as
                ' a missing school cycle.
                sqlconection.Open()

                SqlData.Fill(my_tabla)

                ' Only a non-empty table is returned. An empty result drops to the cleanup below
                ' and returns Nothing without any message.
                If my_tabla IsNot Nothing AndAlso my_tabla.Rows.Count > 0 Then
                    sqlconection.Close()
                    Return my_tabla
                End If

            Else
                MessageBox.Show("NO LOGRO CONECTARSE AL SERVIDOR", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Update()
                Return Nothing
            End If
        Catch exc As Exception
            MessageBox.Show("NO SE ENCONTRO EL CICLO ESCOLAR", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Update()
        End Try
        ' Cleanup for the empty-result and exception paths, so the shared connection is never left
        ' open for the next database method.
        If sqlconection.State = ConnectionState.Open Then
            sqlconection.Close()
        End If
        If SqlData IsNot Nothing Then
            SqlData.Dispose()
            SqlData = Nothing
        End If

        If my_tabla IsNot Nothing Then
            my_tabla.Dispose()
            my_tabla = Nothing
        End If
        Sql = Nothing
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the workshop groups for a cycle and period, or Nothing when there are none or the
    ''' query fails. Only the failure case shows a message, so a caller cannot tell an empty list
    ''' from an error by the result alone.
    ''' </summary>
    Private Function Consulta_Talleres_BD(ByVal carrera As String, ByVal ciclo As String, ByVal periodo As String) As DataTable


        Dim mi_adaptador As SqlDataAdapter
        Dim mi_tabla As New DataTable

        'GRUPOS TALLERES VERTICAL
        If carrera = "001" Then
            ' Career 001 uses the vertical-workshop procedure, which takes only cycle and period.
            ' Every other career uses the per-career procedure, which also receives @carrera
            ' below.
            mi_adaptador = New SqlDataAdapter("Consulta_Grupos_TalleresxCicloxPeriodoxTallerVertical", sqlconexion)
        Else
            mi_adaptador = New SqlDataAdapter("Consulta_Grupos_TalleresxCicloxPeriodoxCarrera", sqlconexion)
        End If
        ' The parameters are sized to match the procedure: a 9-character cycle key such as
        ' 2023-2024 and a 2-character period such as S1.
        mi_adaptador.SelectCommand.CommandType = CommandType.StoredProcedure

        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@ciclo", SqlDbType.Char, 9))
        mi_adaptador.SelectCommand.Parameters("@ciclo").Value = ciclo
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@periodo", SqlDbType.Char, 2))
        mi_adaptador.SelectCommand.Parameters("@periodo").Value = periodo

        'GRUPOS TALLERES VERTICAL
        If carrera <> "001" Then
            ' @carrera is added only for the per-career procedure, because the vertical-workshop
            ' one is called without it.
            mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@carrera", SqlDbType.VarChar, 3))
            mi_adaptador.SelectCommand.Parameters("@carrera").Value = carrera
        End If

        Try
            ' Runs inside the Try, so an already-open connection or a procedure error becomes the
            ' generic group-query message and a Nothing result.
            sqlconexion.Open()

            mi_adaptador.Fill(mi_tabla)

            ' The success path closes the connection and disposes the adapter here, because it
            ' returns before the shared cleanup below.
            If mi_tabla IsNot Nothing AndAlso mi_tabla.Rows.Count > 0 Then
                sqlconexion.Close()

                If Not mi_adaptador Is Nothing Then
                    mi_adaptador.Dispose()
                    mi_adaptador = Nothing
                End If

                Return mi_tabla
            End If
        Catch exc As Exception
            MessageBox.Show("Ocurrió un error al consultar los grupos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Update()
        End Try

        If sqlconexion.State = ConnectionState.Open Then
            sqlconexion.Close()
        End If

        ' Reached on an empty result or an exception. The table is not disposed on this path.
        Return Nothing

    End Function

    ''' <summary>
    ''' Calls the enrollment procedure and turns the status code in the first cell of its first
    ''' result set into an EDO_CONSULTA_BD value: -1 gives YA_INSCRITA, -2 gives CUPO_LLENO, -3
    ''' gives ERRORR and 1 gives CORRECTO. Any other code, no rows or an exception also gives
    ''' ERRORR. cupo_activo is changed only when a second result set with a row comes back.
    ''' </summary>
    Private Function Inserta_Materia_Inscrita_BD(ByVal clave_unica As String, _
                                                 ByVal clave_grupo As String, _
                                                 ByVal clave_materia As String, _
                                                 ByVal clave_carrera As String, _
                                                 ByVal numero_oportunidad As Int16, _
                                                 ByVal ciclo As String, _
                                                 ByVal periodo As String, _
                                                 ByRef cupo_activo As CUPOS, _
                                                 ByVal rpe_profesor As String, _
                                                 ByVal nivel_materia As String, _
                                                 ByVal cadena_autoriza As String, _
                                                 ByVal tipo_modalidad As Int16, _
                                                 ByVal actualiza_inscrito As Int16, _
                                                 ByVal plan As Int16, _
                                                 ByVal carrera As String, _
                                                 ByVal generacion As Int16, _
                                                 ByVal usuario As String) As EDO_CONSULTA_BD

        Dim mi_dataset As New DataSet
        ' Fill is used instead of ExecuteNonQuery because the procedure reports its outcome as
        ' result sets, not as an affected-row count.
        Dim mi_adaptador As New SqlDataAdapter("Inserta_Materia_InscritaxClaveUnica5", sqlconexion)
        mi_adaptador.SelectCommand.CommandType = CommandType.StoredProcedure

        ' String arguments are bound to Decimal and SmallInt parameters, so SqlClient converts
        ' them when the command runs. A value that is not numeric fails inside Fill and ends in
        ' the generic exception message with ERRORR.
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_unica", SqlDbType.Decimal, 7))
        mi_adaptador.SelectCommand.Parameters("@clave_unica").Value = clave_unica
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_grupo", SqlDbType.VarChar, 3))
        mi_adaptador.SelectCommand.Parameters("@clave_grupo").Value = clave_grupo
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_materia", SqlDbType.Decimal, 5))
        mi_adaptador.SelectCommand.Parameters("@clave_materia").Value = clave_materia
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_ciclo_escolar", SqlDbType.Char, 9))
        mi_adaptador.SelectCommand.Parameters("@clave_ciclo_escolar").Value = ciclo
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@periodo", SqlDbType.Char, 2))
        mi_adaptador.SelectCommand.Parameters("@periodo").Value = periodo
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@num_oportunidad", SqlDbType.Int, 1))
        mi_adaptador.SelectCommand.Parameters("@num_oportunidad").Value = numero_oportunidad
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_carrera_materia", SqlDbType.VarChar, 3))
        mi_adaptador.SelectCommand.Parameters("@clave_carrera_materia").Value = clave_carrera
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@rpe_profesor", SqlDbType.Decimal, 5))
        mi_adaptador.SelectCommand.Parameters("@rpe_profesor").Value = rpe_profesor
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@nivel_materia", SqlDbType.SmallInt))
        mi_adaptador.SelectCommand.Parameters("@nivel_materia").Value = nivel_materia
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@cadena_autoriza", SqlDbType.VarChar, 230))
        mi_adaptador.SelectCommand.Parameters("@cadena_autoriza").Value = cadena_autoriza
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@tipo_modalidad", SqlDbType.Int, 2))
        mi_adaptador.SelectCommand.Parameters("@tipo_modalidad").Value = tipo_modalidad

        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@actualiza_inscrito", SqlDbType.Int, 1))
        mi_adaptador.SelectCommand.Parameters("@actualiza_inscrito").Value = actualiza_inscrito
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@plan", SqlDbType.Int, 4))
        mi_adaptador.SelectCommand.Parameters("@plan").Value = plan
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@carrera", SqlDbType.Char, 3))
        mi_adaptador.SelectCommand.Parameters("@carrera").Value = carrera
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@generacion", SqlDbType.Int, 4))
        mi_adaptador.SelectCommand.Parameters("@generacion").Value = generacion
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@usuario", SqlDbType.VarChar, 50))
        mi_adaptador.SelectCommand.Parameters("@usuario").Value = usuario

        Try
            sqlconexion.Open()

            ' Fill can produce several tables: Tables(0) holds the status code and Tables(1), when
            ' present, holds the quota flag.
            mi_adaptador.Fill(mi_dataset)

            ' With no result set or no status row, none of the branches below runs and the method
            ' falls through to ERRORR without a specific message.
            If mi_dataset IsNot Nothing AndAlso mi_dataset.Tables.Count > 0 AndAlso mi_dataset.Tables(0).Rows.Count > 0 Then
                sqlconexion.Close()

                If Not mi_adaptador Is Nothing Then
                    mi_adaptador.Dispose()
                    mi_adaptador = Nothing
                End If

                ' -1 means the student already had this subject enrolled. The user is told so, but
                ' the quota flag is still read so the caller can refresh its quota display.
                If CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = -1 Then
                    MessageBox.Show("NO se logró Inscribir la Materia. Ya la tenía Inscrita.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Update()

                    ' The quota flag maps True to CUPOS.TOTAL and False to CUPOS.INTERMEDIO.
                    ' Without a second table, cupo_activo keeps the value the caller passed in.
                    If mi_dataset.Tables.Count > 1 AndAlso mi_dataset.Tables(1).Rows.Count > 0 Then
                        If CBool(mi_dataset.Tables(1).Rows(0).Item(0)) Then
                            cupo_activo = CUPOS.TOTAL
                        Else
                            cupo_activo = CUPOS.INTERMEDIO
                        End If
                    End If

                    If mi_dataset IsNot Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If
                    Return EDO_CONSULTA_BD.YA_INSCRITA
                ElseIf CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = -2 Then
                    MessageBox.Show("NO se logró inscribir la Materia. El CUPO de la Materia está completo." & vbCrLf & _
                                    vbCrLf & "Favor de volver a intentar la inscripción en otro Grupo", _
                                    "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Update()
                    If mi_dataset.Tables.Count > 1 AndAlso mi_dataset.Tables(1).Rows.Count > 0 Then
                        If CBool(mi_dataset.Tables(1).Rows(0).Item(0)) Then
                            cupo_activo = CUPOS.TOTAL
                        Else
                            cupo_activo = CUPOS.INTERMEDIO
                        End If
                    End If

                    If mi_dataset IsNot Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If
                    Return EDO_CONSULTA_BD.CUPO_LLENO
                ElseIf CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = -3 Then
                    ' Unlike the other codes, -3 never reads the quota table, so cupo_activo is
                    ' left unchanged on this path.
                    MessageBox.Show("NO se logró Inscribir la Materia, ocurrió un error al intentarlo." & vbCrLf & _
                                    vbCrLf & "Favor de volver a intentar la inscripción", "ERROR", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)

                    Update()

                    If Not mi_dataset Is Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If

                    Return EDO_CONSULTA_BD.ERRORR
                ElseIf CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = 1 Then
                    If mi_dataset.Tables.Count > 1 AndAlso mi_dataset.Tables(1).Rows.Count > 0 Then
                        If CBool(mi_dataset.Tables(1).Rows(0).Item(0)) Then
                            cupo_activo = CUPOS.TOTAL
                        Else
                            cupo_activo = CUPOS.INTERMEDIO
                        End If

                    End If

                    If Not mi_dataset Is Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If

                    Return EDO_CONSULTA_BD.CORRECTO
                End If

            End If
        Catch exc As Exception
            MessageBox.Show("Ocurrió una excepción al inscribir la materia", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Update()
        End Try

        ' Shared fallback for exceptions, empty results and unknown status codes. It closes the
        ' connection if the failure happened after Open.
        If sqlconexion.State = ConnectionState.Open Then
            sqlconexion.Close()
        End If

        If Not mi_dataset Is Nothing Then
            mi_dataset.Dispose()
            mi_dataset = Nothing
        End If

        ' An unrecognized status code, such as 0, lands here as ERRORR without any message to the
        ' user.
        Return EDO_CONSULTA_BD.ERRORR

    End Function

    ''' <summary>
    ''' Moves an existing enrollment from the group, subject and professor given in the _ins
    ''' arguments to those given in the _new arguments, by calling the update procedure. Status
    ''' codes map as in Inserta_Materia_Inscrita_BD, except that -1 gives ERRORR here instead of
    ''' YA_INSCRITA. This procedure takes no attempt number, modality, authorization text or user.
    ''' </summary>
    Private Function Actualiza_Materia_Inscrita_BD(ByVal clave_unica As String, _
                                                   ByVal clave_grupo_new As String, _
                                                   ByVal clave_materia_new As String, _
                                                   ByVal clave_carrera As String, _
                                                   ByVal ciclo As String, _
                                                   ByVal periodo As String, _
                                                   ByRef cupo_activo As CUPOS, _
                                                   ByVal rpe_profesor_new As String, _
                                                   ByVal nivel_materia As String, _
                                                   ByVal clave_grupo_ins As String, _
                                                   ByVal clave_materia_ins As String, _
                                                   ByVal rpe_profesor_ins As String, _
                                                   ByVal plan As Int16, _
                                                   ByVal carrera As String, _
                                                   ByVal generacion As Int16) As EDO_CONSULTA_BD

        Dim mi_dataset As New DataSet
        Dim mi_adaptador As New SqlDataAdapter("Actualiza_Materia_InscritaxClaveUnica2", sqlconexion)

        mi_adaptador.SelectCommand.CommandType = CommandType.StoredProcedure

        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_unica", SqlDbType.Decimal, 7))
        mi_adaptador.SelectCommand.Parameters("@clave_unica").Value = clave_unica
        ' Each changed value is sent twice, the current enrolled one (_ins) and the new one
        ' (_new), so the procedure can find the existing enrollment row and rewrite it.
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_grupo_ins", SqlDbType.VarChar, 3))
        mi_adaptador.SelectCommand.Parameters("@clave_grupo_ins").Value = clave_grupo_ins
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_grupo_new", SqlDbType.VarChar, 3))
        mi_adaptador.SelectCommand.Parameters("@clave_grupo_new").Value = clave_grupo_new
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_materia_ins", SqlDbType.Decimal, 5))
        mi_adaptador.SelectCommand.Parameters("@clave_materia_ins").Value = clave_materia_ins
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_materia_new", SqlDbType.Decimal, 5))
        mi_adaptador.SelectCommand.Parameters("@clave_materia_new").Value = clave_materia_new
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_ciclo_escolar", SqlDbType.Char, 9))
        mi_adaptador.SelectCommand.Parameters("@clave_ciclo_escolar").Value = ciclo
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@periodo", SqlDbType.Char, 2))
        mi_adaptador.SelectCommand.Parameters("@periodo").Value = periodo
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@clave_carrera_materia", SqlDbType.VarChar, 3))
        mi_adaptador.SelectCommand.Parameters("@clave_carrera_materia").Value = clave_carrera
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@rpe_profesor_ins", SqlDbType.Decimal, 5))
        mi_adaptador.SelectCommand.Parameters("@rpe_profesor_ins").Value = rpe_profesor_ins
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@rpe_profesor_new", SqlDbType.Decimal, 5))
        mi_adaptador.SelectCommand.Parameters("@rpe_profesor_new").Value = rpe_profesor_new
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@nivel_materia", SqlDbType.SmallInt))
        mi_adaptador.SelectCommand.Parameters("@nivel_materia").Value = nivel_materia
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@carrera", SqlDbType.Char, 3))
        mi_adaptador.SelectCommand.Parameters("@carrera").Value = carrera
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@plan", SqlDbType.Int, 4))
        mi_adaptador.SelectCommand.Parameters("@plan").Value = plan
        mi_adaptador.SelectCommand.Parameters.Add(New SqlParameter("@generacion", SqlDbType.Int, 4))
        mi_adaptador.SelectCommand.Parameters("@generacion").Value = generacion

        Try
            sqlconexion.Open()

            ' Same result layout as for enrollment: the status code in the first cell of Tables(0)
            ' and an optional quota boolean in Tables(1).
            mi_adaptador.Fill(mi_dataset)

            If mi_dataset IsNot Nothing AndAlso mi_dataset.Tables.Count > 0 AndAlso mi_dataset.Tables(0).Rows.Count > 0 Then
                sqlconexion.Close()

                If Not mi_adaptador Is Nothing Then
                    mi_adaptador.Dispose()
                    mi_adaptador = Nothing
                End If


                ' Here -1 is reported as a generic failure and returns ERRORR, so callers that
                ' check for YA_INSCRITA will not see it from an update.
                If CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = -1 Then
                    MessageBox.Show("NO se logró Inscribir la Materia.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Update()
                    If mi_dataset.Tables.Count > 1 AndAlso mi_dataset.Tables(1).Rows.Count > 0 Then
                        If CBool(mi_dataset.Tables(1).Rows(0).Item(0)) Then
                            cupo_activo = CUPOS.TOTAL
                        Else
                            cupo_activo = CUPOS.INTERMEDIO
                        End If
                    End If

                    If mi_dataset IsNot Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If
                    Return EDO_CONSULTA_BD.ERRORR
                ElseIf CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = -2 Then
                    MessageBox.Show("NO se logró Inscribir la Materia. El CUPO de la Materia esta completo." & vbCrLf & _
                                    vbCrLf & "Favor de volver a intentar la inscripción en otro Grupo", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Update()
                    If mi_dataset.Tables.Count > 1 AndAlso mi_dataset.Tables(1).Rows.Count > 0 Then
                        If CBool(mi_dataset.Tables(1).Rows(0).Item(0)) Then
                            cupo_activo = CUPOS.TOTAL
                        Else
                            cupo_activo = CUPOS.INTERMEDIO
                        End If
                    End If

                    If mi_dataset IsNot Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If
                    ' A full group on the new choice gives CUPO_LLENO, so the caller can offer
                    ' another group, as the message suggests.
                    Return EDO_CONSULTA_BD.CUPO_LLENO
                ElseIf CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = -3 Then
                    MessageBox.Show("NO se logró Inscribir la Materia, ocurrió un error al intentarlo." & vbCrLf & vbCrLf & _
                                    "Favor de volver a intentar la inscripción", "ERROR", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)

                    Update()

                    If Not mi_dataset Is Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If

                    Return EDO_CONSULTA_BD.ERRORR
                ElseIf CInt(mi_dataset.Tables(0).Rows(0).Item(0)) = 1 Then

                    If mi_dataset.Tables.Count > 1 AndAlso mi_dataset.Tables(1).Rows.Count > 0 Then
                        If CBool(mi_dataset.Tables(1).Rows(0).Item(0)) Then
                            cupo_activo = CUPOS.TOTAL
                        Else
                            cupo_activo = CUPOS.INTERMEDIO
                        End If

                    End If

                    If Not mi_dataset Is Nothing Then
                        mi_dataset.Dispose()
                        mi_dataset = Nothing
                    End If

                    ' Success updates cupo_activo only when the quota table came back, just as in
                    ' the other branches.
                    Return EDO_CONSULTA_BD.CORRECTO

                End If

            End If
        Catch exc As Exception
            MessageBox.Show("Ocurrió una excepción al inscribir la materia", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Update()
        End Try

        If sqlconexion.State = ConnectionState.Open Then
            sqlconexion.Close()
        End If

        If Not mi_dataset Is Nothing Then
            mi_dataset.Dispose()
            mi_dataset = Nothing
        End If

        ' The fallback covers exceptions, empty results and unrecognized codes alike, all as
        ' ERRORR.
        Return EDO_CONSULTA_BD.ERRORR

    End Function

    ''' <summary>
    ''' Returns the attempt number the student would use for this subject: one more than the highest
    ''' numero_oportunidad among the kardex rows for the subject. It returns -1 as soon as one of
    ''' those rows has estado_materia "A", and 1 when the table is Nothing or has no row for the
    ''' subject.
    ''' </summary>
    Private Function Calcular_NumeroOportunidad_Inscripcion(ByVal clave_materia As String, ByVal DT_Kardex As DataTable) As Int16

        Dim numero_oportunidad As Int16 = 0

        If DT_Kardex IsNot Nothing Then
            For kardex As Int16 = 0 To DT_Kardex.Rows.Count - 1

                ' This is a late-bound comparison of the cell value with the string key, so the
                ' kardex column must hold values that compare equal to the subject key passed in.
                If DT_Kardex.Rows(kardex).Item("clave_materia") = clave_materia Then
                    If CStr(DT_Kardex.Rows(kardex).Item("estado_materia")) = "A" Then
                        ' An "A" row ends the scan at once, whatever attempt numbers appear in
                        ' other rows.
                        Return -1
                    End If

                    ' Keeps the largest attempt seen so far, so row order does not matter. Rows
                    ' with attempts 2, 1 and 3 leave numero_oportunidad at 3.
                    If numero_oportunidad < CShort(DT_Kardex.Rows(kardex).Item("numero_oportunidad")) Then
                        numero_oportunidad = CShort(DT_Kardex.Rows(kardex).Item("numero_oportunidad"))
                    End If
                End If


            Next
        End If

        ' For example, matching rows with attempts 1 and 2 and no "A" state give 3, while a
        ' subject never taken gives 0 + 1 = 1.
        Return numero_oportunidad + 1
    End Function

#End Region

End Class
