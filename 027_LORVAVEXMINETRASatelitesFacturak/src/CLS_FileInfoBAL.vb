''' <summary>
''' Saves a file record by first looking it up by file name through CLS_FileInfoDAO, then inserting
''' it or, in one case, updating it. Exists copies the stored ID, name, operation, voucher and folio
''' fields onto the caller's object before Save decides. Status changes and the pending-file query
''' are passed straight to a new DAO.
''' </summary>
Public Class CLS_FileInfoBAL
    Private accesoDatos As CLS_FileInfoDAO

    ' Methods
    Public Function Save(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim oDAO As CLS_FileInfoDAO = New CLS_FileInfoDAO
        If Not Me.Exists(FileInfo) Then
            Return oDAO.Insert(FileInfo)
        End If
        ' FolioSerie here holds the stored value copied by Exists. The update runs only when it
        ' starts with "&?". Otherwise the function ends without a Return and yields the Integer
        ' default 0.
        If (Mid(FileInfo.FolioSerie, 1, 2) = "&?") Then
            Return oDAO.Update(FileInfo)
        End If
    End Function

    Public Function UpdateStatusProcessed(ByVal FileInfo As CLS_FileInfo) As Integer
        accesoDatos = New CLS_FileInfoDAO
        Return accesoDatos.UpdateStatusProcessed(FileInfo)
    End Function

    Public Function GetFilesToProcesses() As DataTable
        accesoDatos = New CLS_FileInfoDAO
        Return accesoDatos.GetFilesToProcesses()
    End Function

#Region " Métodos Privados "


    ''' <summary>
    ''' Returns False when no row has this name and leaves the object unchanged. Otherwise it
    ''' overwrites six fields with the stored ones, so a later Update keys on the stored ID.
    ''' </summary>
    Private Function Exists(ByVal FileInfo As CLS_FileInfo) As Boolean
        Dim oDAO As New CLS_FileInfoDAO
        Dim FileInfo2 As CLS_FileInfo = oDAO.GetFileInfoByName(FileInfo.FileName)
        If (FileInfo2 Is Nothing) Then
            Return False
        End If
        FileInfo.ID = FileInfo2.ID
        FileInfo.FileName = FileInfo2.FileName
        FileInfo.OperationID = FileInfo2.OperationID
        FileInfo.ComprobanteID = FileInfo2.ComprobanteID
        FileInfo.FolioSerie = FileInfo2.FolioSerie
        FileInfo.FolioNumber = FileInfo2.FolioNumber
        Return True
    End Function

#End Region

End Class
