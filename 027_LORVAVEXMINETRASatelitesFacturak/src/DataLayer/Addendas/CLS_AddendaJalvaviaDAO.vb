' Exposes one public book name constant and nothing else.
Imports System.Data.SqlClient
Imports LORVAVEX.LorvavexCOMDetail

Namespace DataLayer.Addendas
    Public Class CLS_AddendaJalvaviaDAO

        Public Const BookName As String = "eFact_AddendaJalvavia"
    End Class
End Namespace
