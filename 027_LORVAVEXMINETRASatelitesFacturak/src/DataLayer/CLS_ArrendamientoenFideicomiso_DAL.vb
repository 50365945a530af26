' Exposes one public constant, "Retencion_ArrendamientoFideicomiso", which drops the "en" in the
' class name.
Imports System.Data.SqlClient
Namespace DataLayer
    Public Class CLS_ArrendamientoenFideicomiso_DAL

#Region "Tablas de Retenciones ArrendamientoenFideicomiso"

        Public Const BookName As String = "Retencion_ArrendamientoFideicomiso"

#End Region

    End Class
End Namespace
