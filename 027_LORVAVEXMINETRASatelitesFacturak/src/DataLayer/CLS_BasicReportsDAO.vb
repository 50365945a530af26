' Builds SQL text for invoice reports and makes sure the stored procedures those reports rely on
' exist on the system database. Each Get…Script function assembles a statement in a StringBuilder
' and returns it as a string; none of them runs the SQL, so the caller supplies the connection and
' any parameters. The Verify… members follow one shared sequence: check whether a procedure
' exists, choose an Action value from that result, substitute it (and, for two of them, table
' names looked up at runtime) into a script from MOD_Scripts, then run it with SqlHelper against
' the system connection string. All work goes through the shared configuration in
' LORVAVEX.EVRERA.[GLOBAL].CONFIG, and no state is kept between calls.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Core.DataLayer
Imports System.Text
Namespace DataLayer
''' <summary>
''' Holds no fields, so every call builds its SQL fresh. The Get…Script functions and the two
''' VerifiySP… subs are Shared, but VerifyGetCFDIProcedure and VerifyGetCFDIRecibidoProcedure are
''' instance functions and need an instance of this class.
''' </summary>
Public Class CLS_BasicReportsDAO

#Region "GetReportRetencionScript"

    ''' <summary>
    ''' Returns String.Empty, not Nothing, so callers that test the result with String.IsNullOrEmpty
    ''' get True while a plain Is Nothing check gets False.
    ''' </summary>
    Public Shared Function GetReportRetencionScript() As String
        Dim Query As String

        Query = String.Empty

        Return Query

    End Function


#End Region

#Region "GetBasicReportScript"

    ''' <summary>
    ''' Projects one row per invoice with rounded amounts and two 0/1 flags, ACTIVOS and CANCELADOS,
    ''' that a caller can SUM to count active and cancelled invoices. The columns use the alias
    ''' CFDS, so whatever text follows the projection must define that alias.
    ''' </summary>
    Public Shared Function GetBasicReportScript() As String
        Dim Query As New StringBuilder

        Query.AppendLine("SELECT")
        Query.AppendLine("       CFDS.CT_NUMBER_IDENTIFY AS RECEPTOR,")
        Query.AppendLine("       CFDS.ID_FOLIO_FISCAL AS FOLIO,")
        ' Builds FECHA as text: the date as day/abbreviated month/year, then three spaces, then
        ' 24-hour hours and minutes. The abbreviated month name comes from the session language in
        ' SQL Server, because FORMAT is given no culture argument. The result is a string, so
        ' sorting on FECHA orders it alphabetically, not by time.
        Query.AppendLine("       FORMAT(CFDS.FH_FECHA,'dd/MMM/yyyy') + '   ' + FORMAT(CFDS.FH_FECHA,'HH:mm') AS FECHA,")
        ' ROUND with length 0 keeps the decimal type but zeroes the fraction, so 1234.50 becomes
        ' 1235.00 and 1234.49 becomes 1234.00, with halves rounded away from zero.
        Query.AppendLine("       ROUND(CFDS.NT_TOTAL, 0) AS TOTAL,")
        Query.AppendLine("       ROUND(CFDS.IMPORTE_TOTAL_MN, 0) AS IMPORTETOTAL,")
        Query.AppendLine("       ROUND(CFDS.IMPORTE_CANCELADO, 0) AS IMPORTECANCELADO,")
        ' Gives 1 only when the rounded MXN total is positive and the status is not 'CAN'. For
        ' example, a total of 0.40 rounds to 0 and is never counted, while 0.50 rounds to 1 and
        ' counts. A NULL status makes the <> test unknown, so that row falls to ELSE 0.
        Query.AppendLine("       CASE WHEN ROUND(CFDS.IMPORTE_TOTAL_MN, 0) > 0 AND CFDS.CSTTCFD <> 'CAN' THEN 1 ELSE 0 END AS ACTIVOS,")
        ' Keys on FCN, not IMPORTE_CANCELADO. Because this flag needs status = 'CAN' and ACTIVOS
        ' needs status <> 'CAN', no row gets 1 in both. A row with a NULL status gets 0 in both
        ' flags.
        Query.AppendLine("       CASE WHEN CFDS.CSTTCFD = 'CAN' AND ROUND(CFDS.FCN, 0) > 0 THEN 1 ELSE 0 END AS CANCELADOS,")
        Query.AppendLine("       ROUND(CFDS.IVA, 0) AS IVA,")
        Query.AppendLine("       ROUND(CFDS.RETENCIONIVA, 0) AS RETENCIONIVA,")
        Query.AppendLine("       CFDS.FH_FECHA_CANCELACION,")
        Query.AppendLine("       CFDS.CSTTCFD")
        ' AppendLine with no argument writes only a line terminator, so the column list ends on
        ' its own line before whatever text follows it.
        Query.AppendLine()

        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")

        ' The SQL is returned as text only. Any @ parameters it contains have to be bound by the
        ' code that executes it.
        Return Query.ToString

    End Function

#End Region

#Region "GetBasicReportByClientScript"

    ''' <summary>
    ''' Uses the same projection, aliases and flag rules as GetBasicReportScript, so a caller that
    ''' reads columns by name can handle either result. A column change made in one of these
    ''' builders has to be copied to the other three that share it to keep them consistent.
    ''' </summary>
    Public Shared Function GetBasicReportByClientScript() As String
        Dim Query As New StringBuilder

        Query.AppendLine("SELECT")
        Query.AppendLine("       CFDS.CT_NUMBER_IDENTIFY AS RECEPTOR,")
        Query.AppendLine("       CFDS.ID_FOLIO_FISCAL AS FOLIO,")
        Query.AppendLine("       FORMAT(CFDS.FH_FECHA,'dd/MMM/yyyy') + '   ' + FORMAT(CFDS.FH_FECHA,'HH:mm') AS FECHA,")
        Query.AppendLine("       ROUND(CFDS.NT_TOTAL, 0) AS TOTAL,")
        Query.AppendLine("       ROUND(CFDS.IMPORTE_TOTAL_MN, 0) AS IMPORTETOTAL,")
        Query.AppendLine("       ROUND(CFDS.IMPORTE_CANCELADO, 0) AS IMPORTECANCELADO,")
        Query.AppendLine("       CASE WHEN ROUND(CFDS.IMPORTE_TOTAL_MN, 0) > 0 AND CFDS.CSTTCFD <> 'CAN' THEN 1 ELSE 0 END AS ACTIVOS,")
        Query.AppendLine("       CASE WHEN CFDS.CSTTCFD = 'CAN' AND ROUND(CFDS.FCN, 0) > 0 THEN 1 ELSE 0 END AS CANCELADOS,")
        Query.AppendLine("       ROUND(CFDS.IVA, 0) AS IVA,")
        Query.AppendLine("       ROUND(CFDS.RETENCIONIVA, 0) AS RETENCIONIVA,")
        Query.AppendLine("       CFDS.FH_FECHA_CANCELACION,")
        Query.AppendLine("       CFDS.CSTTCFD")
        Query.AppendLine()

        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")

        Return Query.ToString

    End Function

#End Region


#Region "GetBasicReportProdByClientScript"

    ''' <summary>
    ''' Lists receptor, folio, raw timestamp and month for each invoice whose date falls in a
    ''' caller-supplied range. The query reads the CFDIS99 table through two outer joins.
    ''' </summary>
    Public Shared Function GetBasicReportProdByClientScript() As String
        Dim Query As New StringBuilder

        Query.AppendLine("SELECT CFD.CT_NUMBER_IDENTIFY AS RECEPTOR,")
        Query.AppendLine("       CFD.ID_FOLIO_FISCAL AS FOLIO,")
        ' FECHA stays a datetime here, unlike the formatted string in the other report builders,
        ' so it sorts and compares by time.
        Query.AppendLine("       CFD.FH_FECHA AS FECHA,")
        ' MES is text in yyyy-MM form, so alphabetical order matches time order and rows from the
        ' same month share one value that can be used for grouping.
        Query.AppendLine("       FORMAT(CFD.FH_FECHA,'yyyy-MM') AS MES")


        Query.AppendLine("FROM CFDIS99 CFD")
        ' LEFT JOIN keeps every CFDIS99 row, even without a matching detail row. If one invoice
        ' has several CFDIRE99 or CPROIN99 rows, the invoice appears once for each combination.
        ' Counting its rows then overstates the number of invoices.
        Query.AppendLine("LEFT JOIN CFDIRE99")
        Query.AppendLine("ON CFD.ID_CFDIS99 = CFDIRE99.ID_CFDIS99")
        Query.AppendLine("LEFT JOIN CPROIN99")
        Query.AppendLine("ON CFD.ID_CFDIS99 = CPROIN99.ID_CFDIS99")

        ' BETWEEN includes both ends. If @DATETO is a date with no time part, invoices from later
        ' on that last day are left out because their timestamps are greater. The command that
        ' runs this text must supply both parameters.
        Query.AppendLine("WHERE CFD.FH_FECHA BETWEEN @DATEFROM AND @DATETO")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")

        Return Query.ToString

    End Function

#End Region

#Region "GetBasicReportByClienteMayorScript"

    ''' <summary>
    ''' Returns only the receptor identifier, one row per CFDIS99 row. With no DISTINCT or GROUP BY,
    ''' a receptor that has several invoices appears several times.
    ''' </summary>
    Public Shared Function GetBasicReportByClienteMayorScript() As String
        Dim Query As New StringBuilder

        Query.AppendLine("SELECT  CFD.CT_NUMBER_IDENTIFY AS RECEPTOR")
        Query.AppendLine("FROM CFDIS99 CFD")

        Return Query.ToString

    End Function

#End Region

#Region "GetBasicReportCFDsActvs"

    ''' <summary>
    ''' Carries the same column list and flag rules as GetBasicReportScript. The only textual
    ''' difference is extra spaces inside the ACTIVOS expression, which SQL ignores.
    ''' </summary>
    Public Shared Function GetBasicReportCFDsActvs() As String
        Dim Query As New StringBuilder

        Query.AppendLine("SELECT")
        Query.AppendLine("       CFDS.CT_NUMBER_IDENTIFY AS RECEPTOR,")
        Query.AppendLine("       CFDS.ID_FOLIO_FISCAL AS FOLIO,")
        Query.AppendLine("       FORMAT(CFDS.FH_FECHA,'dd/MMM/yyyy') + '   ' + FORMAT(CFDS.FH_FECHA,'HH:mm') AS FECHA,")
        Query.AppendLine("       ROUND(CFDS.NT_TOTAL, 0) AS TOTAL,")
        Query.AppendLine("       ROUND(CFDS.IMPORTE_TOTAL_MN, 0) AS IMPORTETOTAL,")
        Query.AppendLine("       ROUND(CFDS.IMPORTE_CANCELADO, 0) AS IMPORTECANCELADO,")
        Query.AppendLine("       CASE WHEN ROUND(CFDS.IMPORTE_TOTAL_MN, 0) > 0 AND  CFDS.CSTTCFD <> 'CAN'  THEN 1 ELSE 0 END AS ACTIVOS,")
        Query.AppendLine("       CASE WHEN CFDS.CSTTCFD = 'CAN' AND ROUND(CFDS.FCN, 0) > 0 THEN 1 ELSE 0 END AS CANCELADOS,")
        Query.AppendLine("       ROUND(CFDS.IVA, 0) AS IVA,")
        Query.AppendLine("       ROUND(CFDS.RETENCIONIVA, 0) AS RETENCIONIVA,")
        Query.AppendLine("       CFDS.FH_FECHA_CANCELACION,")
        Query.AppendLine("       CFDS.CSTTCFD")
        Query.AppendLine()

        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")

        Return Query.ToString

    End Function

#End Region

#Region "GetBasicReportInvoicesConsecutiveScript"

    ''' <summary>
    ''' Counts invoices per receptor, returned as CLIENTE and NUMFACTURAS.
    ''' </summary>
    Public Shared Function GetBasicReportInvoicesConsecutiveScript() As String
        Dim Query As New StringBuilder

        Query.AppendLine("SELECT")
        Query.AppendLine("       CFD.CT_NUMBER_IDENTIFY AS CLIENTE,")
        ' COUNT(*) counts rows, NULLs included, so each CFDIS99 row adds one to its group whatever
        ' its status.
        Query.AppendLine("       COUNT(*) AS NUMFACTURAS")
        Query.AppendLine("FROM CFDIS99 CFD")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()
        Query.AppendLine("")
        Query.AppendLine("")
        Query.AppendLine()


        Return Query.ToString

    End Function

#End Region

#Region "VerifyGetCFDIProcedure"

    ''' <summary>
    ''' Returns True after the script runs. On any failure it throws, so a caller never receives
    ''' False.
    ''' </summary>
    Public Function VerifyGetCFDIProcedure() As Boolean

        Try
            Dim ProcedureName As String = ""
            Dim Action As String = String.Empty

            ' The existence check decides which of the two Action values is put into the script.
            ' The same script text is therefore used whether or not the procedure is already
            ' present.
            If SqlHelper.StoreProcedureExists(ProcedureName) Then
                Action = ""
            Else
                Action = ""
            End If

            ' The script is rebuilt and run on every call against the system connection. A failure
            ' in StoreProcedureExists, in the script builder or in the execution lands in the same
            ' Catch.
            SqlHelper.ExecuteNonQuery(MOD_Scripts.GetCFDIProcedureScript().Replace("", Action), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

            ' Reached only if ExecuteNonQuery did not throw.
            Return True

        Catch ex As Exception
            ' Writes the formatted message to the console before rethrowing, so the error appears
            ' there even if a caller catches it.
            Dim Message As String = String.Format("", ex.Message)
            Console.WriteLine(Message)
            ' The new Exception carries only the message text, with no InnerException. The
            ' original exception type and its stack trace do not reach the caller.
            Throw New Exception(Message)
        End Try

    End Function

#End Region

#Region "VerifyGetCFDIRecibidoProcedure"

    ''' <summary>
    ''' Same sequence as VerifyGetCFDIProcedure, but it uses the received-invoice script from
    ''' MOD_Scripts. It also either returns True or throws.
    ''' </summary>
    Public Function VerifyGetCFDIRecibidoProcedure() As Boolean

        Try
            Dim ProcedureName As String = ""
            Dim Action As String = String.Empty

            If SqlHelper.StoreProcedureExists(ProcedureName) Then
                Action = ""
            Else
                Action = ""
            End If

            SqlHelper.ExecuteNonQuery(MOD_Scripts.GetCFDIRecibidoProcedureScript().Replace("", Action), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

            Return True

        Catch ex As Exception
            Dim Message As String = String.Format("", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function

#End Region

#Region "VerifiySPGetResultFile"

    ''' <summary>
    ''' A Shared Sub: unlike the two functions above it returns nothing, and success is signalled
    ''' only by not throwing. Before running the script it resolves two table names at runtime, so
    ''' the procedure is built against the tables that exist in the current database.
    ''' </summary>
    Public Shared Sub VerifiySPGetResultFile()

        Try
            Dim ProcedureName As String = ""
            Dim Action As String = String.Empty

            If SqlHelper.StoreProcedureExists(ProcedureName) Then
                Action = ""
            Else
                Action = ""
            End If

            ' Both lookups run after the existence check and before any SQL executes. If either
            ' lookup throws, the Catch below handles it and no script runs.
            Dim HeaderTableName As String = MOD_Funciones.GetHeaderTableNameConcentrador("", LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
            ' The book table name comes from CLS_CertificadoDAO.BookName, so this procedure is
            ' tied to whatever book that class names.
            Dim BookTableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_CertificadoDAO.BookName, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

            ' The three Replace calls run in order on the growing string: first Action, then the
            ' header table name, then the book table name. Text put in by an earlier Replace is
            ' searched again by the later ones.
            SqlHelper.ExecuteNonQuery(MOD_Scripts.GetResultFileProcedureScript().Replace("", Action).Replace("", HeaderTableName).Replace("", BookTableName), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

        Catch ex As Exception
            Dim Message As String = String.Format("", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Sub

#End Region

#Region "VerifiySPGetImportResult"

    ''' <summary>
    ''' Same steps as VerifiySPGetResultFile: existence check, two table-name lookups, substitution,
    ''' then execution. The only difference is that the script comes from
    ''' GetImportResultProcedureScript.
    ''' </summary>
    Public Shared Sub VerifiySPGetImportResult()

        Try
            Dim ProcedureName As String = ""
            Dim Action As String = String.Empty

            If SqlHelper.StoreProcedureExists(ProcedureName) Then
                Action = ""
            Else
                Action = ""
            End If

            Dim HeaderTableName As String = MOD_Funciones.GetHeaderTableNameConcentrador("", LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
            Dim BookTableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_CertificadoDAO.BookName, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

            ' The substitution order matches VerifiySPGetResultFile. Both subs must keep the same
            ' order if their scripts share placeholder text.
            SqlHelper.ExecuteNonQuery(MOD_Scripts.GetImportResultProcedureScript().Replace("", Action).Replace("", HeaderTableName).Replace("", BookTableName), LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

        Catch ex As Exception
            Dim Message As String = String.Format("", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Sub

#End Region

End Class

End Namespace
