' Pushes caller rows into the CFDITipoComprobante table through its staging table, and reads the
' table back. The constructor takes the connection string from the global configuration, and both
' methods run through SqlHelper with it.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDITipoComprobanteDAL
        Private tableName As String = "CFDITipoComprobante"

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
        ''' Column 0 keys the staging insert and goes to the sync procedure unchanged, while column
        ''' 1 has its single quotes doubled. The batch then copies Id and Descripcion into the main
        ''' table, empties staging, logs and reseeds both tables. A null or empty table still sends
        ''' the empty script, and True is returned.
        ''' </summary>
        Public Function VerifyData(ByVal TablaTipoComprobante As DataTable) As Boolean
            Dim query As New StringBuilder

            If (Not TablaTipoComprobante Is Nothing) AndAlso (TablaTipoComprobante.Rows.Count > 0) Then
                For Each row As DataRow In TablaTipoComprobante.Rows
                    query.AppendLine(String.Format("INSERT INTO {0}new (Id, Descripcion) VALUES (@{0}{1}@)", tableName, row(0)))
                    query.AppendLine(String.Format("EXEC dbo.sp_cfdi_sincronizar_tipocomprobante '{0}', '{1}', @{1}, '{2}'", [GLOBAL].gUsuario.Iniciales, row(0), row(1).ToString().Replace("'", "''")))
                Next

                query.AppendLine(String.Format("INSERT INTO {0} (Id, Descripcion) SELECT Id, Descripcion FROM {0}new", tableName))
                query.AppendLine(String.Format("DELETE FROM {0}new", tableName))
                query.AppendLine("EXEC dbo.LogIt")
                query.AppendLine(String.Format("EXEC Reseed {0}", tableName))
                query.AppendLine(String.Format("EXEC Reseed {0}New", tableName))
            End If

            DataAccess.SqlHelper.ExecuteNonQuery(query.ToString(), Me.ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Reads Id and Descripcion with NOLOCK, sorted by id.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT Id, Descripcion FROM {0} WITH(NOLOCK) ORDER BY {1}", tableName, "id"), Me.ConnectionString)
        End Function
    End Class
End Namespace
