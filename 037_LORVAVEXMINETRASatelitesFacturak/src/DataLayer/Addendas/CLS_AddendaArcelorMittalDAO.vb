' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaArcelorMittalDAO
        Public Const BookName As String = "eFact_AddendaArcelorMittal"
    End Class
End Namespace
