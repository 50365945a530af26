' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaJalvaviaDAO
        Public Const BookName As String = "eFact_AddendaJalvavia"
    End Class
End Namespace
