' Exposes one public constant, the book name "Retencion_Premios".
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_Premios_DAL

#Region "Tablas de Retenciones Premios"

        Public Const BookName As String = "Retencion_Premios"

#End Region

    End Class
End Namespace
