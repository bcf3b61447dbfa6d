Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Array
Imports System.Windows
Imports System.Windows.Forms
Imports System.DirectoryServices


Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

#Region "Declaración de Variables TALLER"


    Private num_grupos As Short = 0 'CONTIENE EL NUMERO DE GRUPOS DE TALLER DE COLEGIO
    Private bandera_existe_alumno As Boolean = False 'YA CARGO LOS DATOS DEL ALUMNO
#End Region
    Private borro As Boolean = False
    ''' <summary>
    ''' Mode tags stored in TIPO_APLICACION; Load compares against SIAA to decide whether the
    ''' date-based period check runs and whether the passed cycle and period become the current
    ''' ones.
    ''' </summary>
    Private Const SIAA As String = "SIAA"
    Private Const NORMAL As String = "NORMAL"

    ''' <summary>
    ''' Plain start with no caller values, so Load has to pass the period check before any data is
    ''' loaded.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        TIPO_APLICACION = NORMAL

    End Sub


    ''' <summary>
    ''' Start with values supplied by the caller; the SIAA tag makes Load skip the period check and
    ''' treat ciclo and periodo as the current cycle and period.
    ''' </summary>
    Public Sub New(ByVal cve_carrera As String, ByVal ciclo As String, ByVal periodo As String, ByVal cadena As String,
                   ByVal grado As Char, ByVal nivel1 As Short, ByVal usuario As String)
        InitializeComponent()
        clave_carrera = cve_carrera
        ciclo_inscripcion = ciclo
        periodo_inscripcion = periodo
        clave_grado = grado
        nivel = nivel1
        user = usuario
        'Establece la cadena de conexión
        My.Settings.ChangeConnectionString = cadena

        TIPO_APLICACION = SIAA
    End Sub

    ''' <summary>
    ''' Releases the student photo held in cell (0,0) of the nested table in column COL_DAT_ALU, row
    ''' 0, of panel_principal; nothing happens when no image is loaded.
    ''' </summary>
    Private Sub F_InscripcionTaller_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Elimina la imagen
        If (CType(CType(panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Image IsNot Nothing) Then
            ' Dispose first, then clear the reference so the box no longer points at the disposed
            ' image, then repaint the empty box.
            CType(CType(panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Image.Dispose()
            CType(CType(panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Image = Nothing
            CType(CType(panel_principal.GetControlFromPosition(COL_DAT_ALU, 0), TableLayoutPanel).GetControlFromPosition(0, 0), PictureBox).Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Stages run in order and each runs only if the previous one succeeded: user, career name,
    ''' connection, period, then inscription data and group panels.
    ''' </summary>
    Private Sub F_InscripcionTaller_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim usuario_actual As String = ""

        ' Starts from NO_HAY; it is replaced below only once the period check passes.
        modalidad_inscripcion = MODALIDAD.NO_HAY

        If (Validar_Usuario(usuario_actual) = True) Then

            pb_fondo.BackgroundImage = My.Resources.fondo
            pb_fondo.BackgroundImageLayout = ImageLayout.Stretch
            pb_fondo.Refresh()

            ' Enrolment always opens on level I, with area 0 and the intermediate quota until the
            ' dataset says otherwise.
            nivel_taller = NIVELES.I
            area = 0
            cupo_activo = CUPOS.INTERMEDIO

            'Obtiene el nombre de la carrera
            If (Regresa_Clave_carrera_Nombre(usuario_actual, clave_carrera, lab_nombre_carrera.Text) = False) Then
                MessageBox.Show("NO seleccionó la carrera, la Aplicación será cerrada", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()

            Else

                lab_nombre_carrera.Refresh()
                lab_nivel_taller.Text = RegresaNivelTallerArabigo(nivel_taller, clave_carrera)
                lab_nivel_taller.Refresh()
                lab_nivel_taller.Refresh()


                ' Career 001 names its levels plain workshops, so the label reads Taller at x 404;
                ' every other career shows Nivel de Taller at x 550.
                If (clave_carrera = "001") Then
                    Label1.Location = New Point(404, 106)
                    Label1.Text = "Taller"
                Else
                    Label1.Location = New Point(550, 106)
                    Label1.Text = "Nivel de Taller"
                End If

                'conexion bd se toma del archivo de configuración
                sqlconexion = New SqlClient.SqlConnection(My.Settings.Meztli)


                ' Defaults to True so the no-period message shows unless the check clears the
                ' flag; the flag is read only on the failure branch.
                Dim verifica_periodo As Boolean = True

                'verificación solo cuando la aplicación se inició sin parámetros
                If (TIPO_APLICACION <> SIAA AndAlso Calcular_Periodo_PreInscripcion_Valido(Today(), ciclo_inscripcion, periodo_inscripcion,
                                               ciclo_actual, periodo_actual, verifica_periodo)) OrElse TIPO_APLICACION = SIAA Then

                    ' In SIAA mode the caller's cycle and period also become the current ones,
                    ' since no date check supplied them.
                    If (TIPO_APLICACION = SIAA) Then
                        'recupera la carrera de la oferta seleccionadas
                        ciclo_actual = ciclo_inscripcion
                        periodo_actual = periodo_inscripcion
                    End If

                    'REGRESA todos los datos de la inscripción como el cupo actual y los grupos
                    DS_DatosInscripcion = Consulta_Datos_Inscripcion_BD(clave_carrera, ciclo_inscripcion, periodo_inscripcion, nivel_taller)

                    'CUPO ACTIVO   tb_menu_cupos
                    If (DS_DatosInscripcion IsNot Nothing) AndAlso (DS_DatosInscripcion.Tables(TABLAS_INSCRIP.CUPO_ACTIVO) IsNot Nothing AndAlso
                                                                    DS_DatosInscripcion.Tables(TABLAS_INSCRIP.CUPO_ACTIVO).Rows.Count > 0) Then

                        ' Only the first cell of the first row is read: True selects the total
                        ' quota, anything else the intermediate one; with no rows cupo_activo
                        ' keeps the INTERMEDIO set earlier.
                        Dim cupo_total As Boolean = CBool(DS_DatosInscripcion.Tables(TABLAS_INSCRIP.CUPO_ACTIVO).Rows(0)(0))
                        If (cupo_total = True) Then

                            cupo_activo = CUPOS.TOTAL
                        Else
                            cupo_activo = CUPOS.INTERMEDIO
                        End If

                    End If
                    ' The modality comes from table index 6, column id_tipo_modalidad of the first
                    ' row, converted to Short and cast to MODALIDAD.
                    If (DS_DatosInscripcion IsNot Nothing) AndAlso (DS_DatosInscripcion.Tables(6) IsNot Nothing AndAlso
                                                                    DS_DatosInscripcion.Tables(6).Rows.Count > 0) Then

                        ' MODALIDAD ACTUAL
                        modalidad_inscripcion = CType(CShort(DS_DatosInscripcion.Tables(6).Rows(0)("id_tipo_modalidad")), MODALIDAD)

                    Else
                        ' Without a modality row the enrolment runs in cut-line mode.
                        modalidad_inscripcion = MODALIDAD.LINEA_CORTE
                    End If

                    'Obtendrá los grupos abiertos por nivel
                    If (DS_DatosInscripcion IsNot Nothing) AndAlso (DS_DatosInscripcion.Tables(TABLAS_INSCRIP.GPOS_TALLER) IsNot Nothing AndAlso
                                                                    DS_DatosInscripcion.Tables(TABLAS_INSCRIP.GPOS_TALLER).Rows.Count > 0) Then

                        lista_gruposxnivel = Regresa_Lista_Grupos_TallerxNivel(nivel_taller, DS_DatosInscripcion.Tables(TABLAS_INSCRIP.GPOS_TALLER))

                        If (lista_gruposxnivel IsNot Nothing) AndAlso (lista_gruposxnivel.Count > 0) Then

                            'Carga los grupos a la vista
                            If (Not Ajustar_Numero_PanelesxGrupos_inicial(lista_gruposxnivel, True)) Then
                                Me.tb_clave_unica_tl.Select()
                                Me.tb_clave_unica_tl.Focus()
                                Exit Sub

                            End If


                        Else

                            ' Same career 001 wording rule as the label: Taller for 001, Nivel for
                            ' the rest, so the form stays open with no group panels.
                            If (clave_carrera = "001") Then
                                MessageBox.Show("NO Existen Grupos para el Taller: " + RegresaNivelTallerArabigo(nivel_taller, clave_carrera), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            Else

                                MessageBox.Show("NO Existen Grupos para el Nivel: " + RegresaNivelTallerArabigo(nivel_taller, clave_carrera), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            End If


                            Me.Update()
                        End If
                    Else
                        MessageBox.Show("NO Existen Grupos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Update()

                    End If

                Else

                    ' A False flag suppresses the message, but the form still closes.
                    If (verifica_periodo = True) Then
                        MessageBox.Show("NO es Periodo de Inscripciones, la Aplicación será cerrada", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.Update()
                    End If

                    Me.Close()

                End If

            End If

        Else
            MessageBox.Show("El USUARIO actual no tiene permiso para usar la Aplicación", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Update()

            Me.Close()

        End If

        ' Reached on every path except the early Exit Sub above, including paths that already
        ' called Me.Close.
        Me.tb_clave_unica_tl.Select()
        Me.tb_clave_unica_tl.Focus()

    End Sub
End Class
