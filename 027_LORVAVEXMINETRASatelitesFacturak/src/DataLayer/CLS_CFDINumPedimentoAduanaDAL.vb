' Pushes caller rows into the CFDINumPedimentoAduana table through its staging twin and reads the
' table back. The constructor takes the connection string from the global configuration, and both
' methods use it through SqlHelper.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDINumPedimentoAduanaDAL
        Private tableName As String = "CFDINumPedimentoAduana"

        Public Sub New()
            If Not [GLOBAL].CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                End If
            End If
        End Sub

        Private ConnStr As String
        Public Property ConnectionString() As String
            Get
                Return ConnStr
            End Get
            Set(ByVal value As String)
                ConnStr = value
            End Set
        End Property

        ''' <summary>
        ''' Column 0 keys the staging insert, and columns 0 to 3 go to the sync procedure with
        ''' single quotes doubled. The batch then copies all eight staging columns into the main
        ''' table, clears staging, logs and reseeds both tables. A null or empty DataTable still
        ''' sends the empty script, and the method returns True.
        ''' </summary>
        Public Function VerifyData(ByVal TablaNumPedimentoAduana As DataTable) As Boolean
            Dim query As New StringBuilder

            If (Not TablaNumPedimentoAduana Is Nothing) AndAlso (TablaNumPedimentoAduana.Rows.Count > 0) Then
                For Each row As DataRow In TablaNumPedimentoAduana.Rows
                    query.AppendLine(String.Format("INSERT INTO {0}new (id, ClaveSAT, Anio, Aduana, Patente, Ejercicio, Cantidad, Importe) VALUES (@{0}{1}@)", tableName, row(0).ToString().Replace("'", "''")))
                    query.AppendLine(String.Format("EXEC dbo.sp_cfdi_Sincronizar_NumPedimentoAduanas '{0}', '{1}', @{1}, '{2}', '{3}', '{4}'", [GLOBAL].gUsuario.Iniciales, row(0).ToString().Replace("'", "''"), row(1).ToString().Replace("'", "''"), row(2).ToString().Replace("'", "''"), row(3).ToString().Replace("'", "''")))
                Next

                query.AppendLine(String.Format("INSERT INTO {0} (id, ClaveSAT, Anio, Aduana, Patente, Ejercicio, Cantidad, Importe) SELECT id, ClaveSAT, Anio, Aduana, Patente, Ejercicio, Cantidad, Importe FROM {0}new", tableName))
                query.AppendLine(String.Format("DELETE FROM {0}new", tableName))
                query.AppendLine("EXEC dbo.LogIt")
                query.AppendLine(String.Format("EXEC Reseed {0}", tableName))
                query.AppendLine(String.Format("EXEC Reseed {0}New", tableName))
            End If

            DataAccess.SqlHelper.ExecuteNonQuery(query.ToString(), Me.ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' NOLOCK skips waiting on other sessions' locks, and rows come back ordered by id.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT id, Anio, Aduana, Patente, Ejercicio, Cantidad, Importe FROM {0} WITH(NOLOCK) ORDER BY {1}", tableName, "id"), Me.ConnectionString)
        End Function
    End Class
End Namespace
