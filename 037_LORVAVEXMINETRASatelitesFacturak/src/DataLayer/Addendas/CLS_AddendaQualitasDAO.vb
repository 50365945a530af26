' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaQualitasDAO
        Public Const BookName As String = "eFact_AddendaQualitas"
    End Class
End Namespace
