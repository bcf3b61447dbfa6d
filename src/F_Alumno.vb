Imports System.Data.SqlClient

''' <summary>
''' Consulta los datos del alumno que la inscripción necesita; no se muestra, quien la crea la
''' desecha en cuanto llena el DataSet.
''' </summary>
Public Class F_Alumno
    Inherits System.Windows.Forms.Form

    Dim clave_materia, ciclo, periodo, clave_carrera As String
    ''' <summary>
    ''' The caller supplies this connection. It must be closed on entry because Inicia_Dlg_Alumno
    ''' opens it, and it is closed again before the method returns.
    ''' </summary>
    Dim sqlconexion As SqlConnection

    Public Sub New(ByVal clave_materia As String, ByVal clave_grupo As String, ByVal ciclo As String, ByVal periodo As String,
                   ByVal clave_carrera As String, ByVal sqlconexion As SqlConnection, ByVal clave_unica As String, ByVal generacion As String)
        Me.clave_materia = clave_materia
        Me.ciclo = ciclo
        Me.periodo = periodo
        Me.clave_carrera = clave_carrera
        Me.sqlconexion = sqlconexion
    End Sub

    ''' <summary>
    ''' Llena ds con las tablas del alumno en el orden de TABLAS_ALUMN: DATOS, PLAN, TALLER_INSCRITO,
    ''' KARDEX, EXISTE_EN_PLAN, PRE_INSC, MAT_AUTORIZ_REVAL y MAT_AUTORIZ.
    ''' </summary>
    Public Sub Inicia_Dlg_Alumno(ByVal clave_unica As String, ByRef ds As DataSet)
        ' This is the shared filter limiting the first two queries to the student's active row in
        ' the career.
        Const ALUMNO_ACTIVO As String = " from alumnos as a inner join Alumnoscarreras as c on a.clave_unica = c.clave_unica" &
            " inner join carreras as ca on ca.clave_carrera = c.clave_carrera" &
            " where a.clave_unica = @clave_unica and c.clave_carrera = @carrera and c.Activo = 1"
        ' This selects the student's enrollments in the cycle and term. The third query narrows it
        ' to groups that exist in grupos_taller; the sixth uses it unfiltered.
        Const INSCRITAS As String = "select i.clave_materia, i.clave_grupo, i.rpe_profesor, i.nivel_materia from inscripciones as i" &
            " where i.clave_unica = @clave_unica and i.clave_ciclo_escolar = @ciclo and i.periodo = @periodo"
        ' A query's position here is its table's index in ds, so kardex, the fourth, is
        ' ds.Tables(3). Reordering shifts every index callers read.
        Dim consultas() As String = {
            "select a.apellido_paterno + ' ' + a.apellido_materno + ' ' + a.nombre as nombre, c.generacion," &
                " c.clave_plan_estudios, ca.nombre as carrera, a.fotografia, c.clave_carrera, c.tipo_ingreso" & ALUMNO_ACTIVO,
            "select c.clave_plan_estudios" & ALUMNO_ACTIVO,
            INSCRITAS & " and exists (select 1 from grupos_taller as g where g.clave_materia = i.clave_materia" &
                " and g.clave_grupo = i.clave_grupo and g.clave_ciclo_escolar = i.clave_ciclo_escolar and g.periodo = i.periodo)",
            "select clave_materia, estado_materia, numero_oportunidad from kardex where clave_unica = @clave_unica",
            "select m.clave_materia, m.clave_tipo from MateriasxPlanEstudio as m inner join Alumnoscarreras as c" &
                " on c.clave_plan_estudios = m.clave_plan_estudios and c.clave_carrera = m.clave_carrera" &
                " where c.clave_unica = @clave_unica and c.clave_carrera = @carrera and c.Activo = 1 and m.clave_materia = @materia",
            INSCRITAS,
            "select clave_materia, clave_materia_revalidada from materias_autorizadas" &
                " where clave_unica = @clave_unica and clave_materia_revalidada is not null",
            "select clave_materia from materias_autorizadas where clave_unica = @clave_unica and clave_materia_revalidada is null"}

        ' A new DataSet replaces whatever the caller passed in.
        ds = New DataSet
        Try
            sqlconexion.Open()
            For Each consulta As String In consultas
                Dim da As New SqlDataAdapter(consulta, sqlconexion)
                ' Every command receives all five parameters whether or not its text uses them.
                da.SelectCommand.Parameters.AddWithValue("@clave_unica", clave_unica)
                da.SelectCommand.Parameters.AddWithValue("@carrera", clave_carrera)
                da.SelectCommand.Parameters.AddWithValue("@ciclo", ciclo)
                da.SelectCommand.Parameters.AddWithValue("@periodo", periodo)
                da.SelectCommand.Parameters.AddWithValue("@materia", clave_materia)
                Dim dt As New DataTable
                ' Fill finds the connection already open and leaves it open, so all eight queries
                ' run on a single Open.
                da.Fill(dt)
                ds.Tables.Add(dt)
                da.Dispose()
            Next
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al consultar los datos del alumno", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On any failure, tables already filled are discarded with the DataSet, so the caller
            ' must check ds for Nothing.
            ds = Nothing
        End Try
        ' There is no Finally, so this check closes the connection on both the success and the
        ' error path.
        If sqlconexion.State = ConnectionState.Open Then
            sqlconexion.Close()
        End If
    End Sub

End Class
