' Resolves environment-variable values by their enum member. MesProceso and AnioProceso are read
' as numeric project variables named under "Polizas"/"Polizas"; every other member is handed to
' the shared CLS_EnvironmentVariables.GetEnvironmentVariableValue. Any failure is written to the
' console and rethrown as a new exception whose message starts with the method name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace Common.BusinessLayer
Public Class CLS_EnvironmentVariablesBAL
    Private environmentVariablesDAL As New DataLayer.CLS_EnvironmentVariablesDAL
    Public Const TemplateVersion As String = "1.0.0.0"
    Public Const BookName As String = "EnvironmentVariables"

#Region "Attributes"
    ''' <summary>
    ''' Held only for callers; GetEnvironmentVariableValue does not pass it to the lookups it makes.
    ''' </summary>
    Private _ConnectionString As String
#End Region

#Region "Properties"

    Public Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
        End Set
    End Property

#End Region

    Public Function GetEnvironmentVariableValue(Variable As CLS_EnvironmentVariables.eVariable) As Object
        Try
            If Variable = CLS_EnvironmentVariables.eVariable.MesProceso Or Variable = CLS_EnvironmentVariables.eVariable.AnioProceso Then
                Dim projectVariable As New CLS_ProjectVariableBAL
                Select Case Variable
                    Case CLS_EnvironmentVariables.eVariable.MesProceso
                        ' Gives the stored NumeroValue, or Nothing when no project variable with
                        ' that name exists.
                        Dim projectvariableinfo As CLS_ProjectVariableInfo = projectVariable.GetProjectVariable("Polizas", "Polizas", "MesProceso")
                        If projectvariableinfo IsNot Nothing Then
                            Return projectvariableinfo.NumeroValue
                        Else
                            Return Nothing
                        End If
                    Case CLS_EnvironmentVariables.eVariable.AnioProceso
                        Dim projectvariableinfo As CLS_ProjectVariableInfo = projectVariable.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
                        If projectvariableinfo IsNot Nothing Then
                            Return projectvariableinfo.NumeroValue
                        Else
                            Return Nothing
                        End If
                    Case Else
                        Return Nothing
                End Select
            End If
            ' Reached for every variable except the two process-period ones, which return inside
            ' the Select.
            Return CLS_EnvironmentVariables.GetEnvironmentVariableValue(Variable)
        Catch ex As Exception
            Dim ErrMessage As String = String.Format("CLS_EnvironmentVariable.GetEnvironmentVariableValue: {0}", ex.Message)
            Console.WriteLine(ErrMessage)
            ' The new exception carries the prefixed message text only.
            Throw New Exception(ErrMessage)
        End Try
    End Function
End Class
End Namespace
