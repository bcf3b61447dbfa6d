''' <summary>
''' Calcula, con el kárdex del alumno, la oportunidad con que se inscribe una materia.
''' </summary>
Public Class CCalcularNoOportunidad

    ''' <summary>
    ''' The constructor keeps only these four values; the ciclo, periodo, clave_tipo_evaluacion,
    ''' carrera and plan arguments are not stored.
    ''' </summary>
    Private clave_unica, clave_materia, cadena_conexion As String
    Private tipo_examen As Short

    Public Sub New(ByVal clave_unica As String, ByVal clave_materia As String, ByVal ciclo As String,
                   ByVal periodo As String, ByVal cadena_conexion As String, ByVal clave_tipo_evaluacion As Short,
                   ByVal carrera As String, ByVal plan As Short, ByVal tipo_examen As Short)
        Me.clave_unica = clave_unica
        Me.clave_materia = clave_materia
        Me.cadena_conexion = cadena_conexion
        Me.tipo_examen = tipo_examen
    End Sub

    ''' <summary>
    ''' no_oportunidad (y evaluaciones) = intentos de la materia + 1; no_oportunidad_examen =
    ''' intentos en exámenes del tipo dado; mensaje avisa si la materia ya está aprobada.
    ''' </summary>
    Public Sub Calcula_Oportunidad_Nueva(ByRef evaluaciones As String, ByRef no_oportunidad As Short,
                                         ByRef no_oportunidad_examen As Short, ByRef mensaje As String,
                                         ByVal generacion As String)
        Dim conexion As New SqlConnection(cadena_conexion)
        Dim comando As New SqlCommand("select estado_materia, clave_tipo_examen from kardex" &
                                      " where clave_unica = @clave_unica and clave_materia = @materia", conexion)
        ' CInt runs before the Try, so a non-numeric key throws here and the connection is never
        ' opened.
        comando.Parameters.AddWithValue("@clave_unica", CInt(clave_unica))
        comando.Parameters.AddWithValue("@materia", CInt(clave_materia))
        Dim intentos As Short = 0
        ' mensaje is not reset. It keeps the caller's value unless some row has estado_materia
        ' "A".
        no_oportunidad_examen = 0
        Try
            conexion.Open()
            Dim lector As SqlDataReader = comando.ExecuteReader()
            While lector.Read()
                intentos += 1S
                If CStr(lector("estado_materia")) = "A" Then
                    mensaje = "La materia ya está aprobada"
                End If
                ' Column 1 is clave_tipo_examen. The null test comes first, so a row with no exam
                ' type is counted as an attempt but not as an exam attempt.
                If Not lector.IsDBNull(1) AndAlso CShort(lector("clave_tipo_examen")) = tipo_examen Then
                    no_oportunidad_examen += 1S
                End If
            End While
            lector.Close()
        Finally
            conexion.Close()
        End Try
        ' Every matching row counts, approved or not; for example, three kardex rows give intentos
        ' 3, no_oportunidad 4 and evaluaciones "4".
        no_oportunidad = intentos + 1S
        evaluaciones = CStr(no_oportunidad)
    End Sub

End Class
