' Checks a Zalbeno database connection and copies company, branch, department and position keys
' from imported rows into the Receptores table. The two checks take the connection string as a
' parameter and turn any exception into False. The three import methods ignore that string and
' write through the global system connection string. Row values are embedded in UPDATE text
' through SqlText and SqlNumber. The import methods return 0 whatever the rows affected, and let
' exceptions propagate.
Namespace Data
Public Class CLS_ExportarZalbeno_DAL

    ''' <summary>
    ''' Connectivity is judged only by whether a one-row read of Receptores succeeds. Any error,
    ''' including a missing table, gives False.
    ''' </summary>
    Function VerificaConexionZalbeno(ByVal StringConexionZalbeno As String) As Boolean
        Try
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from Receptores"), StringConexionZalbeno)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when Receptores has a row but Usuarios has none or returns Nothing, or
    ''' when a query fails. An empty Receptores table, or a Nothing result for it, gives True.
    ''' </summary>
    Function CompruebaBaseVaciaZalbeno(ByVal StringConexionZalbeno As String) As Boolean
        Try
            Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from Receptores"), StringConexionZalbeno)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dt2 As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from Usuarios"), StringConexionZalbeno)
                    If Not dt2 Is Nothing Then
                        If dt2.Rows.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets ClaveEmpresa on every Receptores row with the given RFC, so several rows sharing one
    ''' RFC all change.
    ''' </summary>
    Function ImportaClaveEmpresa(ByVal Row As DataRow) As Integer
        Dim Query As String = "update Receptores set ClaveEmpresa='{0}' where RFC = '{1}'"
        Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(Query, SqlText(Row("CVE_EMP")), SqlText(Row("RFC"))), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Return 0
    End Function


    ''' <summary>
    ''' RFC, company key and row id must all agree, so rows whose ClaveEmpresa was not yet set by
    ''' ImportaClaveEmpresa are not matched.
    ''' </summary>
    Function ImportaClaveSucursal(ByVal Row As DataRow) As Integer
        Dim Query As String = "update Receptores set ClaveSucursal='{0}' where  RFC ='{1}' and ClaveEmpresa = '{2}' and id = {3}"
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(Query, SqlText(Row("CVE_SUC")), SqlText(Row("RFC")), SqlText(Row("CVE_EMP")), SqlNumber(Row("id"))), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Return 0
    End Function

    ''' <summary>
    ''' Matches on company key, id and branch key, so it reaches only rows already updated by the
    ''' two earlier imports. CC fills ClienteCentroCosto.
    ''' </summary>
    Function ImportaClaveDeptoPuesto(ByVal Row As DataRow) As Integer
        Dim Query As String = "update Receptores set ClienteCentroCosto='{0}', Departamento= '{1}', Puesto =  '{2}'  where ClaveEmpresa='{3}' and Id = {4}  and ClaveSucursal = '{5}' "
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format(Query, SqlText(Row("CC")), SqlText(Row("DEPTO")), SqlText(Row("PUESTO")), SqlText(Row("CVE_EMP")), SqlNumber(Row("Id")), SqlText(Row("CVE_SUC"))), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Return 0
    End Function

    ''' <summary>
    ''' DBNull and Nothing become an empty string, and each single quote is doubled, e.g. a'b
    ''' becomes a''b inside the quoted literal.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Converts with the invariant culture, so "42" gives 42. DBNull or non-numeric text throws
    ''' before any query runs.
    ''' </summary>
    Private Function SqlNumber(ByVal Value As Object) As String
        Return Convert.ToInt64(Value, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
