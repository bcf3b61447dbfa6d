Namespace DTO.estructuras_apoyo

    ''' <summary>
    ''' Niveles de taller. I a X son los niveles 1 a 10; INTERDISCIPLINARIO es otro nombre de INTER.
    ''' </summary>
    Public Enum NIVELES
        NINGUNO = 0
        I = 1
        II = 2
        III = 3
        IV = 4
        V = 5
        VI = 6
        VII = 7
        VIII = 8
        IX = 9
        X = 10
        INTER = 11
        INTERDISCIPLINARIO = 11
        SOLO_TALLER_X = 12
    End Enum

    ''' <summary>
    ''' Tipo de cupo de los grupos; NINGUNO cuando no se eligió ninguno.
    ''' </summary>
    Public Enum CUPOS
        NINGUNO = 0
        INTERMEDIO = 1
        TOTAL = 2
    End Enum

End Namespace
