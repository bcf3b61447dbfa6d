''' <summary>
''' Selección de la carrera cuando la cuenta no es de un coordinador.
''' </summary>
Public Class F_Carreras

    Dim valida As Boolean = False

    Private ReadOnly claves() As String = {"001", "002", "003", "004", "020", "021"}
    Private ReadOnly nombres() As String = {"ARQUITECTURA", "DISEÑO GRÁFICO", "DISEÑO INDUSTRIAL",
                                            "EDIFICACIÓN Y ADMINISTRACIÓN DE OBRAS", "DISEÑO URBANO Y DEL PAISAJE",
                                            "CONSERVACIÓN Y RESTAURACIÓN DE BIENES CULTURALES MUEBLES"}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub F_Carreras_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For i As Integer = 0 To claves.Length - 1
            cb_carreras.Items.Add(claves(i) & " - " & nombres(i))
        Next
        cb_carreras.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Muestra la forma; con Aceptar llena clave y nombre y regresa True. Cerrarla de otro modo
    ''' regresa False.
    ''' </summary>
    Public Function Inicia_Dlg_Carreras(ByVal flt As TableLayoutPanel, ByRef clave As String, ByRef nombre As String) As Boolean
        Me.ShowDialog()
        flt.Update()
        If valida = True Then
            clave = claves(cb_carreras.SelectedIndex)
            nombre = nombres(cb_carreras.SelectedIndex)
            Return True
        End If
        Return False
    End Function

    Private Sub b_aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_aceptar.Click
        valida = True
        Me.Close()
    End Sub
End Class
