' Exposes one public constant, "Retencion_EnajenacionAcciones", which drops the "de" in the class
' name.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_EnajenaciondeAcciones_DAL

#Region "Tablas de Retenciones EnajenaciondeAcciones"

        Public Const BookName As String = "Retencion_EnajenacionAcciones"

#End Region

    End Class
End Namespace
