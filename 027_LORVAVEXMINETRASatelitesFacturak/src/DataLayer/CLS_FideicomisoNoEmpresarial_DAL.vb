' Exposes one public constant, the book name "Retencion_FideicomisoNoEmpresarial", and nothing
' else.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_FideicomisoNoEmpresarial_DAL

#Region "Tablas de Retenciones FideicomisoNoEmpresarial"

        Public Const BookName As String = "Retencion_FideicomisoNoEmpresarial"

#End Region

    End Class
End Namespace
