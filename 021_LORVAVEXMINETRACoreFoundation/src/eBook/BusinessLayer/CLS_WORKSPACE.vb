Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' A workspace book, the book a dashboard or a help query reads, by its Id. Refresh restores
    ''' its tables: they are created when missing and given the columns of its template they lack.
    ''' </summary>
    Public Class CLS_WORKSPACE
        Public Property Id As Integer

        Public Sub New(ByVal WorkSpaceId As Integer)
            Id = WorkSpaceId
        End Sub

        ''' <summary>The book's header table.</summary>
        Public ReadOnly Property TableName As String
            Get
                Return eBOOK.DataLayer.Functions.GetHeaderTableName(Id)
            End Get
        End Property

        Public Sub refresh()
            Dim Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(Id)
            If Book Is Nothing Then Exit Sub
            Maestra.CreateBookTablesOnlyFixedFields(Id)
            Maestra.AddMissingColumns(Book, Book.TemplateId)
        End Sub
    End Class
End Namespace
