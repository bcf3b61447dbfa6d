''' <summary>
''' Inicio del programa. Con los siete argumentos del SIAA (carrera, ciclo, periodo, cadena de
''' conexión, grado, nivel y usuario) usa el constructor con parámetros; sin ellos, el normal.
''' </summary>
Public Module Principal

    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(Forma_Inicial(args))
    End Sub

    Public Function Forma_Inicial(ByVal args() As String) As F_InscripcionTaller
        If args.Length = 7 Then
            Return New F_InscripcionTaller(args(0), args(1), args(2), args(3), CChar(args(4)), CShort(args(5)), args(6))
        End If
        Return New F_InscripcionTaller()
    End Function

End Module
