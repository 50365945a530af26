' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaComexDAO
        Public Const BookName As String = "eFact_AddendaComex"
    End Class
End Namespace
