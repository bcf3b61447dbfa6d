' Declares the designer half of a Windows Forms form: the controls it shows, the disposal of its
' component container, and form-level fields and constants that other members of the class can
' share. None of the fields has an initializer. Object fields start as Nothing and numeric fields
' start at zero until they are assigned. The two message constants are built entirely at compile
' time.
Imports System.Data.SqlClient


Imports dll_para_Inscribir_taller.DAO.clases_negocios.Catalogos
Imports dll_para_Inscribir_taller.DAO.clases_negocios.Seguridad

Imports dll_para_Inscribir_taller.DAO.clases_negocios.Inscripcion_talleres
Imports dll_para_Inscribir_taller.DAO.clases_negocios.Operacion
Imports dll_para_Inscribir_taller.DTO.estructuras_apoyo

Imports Valida_Inscripcion_Taller
Imports Valida_Inscripcion_Taller.tipo_ingreso
Imports Valida_Inscripcion_Taller.Nombres_tabla_filtros
Imports Valida_Inscripcion_Taller.calcular_ciclo
Imports Valida_Inscripcion_Taller.Validacion_completa

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures the base Dispose still runs even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose, when disposing is True, and
            ' only if the designer actually created it; otherwise components stays Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call releases the form's own resources, so it must always run, whatever
            ' happened above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these controls with Handles clauses, and Friend makes
    ''' the controls reachable from anywhere in the same assembly.
    ''' </summary>
    Friend WithEvents panel_principal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lab_nombre0 As System.Windows.Forms.Label
    Friend WithEvents lv_grupo0 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lab_nombre_carrera As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CambiarNivelDeInscripciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CambiarTipoDeCupoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lab_nivel_taller As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pb_alumno As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tb_clave_unica_tl As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lab_generacion As System.Windows.Forms.Label
    Friend WithEvents lab_plan_estudios As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents pb_fondo As System.Windows.Forms.PictureBox
    Friend WithEvents lab_esperar As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lab_carrera As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ActualizarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CerrarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

#Region "Variables a nivel de formulario"

    ''' <summary>
    ''' Dim at class level declares Private fields, so these are visible only inside this form
    ''' class.
    ''' </summary>
    Dim DS_Inscritos As DataSet
    Dim DS_DatosInscripcion, DS_Alumno As DataSet
    Dim nivel_taller As NIVELES
    Dim ciclo_actual, periodo_actual As String
    ''' <summary>
    ''' Short fields default to 0, so a read before assignment yields zero rather than an error.
    ''' </summary>
    Dim plan, tipo_materia, area As Short
    Dim cupo_activo As CUPOS
    Dim sqlconexion As SqlConnection
    ''' <summary>
    ''' The list is declared but never created with New here, so calling Add before it is
    ''' instantiated throws a NullReferenceException.
    ''' </summary>
    Dim lista_listview As List(Of ListView)
    Dim lista_gruposxnivel As List(Of GRUPOS)
    ''' <summary>
    ''' String fields default to Nothing, not to an empty string, so length checks or method calls
    ''' on them before assignment fail.
    ''' </summary>
    Dim clave_unica, clave_materia, clave_grupo, ciclo_inscripcion, periodo_inscripcion As String
    Dim obj_ciclo_mas_1 As MESES_CICLO_MAS_1
    Dim obj_ciclo_actual As MESES_CICLO_ACTUAL
    Dim list_materias As ArrayList
    Dim tipo_modalidad As Short
    Dim clave_carrera, TIPO_APLICACION As String
    ''' <summary>
    ''' Inside the class, an unqualified tipo_ingreso refers to this Integer field, which takes
    ''' precedence over the imported name of the same spelling.
    ''' </summary>
    Dim tipo_ingreso As Integer
    Dim modalidad_inscripcion As MODALIDAD

#End Region

#Region "CONSTANTES"

    ''' <summary>
    ''' The message is preceded by twelve vbNewLine breaks, six on each source line, so in a
    ''' multiline control the text appears below twelve blank lines.
    ''' </summary>
    CONST VALIDANDO As String = vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine &
         vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & "VALIDANDO INSCRIPCION, ESPERE . . ."
    ''' <summary>
    ''' The same twelve-break prefix as VALIDANDO keeps both messages at the same vertical position.
    ''' </summary>
    CONST ACTUALIZANDO As String = vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine &
         vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & "ACTUALIZANDO GRUPOS, ESPERE . . ."

    ''' <summary>
    ''' The two Short constants hold 1 and 0 and cannot be reassigned at run time.
    ''' </summary>
    CONST COL_INI_PANEL As Short = 1
    CONST COL_DAT_ALU As Short = 0


#End Region

#Region "MODULARES"
    ''' <summary>
    ''' A Char field defaults to Chr(0), nivel starts at 0, and user starts as Nothing until
    ''' assigned.
    ''' </summary>
    Dim clave_grado As Char
    Dim nivel As Short
    Dim user As String

#End Region


End Class
