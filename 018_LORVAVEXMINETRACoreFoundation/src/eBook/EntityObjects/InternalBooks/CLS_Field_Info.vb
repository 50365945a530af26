Namespace eBOOK.EntityObjects.InternalBooks
    ''' <summary>A field listed in a notification's JSON field list: its name and the caption shown for it.</summary>
    Public Class CLS_Field_Info
        Public Property FieldName As String
        Public Property Description As String
    End Class
End Namespace
