' Exposes one public book name constant and nothing else.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaAHMSADAO

        Public Const BookName As String = "eFact_AddendaAHMSA"

    End Class
End Namespace
