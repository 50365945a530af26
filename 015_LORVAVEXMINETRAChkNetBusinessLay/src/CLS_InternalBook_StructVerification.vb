Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

''' <summary>
''' Brings the structure of the built-in books up to date: each book of CoreFoundation that
''' describes its fields (IInternalBook) is created when missing, and its template checked when it
''' exists. Progress goes to the first row of ProgressTable.
''' </summary>
Public Class CLS_InternalBook_StructVerification

    Public Property ProgressTable As ProgressTableDataTable

    Public Sub ExecuteBookVerification()
        Dim bookTypes As List(Of Type) = GetType(CLS_InternalBook).Assembly.GetTypes().Where(Function(t) GetType(IInternalBook).IsAssignableFrom(t) AndAlso t.IsClass AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing).ToList()
        Dim books As New CLS_Book()
        For Each bookType As Type In bookTypes
            Dim book As IInternalBook = CType(Activator.CreateInstance(bookType), IInternalBook)
            If String.IsNullOrEmpty(book.BookName) Then Continue For
            ' A book with no template of its own (the RH and indicator catalogues give theirs only
            ' through a Shared function) has no fields to verify.
            Dim fields As CLS_Template_Field_Collection = book.GetTemplateFieldStruct()
            If fields Is Nothing OrElse fields.Count = 0 Then Continue For
            ReportProgress(String.Format("Verificando la estructura del libro {0}", book.BookName))

            Dim template As New CLS_Template With {.Description = book.BookDescription, .Version = book.Version, .Fields = fields}
            Dim bookInfo As New CLS_BookInfo With {.Name = book.BookName, .Description = book.BookDescription}
            Dim created As Boolean
            ' A book whose template the engine refuses (fields without a name or letter) is left
            ' out; CLS_Book has written why, and the other books are still verified.
            Try
                books.VerifyBookStruct(bookInfo, template, created)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub ReportProgress(ByVal Message As String)
        If ProgressTable Is Nothing OrElse ProgressTable.Rows.Count = 0 Then Exit Sub
        CType(ProgressTable.Rows(0), ProgressTableRow).Message = Message
        Application.DoEvents()
    End Sub

End Class
