' Exposes one public book name constant, which callers reference by class.
Imports System.Data.SqlClient
Imports LORVAVEX.LorvavexCOMDetail

Namespace DataLayer.Addendas
    Public Class CLS_AddendaSupernetoDAO

        Public Const BookName As String = "eFact_AddendaSuperneto"

    End Class
End Namespace
