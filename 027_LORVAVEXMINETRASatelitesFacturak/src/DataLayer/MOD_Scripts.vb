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

        ' The signature cycles' report queries (CLS_BasicReportsBAL.ReporteBaseFirmasDeFacturasRecibidas*):
        ' the RFCs of the cycle's received invoices, with the area and department the reports ask
        ' for. The caller puts the tables and the cycle in place of the bracketed markers.
        Private Const CICLO_FROM As String = " FROM [FirmasFacturasRecibidas_FACTURAS] f INNER JOIN [HCFD_FACTURAS] c ON c.[UUID] = f.[UUID] WHERE f.[IdCiclo] = [ID_CICLO_EJERCICIO]"
        Private Const CICLO_FISC As String = ", CASE WHEN EXISTS (SELECT 1 FROM [HFISC_FACTURAS] s WHERE s.[RFC] = f.[RFC]) THEN 1 ELSE 0 END AS [FISC]"

        ''' <summary>Every RFC of the cycle, marked when it is in the EFOS and the FISC histories.</summary>
        Public Function GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasAnuales_CICLO() As String
            Return "SELECT DISTINCT f.[RFC], f.[AREA], f.[DEPARTAMENTO], CASE WHEN EXISTS (SELECT 1 FROM [HEFOS_FACTURAS] e WHERE e.[RFC] = f.[RFC]) THEN 1 ELSE 0 END AS [EFOS]" & CICLO_FISC & CICLO_FROM
        End Function

        ''' <summary>Every RFC of the cycle, marked when it is in the FISC history.</summary>
        Public Function GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasGenerales_CICLO() As String
            Return "SELECT DISTINCT f.[RFC], f.[AREA], f.[DEPARTAMENTO]" & CICLO_FISC & CICLO_FROM
        End Function

        ''' <summary>The RFCs of the cycle whose invoices hold signatures.</summary>
        Public Function GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasFirmadas_CICLO() As String
            Return "SELECT DISTINCT f.[RFC], f.[AREA], f.[DEPARTAMENTO]" & CICLO_FROM & " AND EXISTS (SELECT 1 FROM [HFIRMAS_FACTURAS] h WHERE h.[UUID] = f.[UUID])"
        End Function

        ''' <summary>The RFCs of the cycle with an invoice that lacks one of the signatures (book Firma).</summary>
        Public Function GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasPorRealizar_CICLO() As String
            Return "SELECT DISTINCT f.[RFC], f.[AREA], f.[DEPARTAMENTO]" & CICLO_FISC & CICLO_FROM &
                " AND EXISTS (SELECT 1 FROM [Firmas] r WHERE NOT EXISTS (SELECT 1 FROM [HFIRMAS_FACTURAS] h WHERE h.[UUID] = f.[UUID] AND h.[IdFirma] = r.[Num_Doc]))"
        End Function
    End Module
End Namespace
