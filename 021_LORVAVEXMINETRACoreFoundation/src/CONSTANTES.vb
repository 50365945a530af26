''' <summary>
''' How the book datasets run stored procedures (the first commit lacks this class; written from its caller).
''' </summary>
Public NotInheritable Class CONSTANTES
    Public NotInheritable Class ConstanteProceduresNames
        Public Const ExecProceduresStored As String = "EXEC"
    End Class
End Class
