Namespace Components
    ''' <summary>
    ''' Sends keystrokes to the active window, in SendKeys notation ("{TAB}").
    ''' </summary>
    Public NotInheritable Class Keysend
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Wait other than 0 waits until the keys have been processed.
        ''' </summary>
        Public Shared Sub Sendkey(ByVal Keys As String, ByVal Wait As Integer)
            If Wait <> 0 Then
                SendKeys.SendWait(Keys)
            Else
                SendKeys.Send(Keys)
            End If
        End Sub
    End Class
End Namespace
