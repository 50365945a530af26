' Exposes one public book name constant, spelled differently from the class name.
Imports System.Data.SqlClient
Imports LORVAVEX.LorvavexCOMDetail

Namespace DataLayer.Addendas
    Public Class CLS_AddendaVolkswagednDAO

        Public Const BookName As String = "eFact_AddendaVolkswagen"

    End Class
End Namespace
