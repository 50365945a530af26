' Exposes one public constant, the book name "Retencion_PlanesDeRetiro", nothing else.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_PlanesDeRetiro_DAL

#Region "Tablas de Retenciones PlanesDeRetiro"

        Public Const BookName As String = "Retencion_PlanesDeRetiro"

#End Region

    End Class
End Namespace
