' Reads all subject rows into a DataTable from a resource-stored query, with the same error
' handling as the system loader.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.GLOBAL

Namespace Classes
Public Class CLS_TEMA
    Public Property id As Int32
    Public Property nombre As String
    Public Shared Function GetAllSubjects_() As DataTable
        GetAllSubjects_ = Nothing
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(My.Resources.QueriesCT.QUERY_GET_ALL_SUBJECTS, CONFIG.CONN_STRING_PASS)
            If dt IsNot Nothing Then
                GetAllSubjects_ = dt
            End If
        Catch ex As Exception
            ' The exception stops here, so the function returns the Nothing set at its start.
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function
End Class
End Namespace
