' Exposes one public book name constant inside a region, nothing else.
Imports System.Data.SqlClient
Namespace DataLayer.Addendas
    Public Class CLS_AddendaQualitasDAO

#Region "Tablas de Facturas"

        Public Const BookName As String = "eFact_AddendaQualitas"

#End Region



    End Class

End Namespace
