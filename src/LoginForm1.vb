Imports System.DirectoryServices

''' <summary>
''' Pide usuario y contraseña y los comprueba en el Directorio Activo.
''' </summary>
Public Class LoginForm1

    Dim autenticado As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' True solo cuando el directorio acepta el usuario y la contraseña capturados; False al
    ''' cancelar.
    ''' </summary>
    Public Function IsAuthenticated() As Boolean
        Me.ShowDialog()
        Return autenticado
    End Function

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        autenticado = False
        Try
            ' La cuenta se busca por su sAMAccountName y se liga con su nombre distinguido, que es
            ' lo que sigue a la última "/" de su ruta; RefreshCache hace la liga.
            Dim buscador As New DirectorySearcher(New DirectoryEntry())
            buscador.Filter = "sAMAccountName=" & UsernameTextBox.Text
            Dim cuenta As SearchResult = buscador.FindOne
            If cuenta IsNot Nothing AndAlso PasswordTextBox.Text <> "" Then
                Dim entrada As New DirectoryEntry(cuenta.Path, cuenta.Path.Substring(cuenta.Path.LastIndexOf("/") + 1), PasswordTextBox.Text)
                entrada.RefreshCache()
                autenticado = True
            End If
        Catch ex As Exception
            autenticado = False
        End Try
        If autenticado Then
            Me.Close()
        Else
            MessageBox.Show("Usuario o contraseña incorrectos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        autenticado = False
        Me.Close()
    End Sub
End Class
