' Exposes one public constant, the book name "Retencion_Dividendos", nothing else.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_Dividendos_DAL

#Region "Tablas de Retenciones Dividendos"

        Public Const BookName As String = "Retencion_Dividendos"

#End Region

    End Class
End Namespace
