' Exposes one public constant, the book name "Retencion_ImpRetenidos", nothing else.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_ImpRetenidos_DAL

#Region "Tablas de Retenciones ImpRetenidos"

        Public Const BookName As String = "Retencion_ImpRetenidos"

#End Region

    End Class
End Namespace
