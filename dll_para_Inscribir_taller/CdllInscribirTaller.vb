''' <summary>
''' Decide si el alumno puede inscribir la materia del grupo en el que se hizo click, con las
''' tablas que la forma ya consultó del alumno y de la inscripción.
''' </summary>
Public Class CdllInscribirTaller

    Private clave_materia As String
    Private cadena_conexion As String
    Private DT_Kardex As DataTable
    Private DT_Taller_Inscrito As DataTable
    Private DS_DatosInscripcion As DataSet
    Private carrera_alumno As String
    Private plan_alumno As String
    Private DT_Existe_En_Plan As DataTable
    Private DT_Mat_Autoriz_Reval As DataTable
    Private DT_Mat_Autoriz As DataTable

    Public Sub New(ByVal clave_unica As String, ByVal clave_materia As String, ByVal clave_carrera As String,
                   ByVal plan As Integer, ByVal generacion As Integer, ByVal nivel_materia As String,
                   ByVal cadena_conexion As String, ByVal DT_Kardex As DataTable, ByVal area As Short,
                   ByVal ciclo_actual As String, ByVal periodo_actual As String,
                   ByVal ciclo_inscripcion As String, ByVal periodo_inscripcion As String,
                   ByVal DT_Taller_Inscrito As DataTable, ByVal DS_DatosInscripcion As DataSet,
                   ByVal carrera_alumno As String, ByVal plan_alumno As String, ByVal DT_Existe_En_Plan As DataTable,
                   ByVal ciclo_kardex As String, ByVal periodo_kardex As String, ByVal DT_Pre_Inscritas As DataTable,
                   ByVal DT_Mat_Autoriz_Reval As DataTable, ByVal DT_Mat_Autoriz As DataTable,
                   ByVal tipo_ingreso As Integer, ByVal clave_tipo_materia As String)
        Me.clave_materia = clave_materia
        Me.cadena_conexion = cadena_conexion
        Me.DT_Kardex = DT_Kardex
        Me.DT_Taller_Inscrito = DT_Taller_Inscrito
        Me.DS_DatosInscripcion = DS_DatosInscripcion
        Me.carrera_alumno = carrera_alumno
        Me.plan_alumno = plan_alumno
        Me.DT_Existe_En_Plan = DT_Existe_En_Plan
        Me.DT_Mat_Autoriz_Reval = DT_Mat_Autoriz_Reval
        Me.DT_Mat_Autoriz = DT_Mat_Autoriz
    End Sub

    ''' <summary>
    ''' True: se inscribe el grupo. False: la forma lee las banderas. Ya tiene taller en el ciclo:
    ''' nombre_ctrl recibe el nombre de esa tarjeta, y mat_republicar (es la misma tarjeta) o
    ''' se_revalido (es otra) queda en True. Materia aprobada, o fuera del plan sin autorización ni
    ''' revalidación: False con las banderas como llegaron.
    ''' </summary>
    Public Function Valida_Materia_Inscribirla(ByRef clave_matxtrelacion As String, ByRef si_cumplerequisito As Boolean,
                                               ByRef se_revalido As Boolean, ByRef nombre_ctrl As String,
                                               ByVal nombre_ctrl_click As String, ByRef mat_republicar As Boolean,
                                               ByRef cadena_autoriza As String, ByVal panel As Control,
                                               ByRef tipo_modalidad As Short, ByRef es_muestralibre As Boolean,
                                               ByVal modalidad As Short, ByVal generacion As String) As Boolean

        If DT_Taller_Inscrito IsNot Nothing AndAlso DT_Taller_Inscrito.Rows.Count > 0 Then
            Dim inscrito As DataRow = DT_Taller_Inscrito.Rows(0)
            nombre_ctrl = CStr(inscrito("clave_materia")) & "_" & CStr(inscrito("clave_grupo")) & "_" &
                          CStr(inscrito("rpe_profesor")) & "_" & CStr(inscrito("nivel_materia"))
            If nombre_ctrl = nombre_ctrl_click Then
                mat_republicar = True
            Else
                se_revalido = True
            End If
            Return False
        End If

        If Esta_En_Tabla(DT_Kardex, clave_materia, "estado_materia", "A") Then
            Return False
        End If

        If Esta_En_Tabla(DT_Existe_En_Plan, clave_materia) Then
            cadena_autoriza = "MATERIA DEL PLAN " & plan_alumno
        ElseIf Esta_En_Tabla(DT_Mat_Autoriz, clave_materia) Then
            cadena_autoriza = "MATERIA AUTORIZADA AL ALUMNO"
        Else
            Dim relacion As String = Busca_Materia_Relacionada()
            If relacion = "" Then
                Return False
            End If
            clave_matxtrelacion = relacion
            cadena_autoriza = "INSCRITA POR REVALIDACION DE LA MATERIA " & relacion
        End If

        tipo_modalidad = modalidad
        Return True
    End Function

    Private Function Esta_En_Tabla(ByVal DT As DataTable, ByVal materia As String,
                                   Optional ByVal columna As String = "", Optional ByVal valor As String = "") As Boolean
        If DT Is Nothing Then Return False
        For Each renglon As DataRow In DT.Rows
            If CStr(renglon("clave_materia")) = materia AndAlso (columna = "" OrElse CStr(renglon(columna)) = valor) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' La materia que el alumno puede llevar en lugar de la del grupo: la autorizada por
    ''' revalidación, o la de la tabla de revalidaciones (tabla 1 de la inscripción) que está en
    ''' su plan. "" cuando no hay ninguna.
    ''' </summary>
    Private Function Busca_Materia_Relacionada() As String
        If DT_Mat_Autoriz_Reval IsNot Nothing Then
            For Each renglon As DataRow In DT_Mat_Autoriz_Reval.Rows
                If CStr(renglon("clave_materia")) = clave_materia Then
                    Return CStr(renglon("clave_materia_revalidada"))
                End If
            Next
        End If
        If DS_DatosInscripcion IsNot Nothing AndAlso DS_DatosInscripcion.Tables.Count > 1 Then
            For Each renglon As DataRow In DS_DatosInscripcion.Tables(1).Rows
                If CStr(renglon("clave_materia")) = clave_materia AndAlso
                   Esta_En_Plan(CStr(renglon("clave_materia_revalidada"))) Then
                    Return CStr(renglon("clave_materia_revalidada"))
                End If
            Next
        End If
        Return ""
    End Function

    Private Function Esta_En_Plan(ByVal materia As String) As Boolean
        Dim conexion As New SqlConnection(cadena_conexion)
        Dim comando As New SqlCommand("select count(*) from MateriasxPlanEstudio where clave_plan_estudios = @plan" &
                                      " and clave_carrera = @carrera and clave_materia = @materia", conexion)
        comando.Parameters.AddWithValue("@plan", CInt(plan_alumno))
        comando.Parameters.AddWithValue("@carrera", carrera_alumno)
        comando.Parameters.AddWithValue("@materia", CInt(materia))
        Try
            conexion.Open()
            Return CInt(comando.ExecuteScalar()) > 0
        Finally
            conexion.Close()
        End Try
    End Function

End Class
