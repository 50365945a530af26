' Attaches a help id to one header-section field of an existing book's template by finding that
' field and saving it back.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class cceUtils
    Private Version As String = "3.3.23.2"

    Public Sub VerifyHelpInField(BookName As String, Field As String, HelpId As Int32)
        Dim helpField As CLS_Template_Fields
        Dim bo As CLS_BookInfo = New CLS_Book().GetBook(BookName)
        Dim field_fil As New CLS_Template_Fields
        Dim coll As CLS_Template_Field_Collection
        Try
            field_fil.FieldName = Field
            field_fil.SectionType = "E"
            field_fil.TemplateId = bo.TemplateId
            ' The filter matches field name, section "E" and the book's TemplateId; only the first
            ' match is updated, and no match leaves everything unchanged.
            coll = CLS_Template_Fields.FindBy(field_fil)
            If Not coll Is Nothing Then
                If coll.Count > 0 Then
                    helpField = coll(0)
                    helpField.HelpId = HelpId
                    helpField.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
