' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaOxxoDAO
        Public Const BookName As String = "eFact_AddendaOxxo"
    End Class
End Namespace
