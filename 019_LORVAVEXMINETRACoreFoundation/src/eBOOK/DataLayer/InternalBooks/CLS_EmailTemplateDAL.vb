Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The e-mail templates (the system book EmailTemplate_Sist, as SATProcess's installer names its table), found by their name.</summary>
    Public Class CLS_EmailTemplateDAL
        Inherits CLS_BookDAL(Of CLS_EmailTemplateInfo)

        Public Const Book As String = "EmailTemplate_Sist"

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return Book
            End Get
        End Property

        ''' <summary>The template with that name, or Nothing.</summary>
        Public Function GetEmailTemplate(ByVal Name As String) As CLS_EmailTemplateInfo
            Return Record(Column("Name") & " = @p0", Name)
        End Function
    End Class
End Namespace
