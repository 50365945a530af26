' Exposes one public book name constant and nothing else.
Imports System.Data.SqlClient

Namespace DataLayer.Addendas
    Public Class CLS_AddendaWellarioDAO

        Public Const BookName As String = "eFact_AddendaWellario"
    End Class
End Namespace
