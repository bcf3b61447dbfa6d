Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Ayuda de las pruebas: llama miembros privados de las formas y contesta los diálogos y
''' mensajes que la forma abre mientras corre.
''' </summary>
Public Module Ayuda

    Public Const CONEXION As String = "Data Source=127.0.0.1,1433;Initial Catalog=Meztli;User ID=inscripciones;Password=inscripciones"
    Public ReadOnly SIAA() As String = {"002", "2026-2027", "S2", CONEXION, "L", "1", "coordgraficos"}

    ''' <summary>Textos de los mensajes cerrados desde el último Contesta.</summary>
    Public Mensajes As New List(Of String)
    Private respuestas As New Queue(Of Action(Of Form))
    Private WithEvents reloj As New Timer With {.Interval = 100}

    ''' <summary>Cada diálogo que se abra recibe, en orden, una de estas respuestas; los mensajes se cierran solos.</summary>
    Public Sub Contesta(ParamArray acciones() As Action(Of Form))
        Mensajes.Clear()
        respuestas = New Queue(Of Action(Of Form))(acciones)
        reloj.Start()
    End Sub

    Private Sub reloj_Tick(sender As Object, e As EventArgs) Handles reloj.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse f.Modal = False Then Continue For
            Dim texto As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If texto IsNot Nothing Then
                Mensajes.Add(CStr(texto.GetValue(f)))
                f.DialogResult = DialogResult.OK
            ElseIf respuestas.Count > 0 Then
                respuestas.Dequeue()(f)
            Else
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>Respuesta que elige la posición dada de la lista del diálogo y oprime Aceptar.</summary>
    Public Function Elige(ByVal posicion As Integer) As Action(Of Form)
        Return Sub(f)
                   CType(f.Controls.OfType(Of ComboBox).First(), ComboBox).SelectedIndex = posicion
                   f.Controls.OfType(Of Button).First().PerformClick()
               End Sub
    End Function

    ''' <summary>Llama un método privado; los argumentos ByRef vuelven en args.</summary>
    Public Function Llama(ByVal objeto As Object, ByVal metodo As String, ParamArray args() As Object) As Object
        Return objeto.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(objeto, args)
    End Function

    Public Function Campo(ByVal objeto As Object, ByVal nombre As String) As Object
        Return objeto.GetType().GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objeto)
    End Function

    ''' <summary>Crea la forma como Sub Main y la muestra (corre Load), contestando con las acciones dadas.</summary>
    Public Function Abre(ByVal args() As String, ParamArray acciones() As Action(Of Form)) As F_InscripcionTaller
        Contesta(acciones)
        Dim forma As F_InscripcionTaller = Principal.Forma_Inicial(args)
        forma.Show()
        Application.DoEvents()
        Return forma
    End Function

    ''' <summary>La lista de alumnos de la tarjeta del grupo, o Nothing si no hay tarjeta.</summary>
    Public Function Lista(ByVal forma As Form, ByVal nombre As String) As ListView
        Return forma.Controls.Find(nombre, True).OfType(Of ListView).FirstOrDefault()
    End Function

    Public Function Alumnos(ByVal lista As ListView) As List(Of String)
        Return lista.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList()
    End Function

    ''' <summary>Captura la clave única y oprime ENTER, como el coordinador.</summary>
    Public Sub Busca(ByVal forma As F_InscripcionTaller, ByVal clave As String)
        Dim caja As TextBox = forma.Controls.Find("tb_clave_unica_tl", True).OfType(Of TextBox).First()
        caja.Text = clave
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(caja, {New KeyPressEventArgs(ChrW(Keys.Enter))})
    End Sub

    ''' <summary>Hace click sobre la lista del grupo, como el coordinador.</summary>
    Public Sub Click(ByVal forma As Form, ByVal grupo As String)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Lista(forma, grupo), {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    ''' <summary>Opción de menú de la forma, por su nombre.</summary>
    Public Function Menu(ByVal forma As Form, ByVal nombre As String) As ToolStripMenuItem
        Return forma.GetType().GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(forma)
    End Function

    Public Function Texto(ByVal forma As Form, ByVal control As String) As String
        Return forma.Controls.Find(control, True).First().Text
    End Function

    ''' <summary>Corre en el sustituto de SQL Server una instrucción con sus parámetros (@p0, @p1...).</summary>
    Public Function Consulta(ByVal sql As String, ParamArray valores() As Object) As DataTable
        Dim dt As New DataTable
        Using da As New SqlClient.SqlDataAdapter(sql, CONEXION)
            For i As Integer = 0 To valores.Length - 1
                da.SelectCommand.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            da.Fill(dt)
        End Using
        Return dt
    End Function

End Module
