Imports System.IO

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Moves the file into the folder under the new path's file name (MoveDocumentToDirectory);
        ''' returns its new location, or an empty text when the file does not exist.
        ''' </summary>
        Private Function MoveToFolder(ByVal SourcePath As String, ByVal NewPath As String, ByVal Folder As String) As String
            Return MoveDocumentToDirectory(SourcePath, Path.GetFileName(NewPath), Folder)
        End Function

        ''' <summary>
        ''' Removes what stands at the path: a file, or a folder with all it holds. The invoice date
        ''' some callers give is the one they log; the path alone says what is removed.
        ''' </summary>
        Private Sub RecursiveDelete(ByVal TargetPath As String, Optional ByVal InvoiceDate As String = "")
            If File.Exists(TargetPath) Then
                File.Delete(TargetPath)
            ElseIf Directory.Exists(TargetPath) Then
                Directory.Delete(TargetPath, True)
            End If
        End Sub

    End Class

End Namespace
