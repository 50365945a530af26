' Reads all system rows into a DataTable, using query text kept in the project resources and the
' connection string from CONFIG.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.GLOBAL

Namespace Classes
Public Class CLS_SISTEMA
    Public Property id As Int32
    Public Property nombre As String
    Public Property sigla As String
    Public Shared Function GetAllSistemas_() As DataTable
        ' Preset so that callers get Nothing when the query throws or yields no table.
        GetAllSistemas_ = Nothing
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(My.Resources.QueriesCT.QUERY_GET_ALL_SISTEMAS, CONFIG.CONN_STRING_PASS)
            If dt IsNot Nothing Then
                GetAllSistemas_ = dt
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function
End Class
End Namespace
