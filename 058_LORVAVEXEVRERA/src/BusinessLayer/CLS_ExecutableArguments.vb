#Region "Imports"

Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataLayer.SharingClasses

#End Region

Namespace BusinessLayer
''' <summary>
''' Argument names read from the start-up command line, and a lookup of their values.
''' </summary>
Public Class CLS_ExecutableArguments

#Region "Propiedades"
    Public Class ArgumentNames
        Public Const USR As String = "USR"
        Public Const PASS As String = "PASS"
        Public Const URLDOC As String = "URLDOC"
    End Class
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Returns a new table on every call, keyed by the three known argument names, with every value
    ''' Nothing.
    ''' </summary>
    Public Function GetArgumentHashtable() As Hashtable

        Return New Hashtable From {
            {ArgumentNames.USR, Nothing},
            {ArgumentNames.PASS, Nothing},
            {ArgumentNames.URLDOC, Nothing}
        }

    End Function

    ''' <summary>
    ''' Only arguments starting with "/" are read. Their text is split on "&amp;", and an item
    ''' matches when its name before the first "=" equals DesiredArgument (case-sensitive). Null, empty or
    ''' unmatched input returns String.Empty.
    ''' </summary>
    Public Shared Function ArgumentRequest(ByVal CommandLine As ObjectModel.ReadOnlyCollection(Of String), ByVal DesiredArgument As String) As String
        Dim ArgumentReceived As String = String.Empty
        If CommandLine Is Nothing Then Return ArgumentReceived
        If CommandLine.Count <= 0 Then Return ArgumentReceived

        For Each Argument As String In CommandLine
            If Argument.Trim().StartsWith("/", StringComparison.Ordinal) Then
                Dim Arguments As String() = Argument.Substring(1).Split("&")
                If Arguments Is Nothing OrElse Arguments.Count <= 0 Then Continue For
                For Each Item As String In Arguments
                    Dim ArgumentPosition As Integer = InStr(Item, "=", CompareMethod.Binary)
                    If ArgumentPosition > 0 AndAlso String.Equals(Item.Substring(0, ArgumentPosition - 1).Trim(), DesiredArgument, StringComparison.Ordinal) Then
                        ' InStr is 1-based, so this starts just after "=". For "USR=u1", InStr
                        ' gives 4 and Substring(4) gives "u1".
                        ArgumentReceived = Item.Substring(ArgumentPosition)
                        Return ArgumentReceived
                    End If
                Next
            End If
        Next
        Return ArgumentReceived
    End Function
#End Region

End Class
End Namespace
