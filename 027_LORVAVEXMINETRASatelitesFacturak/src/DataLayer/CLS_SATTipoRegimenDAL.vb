' Updates the tiporegimen table from an incoming DataTable and reads it back for lookups.
' VerifyData builds a single batch of per-key IF EXISTS blocks followed by table-wide status
' updates, then sends it in one call. GetCatalogo adds display and search columns. The connection
' string comes from global config at construction unless it is set later.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Public Class CLS_SATTipoRegimenDAL

    Dim _TableName As String = "tiporegimen"
    Dim _ConnectionString As String
    Public Property ConnectionString As String
        Set(value As String)
            _ConnectionString = value
        End Set
        Get
            Return _ConnectionString
        End Get
    End Property

    Public Sub New()
        If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes a value fit inside a '...' literal: null becomes empty and each ' becomes ''.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Public Function VerifyData(TablaTipoRegimen As DataTable) As Boolean
        Dim sql As New StringBuilder

        If TablaTipoRegimen IsNot Nothing Then
            If TablaTipoRegimen.Rows.Count > 0 Then
                For Each rowTipoRegimen As DataRow In TablaTipoRegimen.Rows
                    ' The check names tiporegimen directly rather than _TableName, so the two must
                    ' change together; keys not already in the table get no insert.
                    sql.AppendLine(String.Format("IF EXISTS (select 1 from tiporegimen where idregimen = '{0}' ) BEGIN", SqlText(rowTipoRegimen(0)), _TableName))
                    sql.AppendLine(String.Format("UPDATE {0} SET Descripcion= '{1}', FeInicioV = '', FeFinV='', IdEstatus = 1 Where idregimen ='{2}';", _TableName, SqlText(rowTipoRegimen(1)), SqlText(rowTipoRegimen(0))))
                    ' This runs inside the same block, so each matched key ends the batch at -1
                    ' with FechaEliminado set, because the later statements only move rows at 0 or
                    ' 1.
                    sql.AppendLine(String.Format("Update {0} set Estatus = -1 , FechaEliminado = GETDATE() where idregimen = '{1}';", _TableName, SqlText(rowTipoRegimen(0)), SqlText(rowTipoRegimen(1))))
                    sql.AppendLine("END")
                Next
                sql.AppendLine(String.Format("update {0} set Estatus = -1 , FechaEliminado = GETDATE() where Estatus = 0;", _TableName))
                sql.AppendLine("UPDATE CATALOGOS_SAT SET FECHA_ULT_ACTUALIZACION = GETDATE() WHERE TABLA_SAT = 'c_TipoPercepcion';")
                sql.AppendLine(String.Format("Update {0} set Estatus = -1 where Estatus = 1;", _TableName))
                sql.AppendLine(String.Format("Update {0} set Estatus = 1 where Estatus = 0;", _TableName))
            End If
        End If
        ' With a null or empty table the builder stays empty and the result is still True; the
        ' return value carries no outcome.
        SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)

        Return True
    End Function
    ''' <summary>
    ''' Clave joins key and description as "key - description"; Buscador repeats the same prompt
    ''' text on every row.
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        Dim sql As String = String.Format("Select *, idregimen + ' - ' + Descripcion Clave, '{1}' Buscador from {0} ", _TableName, "* " + "BUSCAR CLAVE O DESCRIPCION")

        Return SqlHelper.ExecuteDatatable(sql, ConnectionString)

    End Function

End Class
End Namespace
