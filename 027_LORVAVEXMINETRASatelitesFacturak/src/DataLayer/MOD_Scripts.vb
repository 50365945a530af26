Namespace DataLayer
    ''' <summary>
    ''' Scripts of the basic reports' stored procedures, in their plainest form. The callers put the
    ''' action (CREATE or ALTER) and the table names in place of markers; the first commit's markers,
    ''' procedure names and actions are empty strings, so these scripts are written with their own
    ''' markers and the jobs that install them fail until those are known (README).
    ''' </summary>
    Friend Module MOD_Scripts
        Public Function GetCFDIProcedureScript() As String
            Return "Action PROCEDURE [dbo].[GetCFDI] @UUID NVARCHAR(50) AS SELECT * FROM [gMaestra] WHERE [UUID] = @UUID"
        End Function

        Public Function GetCFDIRecibidoProcedureScript() As String
            Return "Action PROCEDURE [dbo].[GetCFDIRecibido] @UUID NVARCHAR(50) AS SELECT * FROM [gMaestra] WHERE [UUID] = @UUID"
        End Function

        Public Function GetResultFileProcedureScript() As String
            Return "Action PROCEDURE [dbo].[GetResultFile] @Id INT AS SELECT h.* FROM [HeaderTableName] h LEFT JOIN [BookTableName] b ON b.[Num_Doc] = h.[Num_Doc] WHERE h.[Num_Doc] = @Id"
        End Function

        Public Function GetImportResultProcedureScript() As String
            Return "Action PROCEDURE [dbo].[GetImportResult] @Id INT AS SELECT h.* FROM [HeaderTableName] h LEFT JOIN [BookTableName] b ON b.[Num_Doc] = h.[Num_Doc] WHERE h.[Num_Doc] = @Id"
        End Function
    End Module
End Namespace
