' Synchronizes the CFDIRegimenFiscal table from caller rows through its staging table and reads it
' back. The constructor seeds ConnectionString from the global configuration, and both methods
' send their SQL through SqlHelper with it.
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDIRegimenFiscalDAL
        Private tableName As String = "CFDIRegimenFiscal"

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
        ''' Convert.ToString turns a DBNull or Nothing cell into an empty string before its quotes
        ''' are doubled, so null columns 0 to 3 reach the sync procedure as empty literals. After
        ''' the loop, four staging columns are copied into the main table, staging is cleared,
        ''' logging runs and both tables are reseeded. An empty or null DataTable still sends the
        ''' empty script and returns True.
        ''' </summary>
        Public Function VerifyData(ByVal TablaRegimenFiscal As DataTable) As Boolean
            Dim query As New StringBuilder

            If (Not TablaRegimenFiscal Is Nothing) AndAlso (TablaRegimenFiscal.Rows.Count > 0) Then
                For Each row As DataRow In TablaRegimenFiscal.Rows
                    query.AppendLine(String.Format("INSERT INTO {0}new (Id, ClaveSAT, Descripcion, Persona) VALUES (@{0}{1}@)", tableName, row(0)))
                    query.AppendLine(String.Format("EXEC dbo.sp_CFDI_Sincronizar_RegimenFiscal '{0}', '{1}', @{1}, '{2}', '{3}', '{4}'", [GLOBAL].gUsuario.Iniciales, Convert.ToString(row(0)).Replace("'", "''"), Convert.ToString(row(1)).Replace("'", "''"), Convert.ToString(row(2)).Replace("'", "''"), Convert.ToString(row(3)).Replace("'", "''")))
                Next

                query.AppendLine(String.Format("INSERT INTO {0} (Id, ClaveSAT, Descripcion, Persona) SELECT Id, ClaveSAT, Descripcion, Persona FROM {0}new", tableName))
                query.AppendLine(String.Format("DELETE FROM {0}new", tableName))
                query.AppendLine("EXEC dbo.LogIt")
                query.AppendLine(String.Format("EXEC Reseed {0}", tableName))
                query.AppendLine(String.Format("EXEC Reseed {0}New", tableName))
            End If

            DataAccess.SqlHelper.ExecuteNonQuery(query.ToString(), Me.ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' NOLOCK read of four columns, ordered by id.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT id, ClaveSAT, Descripcion, Persona FROM {0} WITH(NOLOCK) ORDER BY {1}", tableName, "id"), Me.ConnectionString)
        End Function
    End Class
End Namespace
