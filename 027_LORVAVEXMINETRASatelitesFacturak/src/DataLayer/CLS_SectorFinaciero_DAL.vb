' Exposes one public constant, "Retencion_SectorFinanciero", whose spelling differs from the class
' name.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_SectorFinaciero_DAL

#Region "Tablas de Retenciones SectorFinaciero"

        Public Const BookName As String = "Retencion_SectorFinanciero"

#End Region

    End Class
End Namespace
