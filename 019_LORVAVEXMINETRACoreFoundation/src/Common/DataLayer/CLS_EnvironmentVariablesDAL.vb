Namespace Common.DataLayer
    ''' <summary>
    ''' Data side of the environment variables. CLS_EnvironmentVariablesBAL reads the variables it
    ''' needs from the project variables, so this class holds nothing of its own.
    ''' </summary>
    Public Class CLS_EnvironmentVariablesDAL
    End Class
End Namespace
