Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>The pages of a template's header section, in their order.</summary>
    Public NotInheritable Class CLS_Template_Header_Page
        Private Sub New()
        End Sub

        ''' <summary>The pages matching every property of the filter that is set, by Order.</summary>
        Public Shared Function FindBy(ByVal Page As CLS_TemplateHeaderPageInfo) As List(Of CLS_TemplateHeaderPageInfo)
            Return New DataLayer.InternalBooks.CLS_Template_Header_Page().Search(Page).OrderBy(Function(p) p.Order).ToList()
        End Function

        ''' <summary>Inserts a new page (Id 0) or updates it; returns its Id.</summary>
        Public Shared Function Save(ByVal Page As CLS_TemplateHeaderPageInfo) As Integer
            Dim Dal As New DataLayer.InternalBooks.CLS_Template_Header_Page
            If Page.Id = 0 Then
                Page.Id = Dal.InsertRecord(Page)
            Else
                Dal.UpdateRecord(Page)
            End If
            Return Page.Id
        End Function
    End Class
End Namespace
