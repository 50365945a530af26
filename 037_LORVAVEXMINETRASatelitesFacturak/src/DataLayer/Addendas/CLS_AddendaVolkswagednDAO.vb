' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaVolkswagednDAO
        Public Const BookName As String = "eFact_AddendaVolkswagen"
    End Class
End Namespace
