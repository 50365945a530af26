' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaLiverpoolDAO
        Public Const BookName As String = "eFact_AddendaLiverpool"
    End Class
End Namespace
