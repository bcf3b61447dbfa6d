Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Reemplaza, solo en memoria, el valor de la cadena de conexión Meztli.
        ''' </summary>
        Public WriteOnly Property ChangeConnectionString() As String
            Set(ByVal value As String)
                Me("Meztli") = value
            End Set
        End Property
    End Class
End Namespace
