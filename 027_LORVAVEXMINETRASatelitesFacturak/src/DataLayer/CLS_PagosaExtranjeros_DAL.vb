' Exposes one public constant, the book name "Retencion_PagosaExtranjeros", and nothing else.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_PagosaExtranjeros_DAL

#Region "Tablas de Retenciones PagosaExtranjeros"

        Public Const BookName As String = "Retencion_PagosaExtranjeros"

#End Region

    End Class
End Namespace
