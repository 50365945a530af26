' Resolves environment variable values for the business layer. The posting month and posting year
' variables are read as numeric project variables stored under Polizas/Polizas with the keys
' MesProceso and AnioProceso. Every other variable goes to the shared CLS_EnvironmentVariables
' lookup. Any failure is written to the console and rethrown with a method-name prefix. The file
' also holds credential holder classes whose username and password properties start with preset
' values.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace Common.BusinessLayer
Public Class CLS_EnvironmentVariablesBAL
    
    Dim environmentVariablesDAL As New CLS_EnvironmentVariablesDAL
    Public Const TemplateVersion As String = "1.0.0.0"
    Public Const BookName As String = "EnvironmentVariables"
    Public Property ConnectionString As String

    Public Function GetEnvironmentVariableValue(Variable As CLS_EnvironmentVariables.eVariable) As Object
        Try
            If (Variable = CLS_EnvironmentVariables.eVariable.MesPolizas Or Variable = CLS_EnvironmentVariables.eVariable.AnioPolizas) Then
                'Creating project variable object.
                Dim ProjectVariables As New CLS_ProjectVariableBAL

                'Retrieving data.
                Dim ProjectVariable As CLS_ProjectVariableInfo

                'Checking the variable.
                Select Case Variable
                    Case CLS_EnvironmentVariables.eVariable.MesPolizas

                        'Retrieving the variable.
                        ProjectVariable = ProjectVariables.GetProjectVariable("Polizas", "Polizas", "MesProceso")
                        ' A missing project variable yields Nothing rather than an error, so
                        ' callers must handle a null result.
                        If (ProjectVariable IsNot Nothing) Then
                            Return ProjectVariable.NumeroValue
                        Else
                            Return Nothing
                        End If

                    Case CLS_EnvironmentVariables.eVariable.AnioPolizas

                        'Retrieving the variable.
                        ProjectVariable = ProjectVariables.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
                        If (ProjectVariable IsNot Nothing) Then
                            Return ProjectVariable.NumeroValue
                        Else
                            Return Nothing
                        End If
                    Case Else
                        Return Nothing
                End Select
            Else
                Return CLS_EnvironmentVariables.GetEnvironmentVariableValue(Variable)
            End If
        Catch Ex As Exception
            ' The rethrown exception is a plain Exception carrying this prefix plus the original
            ' message. The original exception is not attached, so its type and stack are not
            ' passed on.
            Dim ErrorMessage As String = String.Format("CLS_EnvironmentVariable.GetEnvironmentVariableValue: {0}", Ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function
End Class

<System.Reflection.Obfuscation(Feature:="apply to member * when method or constructor: virtualization", Exclude:=False)>
Friend Class Authorization

    Public Class StatisticalServiceCredentials
        Public Property Username As String = "statistics@service.example"
        Public Property Password As String = "<statistical-service-password>"
    End Class

    Public Class MinetraCorpServiceCredential
        ''' <summary>
        ''' Auto-property initializers run in the constructor, so Encrypt is called again for each
        ''' new instance. These two properties hold encrypted text, unlike the plain defaults above.
        ''' </summary>
        Public Property Username As String = PROCNASA.Components.CLS_AES.Encrypt("<corp-service-user>")
        Public Property Password As String = PROCNASA.Components.CLS_AES.Encrypt("<corp-service-password>")
    End Class

End Class

End Namespace
