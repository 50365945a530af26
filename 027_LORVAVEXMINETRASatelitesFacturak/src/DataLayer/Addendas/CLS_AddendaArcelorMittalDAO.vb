' Exposes one public book name constant and nothing else.
Imports LORVAVEX.LorvavexCOMDetail

Namespace DataLayer.Addendas
    Public Class CLS_AddendaArcelorMittalDAO

        Public Const BookName As String = "eFact_AddendaArcelorMittal"

    End Class
End Namespace
