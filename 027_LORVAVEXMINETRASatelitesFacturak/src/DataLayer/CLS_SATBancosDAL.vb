' Reads and updates the SAT bank catalog. The constructor copies the system connection string from
' global configuration when it is available. VerifyData turns every DataTable row into an UPDATE
' against SATBancos and runs the whole text in one ExecuteNonQuery call. GetCatalogo reads a view
' instead of the table.
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer
Public Class CLS_SATBancosDAL
    ''' <summary>
    ''' Target of the UPDATE statements. GetCatalogo does not use it.
    ''' </summary>
    Dim TableName As String = "SATBancos"
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
        End Set
    End Property
    Dim _ConnectionString As String

    ''' <summary>
    ''' If the configuration is missing or its string is empty, ConnectionString stays Nothing.
    ''' </summary>
    Public Sub New()
        If Not ([GLOBAL].CONFIG Is Nothing) Then
            If Not (String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString '-- Obtiene la cadena de conexión de la configuracion
            End If
        End If
    End Sub
    ''' <summary>
    ''' Column 0 is the c_Banco key, column 1 the description and column 2 the validity start. With
    ''' a null or empty table the script is empty but still executed. The method returns True
    ''' whenever ExecuteNonQuery does not throw.
    ''' </summary>
    Public Function VerifyData(ByVal TablaBancos As DataTable) As Boolean
        Dim sScript As New StringBuilder
        If Not TablaBancos Is Nothing Then
            If TablaBancos.Rows.Count > 0 Then '-- Iniciar el Query con verificar los tipos de datos correctos
                For Each row As DataRow In TablaBancos.Rows
                    ' Line breaks are flattened so the key stays inside this -- comment line.
                    sScript.AppendLine(String.Format("-- Validando el Banco: {0}", Convert.ToString(row(0)).Replace(vbCr, " ").Replace(vbLf, " ")))
                    sScript.AppendLine("GO")
                    ' Doubling single quotes keeps values inside their literals. For example, A'B
                    ' becomes 'A''B'.
                    sScript.AppendLine(String.Format("Update {0} set Descripcion='{2}', FechaInicioVigencia='{3}'where c_Banco='{1}' ", {Me.TableName, Convert.ToString(row(0)).Replace("'", "''"), Convert.ToString(row(1)).Replace("'", "''"), Convert.ToString(row(2)).Replace("'", "''")}))
                Next
                sScript.AppendLine("")
                sScript.AppendLine("GO")
                sScript.AppendLine("")
                sScript.AppendLine("")
            End If
        End If
        SqlHelper.ExecuteNonQuery(sScript.ToString, ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable

        ' The format contains only {1}, so the view name is used and TableName is ignored.
        Dim SqlQuery As String = "SELECT * FROM [dbo].[{1}]"
        GetCatalogo = SqlHelper.ExecuteDatatable(String.Format(SqlQuery, Me.TableName, "vw_Get_Bancos"), ConnectionString)
    End Function
End Class
End Namespace
