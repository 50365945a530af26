' Exposes one public book name constant and nothing else.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaComexDAO

        Public Const BookName As String = "eFact_AddendaComex"

    End Class
End Namespace
