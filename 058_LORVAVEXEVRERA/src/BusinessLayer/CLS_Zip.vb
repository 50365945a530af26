' Writes and reads zip archives with Ionic.Zip. Each compress method saves a new archive at
' TargetZipFile holding one entry named by SourceFileName as passed, differing only in the source
' of its bytes: a file read through CLS_FileAccess, a string, or a text file stored as UTF-8.
' Errors propagate, so True is the only return value.
Imports System.IO
Imports Ionic.Zip

Namespace BusinessLayer
Public Class CLS_Zip


    Public Shared Function CompressFile(SourceFileName As String, TargetZipFile As String) As Boolean
        Using zip As New ZipFile
            With zip
                .AddEntry(SourceFileName, CLS_FileAccess.GetFileAsByteArray(SourceFileName))

                .Save(TargetZipFile)
            End With
        End Using

        Return True
    End Function

    Public Shared Function CompressFile(SourceFileName As String, Content As String, TargetZipFile As String) As Boolean
        Using zip As New ZipFile
            With zip
                .AddEntry(SourceFileName, Content, System.Text.Encoding.UTF8)

                .Save(TargetZipFile)
            End With
        End Using

        Return True
    End Function

    Public Shared Function CompressFileByPath(SourceFileName As String, ContentPath As String, TargetZipFile As String) As Boolean
        Using zip As New ZipFile
            With zip
                .AddEntry(SourceFileName, IO.File.ReadAllText(ContentPath), System.Text.Encoding.UTF8)
                .Save(TargetZipFile)
            End With
        End Using

        Return True
    End Function


    ''' <summary>
    ''' TargetXMLFile is the extraction folder; only the first entry is extracted, overwriting, and
    ''' its path is returned, e.g. "C:\out" and "a.xml" give "C:\out\a.xml". An empty archive
    ''' returns the folder unchanged.
    ''' </summary>
    Public Shared Function DecompressFile(SourceZipFile As String, TargetXMLFile As String) As String


        Dim extractedPath As String = TargetXMLFile
        Using zip As ZipFile = ZipFile.Read(SourceZipFile)
            Dim e As ZipEntry
            For Each e In zip
                e.Extract(TargetXMLFile, ExtractExistingFileAction.OverwriteSilently)
                extractedPath = Path.Combine(TargetXMLFile, e.FileName)
                Exit For
            Next
        End Using
        Return extractedPath
    End Function

End Class
End Namespace
