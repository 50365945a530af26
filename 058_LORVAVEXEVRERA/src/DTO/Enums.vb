Namespace DTO.Enums
    ''' <summary>Values shared by the programs' logs.</summary>
    Public NotInheritable Class Enums
        ''' <summary>How an entry of a company's import log ended.</summary>
        Public Enum BitacoraStatus
            SUCCESS = 0
            [ERROR] = 1
        End Enum
    End Class
End Namespace
