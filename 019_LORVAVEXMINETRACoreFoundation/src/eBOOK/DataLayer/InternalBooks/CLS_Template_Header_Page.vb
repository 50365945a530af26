Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The pages of the templates' header section (book TemplateHeaderPage).</summary>
    Public Class CLS_Template_Header_Page
        Inherits CLS_BookDAL(Of CLS_TemplateHeaderPageInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "TemplateHeaderPage"
            End Get
        End Property
    End Class
End Namespace
