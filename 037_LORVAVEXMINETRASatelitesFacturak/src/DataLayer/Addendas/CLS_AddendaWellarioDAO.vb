' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaWellarioDAO
        Public Const BookName As String = "eFact_AddendaWellario"
    End Class
End Namespace
