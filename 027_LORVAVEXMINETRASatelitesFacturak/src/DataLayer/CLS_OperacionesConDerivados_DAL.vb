' Exposes one public constant, "Retencion_OpConDerivados", which is shorter than the class name.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_OperacionesConDerivados_DAL

#Region "Tablas de Retenciones OperacionesConDerivados"

        Public Const BookName As String = "Retencion_OpConDerivados"

#End Region

    End Class
End Namespace
