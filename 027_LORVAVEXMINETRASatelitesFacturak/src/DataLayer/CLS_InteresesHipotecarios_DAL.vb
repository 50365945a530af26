' Exposes one public constant, the book name "Retencion_InteresesHipotecarios", and nothing else.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_InteresesHipotecarios_DAL

#Region "Tablas de Retenciones InteresesHipotecarios"

        Public Const BookName As String = "Retencion_InteresesHipotecarios"

#End Region

    End Class
End Namespace
