Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

''' <summary>
''' The helps (value lists) of Facturak's catalogue books, as the installer and the business classes
''' give them to the fields that take their values from a catalogue.
''' </summary>
Friend Module MOD_BookHelps
    ''' <summary>
    ''' The help of that name; while there is none and the book exists, one that lists the book's
    ''' key and description is created. 0 when the book does not exist.
    ''' </summary>
    Friend Function GetOrCreateHelp(ByVal BookName As String, ByVal HelpName As String, ByVal KeyField As String, ByVal DescriptionField As String) As Integer
        Dim Help As New CLS_HELP
        Dim HelpId As Integer = Help.GetHelpId(HelpName)
        If HelpId > 0 Then Return HelpId
        Dim TableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
        If String.IsNullOrEmpty(TableName) Then Return 0
        Return Help.Save(New CLS_TabEstInfo With {
            .Description = HelpName,
            .TableName = TableName,
            .Code = String.Format("SELECT [{0}], [{1}] FROM [{2}]", KeyField, DescriptionField, TableName),
            .Field1 = KeyField, .Header1 = KeyField,
            .Field2 = DescriptionField, .Header2 = DescriptionField})
    End Function

    ''' <summary>Gives the help to the header field of that name in the book's template, when both exist.</summary>
    Friend Sub SetFieldHelp(ByVal BookName As String, ByVal FieldName As String, ByVal HelpId As Integer)
        If HelpId <= 0 Then Return
        Dim Book As CLS_BookInfo = New CLS_Book().GetBook(BookName)
        If Book Is Nothing Then Return
        Dim Found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = FieldName, .SectionType = "E"c, .TemplateId = Book.TemplateId})
        If Found Is Nothing OrElse Found.Count = 0 Then Return
        Found(0).HelpId = HelpId
        Found(0).Save()
    End Sub
End Module
