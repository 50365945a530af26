' Syncs the SatCatTipoPercepcion table with an incoming DataTable and reads it back for lookups.
' VerifyData marks every row inactive, then revives or inserts each incoming key, then shifts
' status values so that absent keys end retired. GetCatalogo returns the table with display and
' search columns added. Both methods use the connection string taken from global config at
' construction, or one set later.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Public Class CLS_SATTipoPercepcionDAL

    Dim _TableName As String = "SatCatTipoPercepcion"
    Dim _ConnectionString As String
    Public Property ConnectionString As String
        Set(value As String)
            _ConnectionString = value
        End Set
        Get
            Return _ConnectionString
        End Get
    End Property

    ''' <summary>
    ''' ConnectionString stays Nothing unless global config exists and holds a non-empty string, so
    ''' without config a caller must set the property before querying.
    ''' </summary>
    Public Sub New()
        If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so that a value can sit inside a '...' literal, so a'b becomes a''b; a
    ''' null value becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Public Function VerifyData(TablaTipoPercepcion As DataTable) As Boolean
        Dim sql As New StringBuilder

        If TablaTipoPercepcion IsNot Nothing Then
            If TablaTipoPercepcion.Rows.Count > 0 Then
                ' Runs as its own call first, so every row is 0 before the per-row batch, and rows
                ' the input never touches stay 0 until they are retired below.
                sql.AppendLine(String.Format("UPDATE {0} SET Estatus = 0;", _TableName))
                SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)

                sql = New StringBuilder
                For Each rowTipoPercepcion As DataRow In TablaTipoPercepcion.Rows
                    ' Column 0 is the key and column 1 the description; column 2 is read only by
                    ' the insert, where it fills Finicio.
                    sql.AppendLine(String.Format("Update {1} Set Descripcion = '{2}', Finicio ='',Ffin = '',IdEstatus = 1, Estatus = 1 where IdTipoPercepcion = '{0}';", SqlText(rowTipoPercepcion(0)), _TableName, SqlText(rowTipoPercepcion(1))))

                    sql.AppendLine(String.Format("INSERT INTO {0}( IdTipoPercepcion, Descripcion, Finicio, Ffin, IdEstatus ) ", _TableName))
                    sql.AppendLine(String.Format("Select '{1}', '{2}', '{3}', '',1 where NOT EXISTS (SELECT * FROM {0} WHERE IdTipoPercepcion = '{1}' ); ", _TableName, SqlText(rowTipoPercepcion(0)), SqlText(rowTipoPercepcion(1)), SqlText(rowTipoPercepcion(2))))
                Next
                ' Trace: a key in the input goes 0, 1, 0, 1 and ends active; a key absent from the
                ' input goes from 0 to -1 with FechaEliminado set.
                sql.AppendLine(String.Format("update {0} set Estatus = -1 , FechaEliminado = GETDATE() where Estatus = 0;", _TableName))
                sql.AppendLine(String.Format("update {0} set Estatus = 0 where Estatus = 1;", _TableName))
                sql.AppendLine("UPDATE CATALOGOS_SAT SET FECHA_ULT_ACTUALIZACION = GETDATE() WHERE TABLA_SAT = 'c_TipoPercepcion';")
                sql.AppendLine(String.Format("Update {0} set Estatus = -1 where Estatus = 1;", _TableName))
                sql.AppendLine(String.Format("Update {0} set Estatus = 1 where Estatus = 0;", _TableName))
            End If
        End If
        SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)

        Return True
    End Function
    Public Function GetCatalogo() As DataTable
        Dim sql As String = String.Format("Select *,IdTipoPercepcion + ' - ' + Descripcion Clave,'{1}' Buscador from {0} ", _TableName, "* " + "BUSCAR CLAVE O DESCRIPCION")

        Return SqlHelper.ExecuteDatatable(sql, ConnectionString)

    End Function

End Class
End Namespace
