' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaDalvolioDAO
        Public Const BookName As String = "eFact_AddendaDalvolio"
    End Class
End Namespace
