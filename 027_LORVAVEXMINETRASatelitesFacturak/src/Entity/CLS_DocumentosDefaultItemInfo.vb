Namespace Entity
    ''' <summary>The book of the default documents' items (catalogue entries) that the invoice groups name.</summary>
    Public Class CLS_DocumentosDefaultItemInfo
        Public Const m_BookName As String = "DocumentosDefaultItem"
    End Class
End Namespace
