' Exposes one public book name constant and nothing else.
Imports LORVAVEX.LorvavexCOMDetail

Namespace DataLayer.Addendas
    Public Class CLS_AddendaOxxoDAO

        Public Const BookName As String = "eFact_AddendaOxxo"

    End Class
End Namespace
