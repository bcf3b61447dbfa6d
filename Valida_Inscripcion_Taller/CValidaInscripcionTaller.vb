''' <summary>
''' Valida, por su propia conexión, que el alumno y el grupo permiten la inscripción.
''' </summary>
Public Class CValidaInscripcionTaller

    Private cadena_conexion As String

    Public Sub New(ByVal cadena_conexion As String)
        Me.cadena_conexion = cadena_conexion
    End Sub

    ''' <summary>
    ''' True cuando el alumno está activo en la carrera (y es del grado, si se da uno) y el grupo de
    ''' ese profesor con esa materia, o con una que se revalida por ella, se ofrece en el ciclo y
    ''' periodo. cupo recibe el tipo de cupo del nivel de ese grupo. Un rechazo dice por qué.
    ''' </summary>
    Public Function Valida_Inscripcion_Taller(ByVal clave_materia As String, ByVal clave_carrera As String,
                                              ByVal rpe_profesor As String, ByVal ciclo As String,
                                              ByVal periodo As String, ByVal clave_unica As String,
                                              ByVal plan As Short, ByRef cupo As CUPOS,
                                              ByVal mostrar_mensaje As Boolean, ByVal es_simulacion As Boolean,
                                              ByVal observaciones As String, ByVal grado As Char,
                                              ByVal nivel As Short) As Boolean
        Dim conexion As New SqlConnection(cadena_conexion)
        Dim alumno As New SqlCommand("select count(*) from Alumnoscarreras where clave_unica = @clave_unica" &
                                     " and clave_carrera = @carrera and Activo = 1" &
                                     " and (@grado = '' or clave_grado = @grado)", conexion)
        alumno.Parameters.AddWithValue("@clave_unica", CInt(clave_unica))
        alumno.Parameters.AddWithValue("@carrera", clave_carrera)
        alumno.Parameters.AddWithValue("@grado", If(grado = Nothing, "", CStr(grado)))

        Dim grupo As New SqlCommand("select g.nivel_materia, c.cupo_total_activo from grupos_taller g" &
                                    " left join CupoActivoxNivelxCarrera c on c.clave_carrera = g.clave_carrera" &
                                    " and c.nivel_materia = g.nivel_materia" &
                                    " where g.rpe_profesor = @rpe and g.clave_ciclo_escolar = @ciclo and g.periodo = @periodo" &
                                    " and (g.clave_materia = @materia or exists (select 1 from revalidaciones r" &
                                    " where r.clave_materia = g.clave_materia and r.clave_materia_revalidada = @materia))", conexion)
        grupo.Parameters.AddWithValue("@rpe", CInt(rpe_profesor))
        grupo.Parameters.AddWithValue("@ciclo", ciclo)
        grupo.Parameters.AddWithValue("@periodo", periodo)
        grupo.Parameters.AddWithValue("@materia", CInt(clave_materia))

        Dim mensaje As String = ""
        Try
            conexion.Open()
            If CInt(alumno.ExecuteScalar()) = 0 Then
                mensaje = "El alumno NO está activo en la carrera"
            Else
                Dim lector As SqlDataReader = grupo.ExecuteReader()
                If lector.Read() Then
                    If Not lector.IsDBNull(1) Then
                        cupo = If(CBool(lector(1)), CUPOS.TOTAL, CUPOS.INTERMEDIO)
                    End If
                Else
                    mensaje = "El grupo NO se ofrece en el ciclo " & ciclo & " " & periodo
                End If
                lector.Close()
            End If
        Catch ex As Exception
            mensaje = "Ocurrió un error al validar la inscripción"
        Finally
            conexion.Close()
        End Try

        If mensaje <> "" Then
            MessageBox.Show(mensaje, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

End Class
