Namespace Common.Classes

    ''' <summary>
    ''' The file tasks of LORVAVEX.EVRERA's CLS_FileAccess, and the dialog that picks the files.
    ''' </summary>
    Public Class CLS_FileAccess
        Inherits LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess

        ''' <summary>
        ''' The file the user picks, or an empty string when the user cancels.
        ''' </summary>
        Public Overloads Shared Function PerformOpenFileDialog(ByVal Title As String, ByVal Filter As String, ByVal DefaultExt As String) As String
            Dim files() As String = PerformOpenFileDialog(Title, Filter, DefaultExt, False)
            Return If(files.Length = 0, String.Empty, files(0))
        End Function

        ''' <summary>
        ''' The files the user picks; none when the user cancels.
        ''' </summary>
        Public Overloads Shared Function PerformOpenFileDialog(ByVal Title As String, ByVal Filter As String, ByVal DefaultExt As String, ByVal Multiselect As Boolean) As String()
            Using dialog As New OpenFileDialog()
                dialog.Title = Title
                If Not String.IsNullOrEmpty(Filter) Then dialog.Filter = Filter
                If Not String.IsNullOrEmpty(DefaultExt) Then dialog.DefaultExt = DefaultExt.TrimStart("."c)
                dialog.Multiselect = Multiselect
                If dialog.ShowDialog() = DialogResult.OK Then Return dialog.FileNames
            End Using
            Return New String() {}
        End Function

        ''' <summary>
        ''' The file the user names to save, proposed as FileName; an empty string when the user cancels.
        ''' </summary>
        Public Shared Function PerformSaveFileDialog(ByVal Title As String, ByVal Filter As String, ByVal DefaultExt As String, Optional ByVal FileName As String = "") As String
            Using dialog As New SaveFileDialog()
                dialog.Title = Title
                If Not String.IsNullOrEmpty(Filter) Then dialog.Filter = Filter
                If Not String.IsNullOrEmpty(DefaultExt) Then dialog.DefaultExt = DefaultExt.TrimStart("."c)
                dialog.FileName = FileName
                If dialog.ShowDialog() = DialogResult.OK Then Return dialog.FileName
            End Using
            Return String.Empty
        End Function

    End Class

End Namespace
