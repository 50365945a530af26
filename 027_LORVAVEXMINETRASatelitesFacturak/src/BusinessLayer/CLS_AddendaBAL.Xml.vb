Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    Partial Public Class CLS_AddendaBAL

        ''' <summary>
        ''' The addenda's XML as the file attached to its record's AddendaXmlFile field holds it
        ''' (the same book, section and record as its PDF, see GetPdfIn64Base); the addenda's own
        ''' XML when the record or the file is missing.
        ''' </summary>
        Public Function GetXmlFromFormFiels(ByVal AddendaInfo As CLS_AddendaInfo) As String
            Dim bk As New CLS_Book With {.ConnectionString = Me.ConnectionString}
            Dim BookId As Integer = bk.GetBookId(New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName))
            Dim Documento As New CLS_Book_Document(bk.GetBook(BookId))
            Documento.SetNumDocto(AddendaInfo.Id)
            If Documento.NumDocto = 0 Then Return AddendaInfo.Addenda

            Dim FileBytes() As Byte = New CLS_FileFieldAttachmentBAL With {.ConnectionString = Me.ConnectionString}.GetFileData(BookId, BookName, CInt(Documento.dtEnc.Rows(0).Item("id")), CLS_AddendaInfo.FieldName.AddendaXmlFile)
            If FileBytes Is Nothing OrElse FileBytes.Length = 0 Then Return AddendaInfo.Addenda
            Using Reader As New IO.StreamReader(New IO.MemoryStream(FileBytes), Text.Encoding.UTF8, True)
                Return Reader.ReadToEnd()
            End Using
        End Function

    End Class
End Namespace
