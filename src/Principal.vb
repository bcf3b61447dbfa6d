''' <summary>
''' Inicio del programa. Con los siete argumentos del SIAA (carrera, ciclo, periodo, cadena de
''' conexión, grado, nivel y usuario) usa el constructor con parámetros; sin ellos, el normal.
''' </summary>
Module Principal

    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        If args.Length = 7 Then
            Application.Run(New F_InscripcionTaller(args(0), args(1), args(2), args(3), CChar(args(4)), CShort(args(5)), args(6)))
        Else
            Application.Run(New F_InscripcionTaller())
        End If
    End Sub

End Module
