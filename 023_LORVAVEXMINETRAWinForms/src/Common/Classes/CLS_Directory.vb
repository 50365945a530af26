Namespace Common.Classes

    Public Class CLS_Directory

        ''' <summary>
        ''' The folder the user picks, or an empty string when the user cancels.
        ''' </summary>
        Public Shared Function SelectPath() As String
            Using dialog As New FolderBrowserDialog()
                If dialog.ShowDialog() = DialogResult.OK Then Return dialog.SelectedPath
            End Using
            Return String.Empty
        End Function

    End Class

End Namespace
