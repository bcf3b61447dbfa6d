''' <summary>
''' Selección del tipo de cupo: intermedio o total.
''' </summary>
Public Class F_Cupo

    Dim valida As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub F_Cupo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cb_cupos.Items.Add("CUPO INTERMEDIO")
        cb_cupos.Items.Add("CUPO TOTAL")
        cb_cupos.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Muestra la forma y regresa el cupo elegido; cerrada sin Aceptar regresa CUPOS.NINGUNO.
    ''' </summary>
    Public Function Inicia_Dlg_Cupos(ByVal flt As TableLayoutPanel) As CUPOS
        Me.ShowDialog()
        flt.Update()
        If valida = True Then
            If cb_cupos.SelectedIndex = 1 Then
                Return CUPOS.TOTAL
            End If
            Return CUPOS.INTERMEDIO
        End If
        Return CUPOS.NINGUNO
    End Function

    Private Sub b_aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_aceptar.Click
        valida = True
        Me.Close()
    End Sub
End Class
