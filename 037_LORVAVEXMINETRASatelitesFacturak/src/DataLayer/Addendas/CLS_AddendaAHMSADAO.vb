' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaAHMSADAO
        Public Const BookName As String = "eFact_AddendaAHMSA"
    End Class
End Namespace
