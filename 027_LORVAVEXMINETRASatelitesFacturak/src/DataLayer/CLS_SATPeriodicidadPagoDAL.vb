' Keeps the SAT payment-periodicity catalog in step with supplied data. The constructor reads the
' system connection string from global configuration when it exists. VerifyData writes an UPDATE
' per DataTable row into a single script and runs it with one ExecuteNonQuery call. GetCatalogo
' reads every row of the vw_Get_PeriodicidadPagos view.
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer
Public Class CLS_SATPeriodicidadPagoDAL
    Dim TableName As String = "SATPeriodicidadPago"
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
    ''' Without configuration, or with an empty string, ConnectionString stays Nothing.
    ''' </summary>
    Public Sub New()
        If Not ([GLOBAL].CONFIG Is Nothing) Then
            If Not (String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString '-- Obtiene la cadena de conexión de la configuracion
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column 0 holds the Clave matched in WHERE and column 1 the Descripcion to store. A row of
    ''' 02, X gives Set Descripcion='X' where Clave='02'. Unknown keys update no rows and raise no
    ''' error. Null or empty input still executes an empty script, and True comes back unless
    ''' execution throws.
    ''' </summary>
    Public Function VerifyData(ByVal TablaPeriodicidadPago As DataTable) As Boolean
        Dim sScript As New StringBuilder
        If Not TablaPeriodicidadPago Is Nothing Then
            If TablaPeriodicidadPago.Rows.Count > 0 Then '-- Iniciar el Query con verificar los tipos de datos correctos
                For Each row As DataRow In TablaPeriodicidadPago.Rows
                    ' Line breaks in the key become spaces so that the comment stays on one line.
                    sScript.AppendLine(String.Format("-- Validando el Origen de Recurso: {0}", Convert.ToString(row(0)).Replace(vbCr, " ").Replace(vbLf, " "), Me.TableName))
                    sScript.AppendLine(String.Format("Update {0}", Me.TableName))
                    ' Doubling embedded quotes keeps a value such as A'B inside its literal as
                    ' 'A''B'.
                    sScript.AppendLine(String.Format("Set Descripcion='{2}' where Clave='{1}' ", [GLOBAL].gUsuario.Iniciales, Convert.ToString(row(0)).Replace("'", "''"), Convert.ToString(row(1)).Replace("'", "''")))
                Next
                ' The trailing comments and GO are added only after at least one row.
                sScript.AppendLine(String.Format("-- Fin de la validación de {0}", Me.TableName))
                sScript.AppendLine("GO")
                sScript.AppendLine(String.Format("-- Catálogo {0} verificado", Me.TableName))
                sScript.AppendLine(String.Format("-- {0}", Me.TableName))
            End If
        End If
        SqlHelper.ExecuteNonQuery(sScript.ToString, ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable

        ' Only {1} is present in the pattern, so the view name fills it and TableName goes unused.
        Dim SqlQuery As String = "SELECT * FROM [dbo].[{1}]"
        GetCatalogo = SqlHelper.ExecuteDatatable(String.Format(SqlQuery, Me.TableName, "vw_Get_PeriodicidadPagos"), ConnectionString)
    End Function
End Class
End Namespace
