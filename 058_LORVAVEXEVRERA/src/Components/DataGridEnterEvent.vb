Namespace Components
    ''' <summary>
    ''' A DataGrid that hands the Enter key to its KeyDown handlers instead of moving to the next
    ''' row, so a lookup grid can take Enter as "accept".
    ''' </summary>
    Public Class DataGridEnterEvent
        Inherits DataGrid

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = Keys.Enter Then
                OnKeyDown(New KeyEventArgs(keyData))
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class
End Namespace
