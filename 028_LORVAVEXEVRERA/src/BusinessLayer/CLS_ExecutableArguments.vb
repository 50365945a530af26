' Names the three arguments the executable accepts, hands out an empty table keyed by them, and
' pulls a single named value out of a command-line entry written like a URL query.
' GetArgumentHashtable is an instance method and ArgumentRequest is shared, and neither calls the
' other.
Imports System.Collections.ObjectModel
Imports LORVAVEX.EVRERA.EntityObjects

Namespace BusinessLayer


    Public Class CLS_ExecutableArguments

        Public Class ArgumentNames
            Public Const USR As String = "USR"
            Public Const PASS As String = "PASS"
            Public Const URLDOC As String = "URLDOC"
        End Class

        ''' <summary>
        ''' Each key starts with a Nothing value for the caller to fill in. A new table is built on
        ''' each call, so one caller's changes never show up in another's table.
        ''' </summary>
        Public Function GetArgumentHashtable() As Hashtable
            Dim ht As New Hashtable

            ht.Add(ArgumentNames.USR, Nothing)
            ht.Add(ArgumentNames.PASS, Nothing)
            ht.Add(ArgumentNames.URLDOC, Nothing)

            Return ht
        End Function

        ''' <summary>
        ''' Looks for a command-line entry starting with "?" that holds name=value pairs joined by
        ''' "&amp;". Returns the value of the first pair named DesiredArgument, or "" when none
        ''' matches.
        ''' </summary>
        Public Shared Function ArgumentRequest(CommandLine As ReadOnlyCollection(Of String), DesiredArgument As String) As String

            Dim argument As String = ""

            If Not CommandLine Is Nothing AndAlso CommandLine.Count > 0 Then
                For Each line In CommandLine
                    If line.Trim().StartsWith("?", StringComparison.Ordinal) Then
                        Dim args As String() = line.Substring(1).Split("&"c)
                        If Not args Is Nothing AndAlso args.Count > 0 Then
                            For Each arg In args
                                ' InStr is 1-based, so for "PASS=a=b" idx is 5. The name is the
                                ' first 4 characters, trimmed and matched case-sensitively, and
                                ' the value is everything after the first "=", here "a=b", left
                                ' untrimmed.
                                Dim idx As Integer = InStr(arg, "=")
                                If idx > 0 AndAlso String.Equals(arg.Substring(0, idx - 1).Trim(), DesiredArgument, StringComparison.Ordinal) Then
                                    argument = arg.Substring(idx)
                                    Return argument
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            Return argument

        End Function

    End Class
End Namespace
