' Exposes one public book name constant and nothing else.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaDalvolioDAO

        Public Const BookName As String = "eFact_AddendaDalvolio"

    End Class
End Namespace
