Namespace ABCP
    ''' <summary>
    ''' Codes of the systems of the Pass database (CLS_SystemInfo.Code) whose permissions the
    ''' libraries read.
    ''' </summary>
    Public NotInheritable Class SystemInfo
        Private Sub New()
        End Sub

        Public Const se_xBook As String = "xBook"
    End Class
End Namespace
