' Holds only the public book-name constant for this addenda's eBOOK book.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaSupernetoDAO
        Public Const BookName As String = "eFact_AddendaSuperneto"
    End Class
End Namespace
