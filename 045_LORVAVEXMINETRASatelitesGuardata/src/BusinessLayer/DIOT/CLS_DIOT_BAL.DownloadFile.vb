Namespace BusinessLayer.DIOT

    Partial Public Class CLS_DIOT_BAL

        ''' <summary>
        ''' Saves a receipt's XML file (FileXML, stored at AbsolutePath: the file itself, or the folder that holds
        ''' it) into the folder the user chose, under the same name; an existing copy is replaced (the DIOT report's
        ''' XML download).
        ''' </summary>
        Public Sub DownloadFile(ByVal AbsolutePath As String, ByVal FilePath As String, ByVal FileXML As String)
            Dim Source As String = If(IO.Directory.Exists(AbsolutePath), IO.Path.Combine(AbsolutePath, FileXML), AbsolutePath)
            IO.File.Copy(Source, IO.Path.Combine(FilePath, IO.Path.GetFileName(FileXML)), True)
        End Sub

    End Class

End Namespace
