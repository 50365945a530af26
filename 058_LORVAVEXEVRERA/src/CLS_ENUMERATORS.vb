Namespace Global.LORVAVEX
    ''' <summary>
    ''' Enumerations shared by the security and scheduling classes.
    ''' </summary>
    Public Class CLS_ENUMERATORS
        ''' <summary>
        ''' One step for each rule a password meets (digit, lower case, upper case, letters and
        ''' digits only, ten characters or more).
        ''' </summary>
        Public Enum eSecurityLevel
            NONE = 0
            Insecure = 1
            Low = 2
            Medium = 3
            High = 4
            VeryHigh = 5
        End Enum

        Public Enum ePeriodicidad
            DIARIO = 0
            Periodic_Execution_By_Days = 1
        End Enum
    End Class
End Namespace
