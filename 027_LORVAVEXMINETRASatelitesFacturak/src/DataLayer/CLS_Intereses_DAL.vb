' Exposes one public constant, the book name "Retencion_Intereses", nothing else.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_Intereses_DAL

#Region "Tablas de Retenciones Intereses"

        Public Const BookName As String = "Retencion_Intereses"

#End Region

    End Class
End Namespace
