''' <summary>
''' Shows a modal picker for either a vertical workshop or a level, depending on a career code, and
''' returns the choice as a NIVELES value. Inicia_Dlg_Niveles stores the code and opens the dialog.
''' Load fills the combo box for that code and preselects the first entry, which triggers the
''' index-to-NIVELES mapping. The fields nivel and valida carry the result back to
''' Inicia_Dlg_Niveles once the dialog closes.
''' </summary>
Public Class F_Nivel

    ''' <summary>
    ''' Result of the index mapping; NINGUNO means nothing has been mapped yet, which the Aceptar
    ''' handler checks before mapping on its own.
    ''' </summary>
    Dim nivel As NIVELES = NIVELES.NINGUNO
    ''' <summary>
    ''' Set only by the Aceptar button, so closing the window any other way makes Inicia_Dlg_Niveles
    ''' return NINGUNO.
    ''' </summary>
    Dim valida As Boolean = False
    Private Sub F_Nivel_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    ''' <summary>
    ''' "001" picks the workshop list and its mapping; any other code gives the level list.
    ''' </summary>
    Dim carrera As String = "002"
    Private Sub F_Nivel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Agregar_Datos_Combobox(cb_niveles, carrera)
    End Sub

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' carrera must be set before ShowDialog because Load reads it to fill the list; ShowDialog
    ''' blocks until the form closes, and only then is the caller's panel refreshed.
    ''' </summary>
    Public Function Inicia_Dlg_Niveles(ByVal flt As TableLayoutPanel, ByVal carrera1 As String) As NIVELES
        carrera = carrera1
        Me.ShowDialog()
        flt.Update()
        If valida = True Then
            Return nivel
        End If
        Return NIVELES.NINGUNO
    End Function

    Private Sub cb_niveles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_niveles.SelectedIndexChanged

        ' For "001", indices 0 to 8 become values 1 to 9 through the integer-to-enum conversion,
        ' and the last three entries map to named members; for example "INTERDISCIPLINARIO" at
        ' index 10 gives INTER.
        If carrera = "001" Then
            If cb_niveles.SelectedIndex = 9 Then
                nivel = NIVELES.X
            ElseIf cb_niveles.SelectedIndex = 10 Then
                nivel = NIVELES.INTER
            ElseIf cb_niveles.SelectedIndex = 11 Then
                nivel = NIVELES.SOLO_TALLER_X
            Else
                nivel = cb_niveles.SelectedIndex + 1
            End If
        Else
            ' In the level list index 8 is "Nivel 10" and becomes X, while for example "Nivel 3"
            ' at index 2 gives 3.
            If cb_niveles.SelectedIndex = 8 Then
                nivel = NIVELES.X
            Else
                If cb_niveles.SelectedIndex <> 8 Then
                    nivel = cb_niveles.SelectedIndex + 1
                End If
            End If
        End If

    End Sub

    Private Sub b_aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_aceptar.Click

        ' Repeats the selection handler's mapping only while nivel is still NINGUNO; with no
        ' selected item the form stays open and shows a prompt worded for the list type.
        If nivel = NIVELES.NINGUNO Then
            If cb_niveles.SelectedItem IsNot Nothing Then
                If carrera = "001" Then
                    If cb_niveles.SelectedIndex = 9 Then
                        nivel = NIVELES.X
                    ElseIf cb_niveles.SelectedIndex = 10 Then
                        nivel = NIVELES.INTER
                    ElseIf cb_niveles.SelectedIndex = 11 Then
                        nivel = NIVELES.SOLO_TALLER_X
                    Else
                        nivel = cb_niveles.SelectedIndex + 1
                    End If
                Else
                    If cb_niveles.SelectedIndex = 8 Then
                        nivel = NIVELES.X
                    Else
                        If cb_niveles.SelectedIndex <> 8 Then
                            nivel = cb_niveles.SelectedIndex + 1
                        End If
                    End If
                End If
                valida = True
                Me.Close()
            Else
                If carrera = "001" Then
                    MessageBox.Show("Selecciona un Taller Vertical", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Selecciona un Nivel", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Else
            valida = True
            Me.Close()
        End If

    End Sub

    Private Sub Agregar_Datos_Combobox(ByRef combo_box As ComboBox, ByVal carrera As String)
        If carrera = "001" Then 'Vertical
            combo_box.Items.Add("Taller 1 - FRANCISCO MARROQUÍN (CONFRONTA)")
            combo_box.Items.Add("Taller 2 - LABORATORIO DE ARQUITECTURA")
            combo_box.Items.Add("Taller 3 - T_TRES")
            combo_box.Items.Add("Taller 4 - T_CUATRO")
            combo_box.Items.Add("Taller 5 - SIGLO XXI")
            combo_box.Items.Add("Taller 6 - HÁBITAT SUSTENTABLE")
            combo_box.Items.Add("Taller 7 - ESPACIO_NOMBRE_CONTEXTO")
            combo_box.Items.Add("Taller 8 - ERNESTINA DE LA MAZA (ICONOCLASTA)")
            combo_box.Items.Add("Taller 9 - HÁBITAT NATURA")
            combo_box.Items.Add("Taller 10 - LUIS BARRAGÁN")
            combo_box.Items.Add("INTERDISCIPLINARIO")
            combo_box.Items.Add("SOLO TALLERES Nivel X")


            lab_nombre.Text = "SELECCIONA EL TALLER"
            Me.Text = "Talleres"
            Me.Text = "Cambio de Talleres"
            combo_box.Size = New Size(349, 24)
            combo_box.Location = New Point(34, 66)
        Else
            combo_box.Items.Add("Nivel 1")
            combo_box.Items.Add("Nivel 2")
            combo_box.Items.Add("Nivel 3")
            combo_box.Items.Add("Nivel 4")
            combo_box.Items.Add("Nivel 5")
            combo_box.Items.Add("Nivel 6")
            combo_box.Items.Add("Nivel 7")
            combo_box.Items.Add("Nivel 8")
            combo_box.Items.Add("Nivel 10")

            lab_nombre.Text = "SELECCIONA EL NIVEL"
            Me.Text = "Cambio de Niveles"
            combo_box.Size = New Size(84, 24)
            combo_box.Location = New Point(166, 66)
        End If
        ' Setting the index raises SelectedIndexChanged, so nivel already holds the first entry's
        ' value, 1, before the user acts.
        combo_box.SelectedIndex = 0
        Me.lab_nombre.Refresh()
        combo_box.Refresh()
    End Sub
End Class
