Namespace eBook.BusinessLayer
    ''' <summary>
    ''' The set-up of a satellite's database: its name, description, icon and page, and the books it
    ''' needs. ExecuteAssemblyBookStructure creates the books that are missing and checks the
    ''' fields of those that exist; satellites override it to add their reports, menus and ribbon.
    ''' </summary>
    Public MustInherit Class CLS_AssemblyStructure
        Public MustOverride Function GetAssemblyDescription() As String
        Public MustOverride Function GetAssemblyIcon() As System.Drawing.Image
        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetAssemblyUrl() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        ''' <summary>Creates or checks each book of GetDefaultBookStruct; returns the number of books created.</summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim Created As Integer = 0
            For Each BookStruct As CLS_BookStructure In If(GetDefaultBookStruct(), New List(Of CLS_BookStructure))
                Dim BookCreated As Boolean
                Call New CLS_Book().VerifyBookStruct(BookStruct, BookCreated)
                If BookCreated Then Created += 1
            Next
            Return Created
        End Function
    End Class
End Namespace
