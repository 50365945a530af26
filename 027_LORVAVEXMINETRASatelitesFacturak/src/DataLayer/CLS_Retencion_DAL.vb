' Stores the state of withholding ("retención") documents in an eBook header table, and maintains
' the database objects that the table's report depends on. AlterRetencionesTable adds four text
' columns if they are absent. UpdateStatusGenerado writes those same columns, so on a table that
' lacks them the alter has to run first. Both status updates collect column/value pairs from a
' BaseRetencionEntity and pass them to Functions.UpdateinBook, keyed by the entity's BookId and
' Id. Physical table names are resolved at run time through CLS_MAESTRA.GetHeaderTableName. The
' stored procedure is either recreated from an embedded resource or only emitted as ALTER text.
Imports System.Text
Imports CFDLib.Entities.Retenciones
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Public Class CLS_Retencion_DAL
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book name passed to CLS_Book.GetId. AlterRetencionesTable resolves its table from the same
    ''' literal.
    ''' </summary>
    Public Const BookName As String = "Retencion_Captura"
    ''' <summary>
    ''' Key given to GetHeaderTableName to find the table the report procedure reads, which is not
    ''' the key BookName uses.
    ''' </summary>
    Public Const rptFctrkRetencion As String = "rptFctrkRetencion"
    Public Const spFctrkRetencion As String = "SP_Fctrk_Retencion"

    Sub New()
        ' With no configuration, or an empty system connection string, the instance gets an empty
        ' string rather than Nothing.
        ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, String.Empty)
    End Sub

    Public Sub AlterRetencionesTable()
        Try
            ' This local shadows the class constant and holds the resolved physical table name,
            ' which becomes {0} in each statement.
            Dim BookName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName("Retencion_Captura")
            ' {0} is the table and {1} is the column. The sys.columns check makes every statement
            ' idempotent, so rerunning the method skips columns that already exist instead of
            ' failing on a duplicate ADD.
            Const sAlterFormat As String = "IF NOT EXISTS(SELECT 1 FROM sys.columns WHERE Name = N'{1}' AND Object_ID = Object_ID(N'{0}')) ALTER TABLE {0} ADD [{1}] [varchar](1024) NULL"

            ''SATSelloFinal
            SqlHelper.ExecuteNonQuery(String.Format(sAlterFormat, BookName, "SATSelloFinal").ToString(), [GLOBAL].CONFIG.SystemConnectionString)

            ''SATSello
            SqlHelper.ExecuteNonQuery(String.Format(sAlterFormat, BookName, "SATSello").ToString(), [GLOBAL].CONFIG.SystemConnectionString)

            ''CertificadoNo
            SqlHelper.ExecuteNonQuery(String.Format(sAlterFormat, BookName, "CertificadoNo").ToString(), [GLOBAL].CONFIG.SystemConnectionString)

            ''SATSelloDigital
            SqlHelper.ExecuteNonQuery(String.Format(sAlterFormat, BookName, "SATSelloDigital").ToString(), [GLOBAL].CONFIG.SystemConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites Serie, Folio, the status flags, the stamp data and the dates on the row with the
    ''' entity's Id, and returns the Int32 that UpdateinBook gives back.
    ''' </summary>
    Public Function UpdateStatusGenerado(operationInfo As BaseRetencionEntity) As Int32

        Dim valueList As New List(Of CLS_FieldValues)
        With operationInfo
            valueList.Add(New CLS_FieldValues("Serie", .Serie))
            valueList.Add(New CLS_FieldValues("Folio", .FolioInt))
            ' IIf turns each Boolean into 1 or 0 for a column tagged as bit.
            ' UpdateEstatusCancelado instead passes the Boolean itself, tagged btBoolean.
            valueList.Add(New CLS_FieldValues("EstatusGenerado", IIf(.IsGenerated, 1, 0), ModEnums.FieldType.btBit))
            valueList.Add(New CLS_FieldValues("EstatusCancelado", IIf(.IsCancelled, 1, 0), ModEnums.FieldType.btBit))
            valueList.Add(New CLS_FieldValues("SATUUID", .UUID))
            valueList.Add(New CLS_FieldValues("CertificadoNo", .Cert))
            valueList.Add(New CLS_FieldValues("NumCert", .NumCert))
            valueList.Add(New CLS_FieldValues("SATSello", .Sello))
            ' The SATSelloFinal column receives the entity's XML, not a seal value.
            valueList.Add(New CLS_FieldValues("SATSelloFinal", .XML))
            ' Dates are turned into text with CStr and tagged btDate, so UpdateinBook receives
            ' strings for both date columns.
            valueList.Add(New CLS_FieldValues("SATFecha", CStr(.FechaExp), ModEnums.FieldType.btDate))
            valueList.Add(New CLS_FieldValues("FechaStatusGenerado", CStr(.FechaTimbrado), ModEnums.FieldType.btDate))
            valueList.Add(New CLS_FieldValues("SATSelloDigital", .SelloSAT))
            valueList.Add(New CLS_FieldValues("SATCertificado", .CertificadoSAT))
        End With

        UpdateStatusGenerado = Functions.UpdateinBook(operationInfo.BookId, valueList, Nothing, operationInfo.Id, ConnectionString)

    End Function
    ''' <summary>
    ''' Touches only the cancellation date and flag and leaves every other column on the row
    ''' unchanged. The bare Throw rethrows with the original stack.
    ''' </summary>
    Public Function UpdateEstatusCancelado(operationInfo As BaseRetencionEntity) As Int32
        Try
            Dim valueList As New List(Of CLS_FieldValues)
            With operationInfo
                valueList.Add(New CLS_FieldValues("FechaStatusCancelado", CStr(.CancelledOn), ModEnums.FieldType.btDate))
                valueList.Add(New CLS_FieldValues("EstatusCancelado", .IsCancelled, ModEnums.FieldType.btBoolean))
            End With

            UpdateEstatusCancelado = Functions.UpdateinBook(operationInfo.BookId, valueList, Nothing, operationInfo.Id, ConnectionString)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Drops the report procedure if it exists, then creates it again from the embedded script. The
    ''' drop has to come first so the create does not collide with an existing procedure.
    ''' </summary>
    Public Sub ExecuteScript_SP_Retencion()
        Try
            Dim bookId = New eBook.BusinessLayer.CLS_Book().GetId(BookName)
            ' Resolved under the report key, and this name replaces the placeholder in the
            ' resource script.
            Dim BookTable = New CLS_MAESTRA() With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}.GetHeaderTableName(rptFctrkRetencion)

            SqlHelper.ExecuteNonQuery(String.Format("IF OBJECT_ID('{0}') IS NOT NULL DROP PROCEDURE {0}", spFctrkRetencion), [GLOBAL].CONFIG.SystemConnectionString, 999)
            ' Replace is literal and case-sensitive, so only the exact text "[Retencion_Captura]"
            ' in the resource is swapped for the real table.
            SqlHelper.ExecuteNonQuery(My.Resources.SP_Fctrk_Retencion.Replace("[Retencion_Captura]", BookTable), [GLOBAL].CONFIG.SystemConnectionString, 999)
        Catch ex As Exception
            ' Only the original message survives, wrapped in a new Exception after it is echoed to
            ' the console.
            Dim text = String.Format("Error Ejecutando el Script de la Factura. Mensaje: {0}", ex.Message)
            Console.WriteLine(text)
            Throw New Exception(text)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the procedure script as text without executing it. Because it uses ALTER, the
    ''' procedure must already exist where the script is run.
    ''' </summary>
    Public Shared Function getRetencionEmitidaScript(conString As String) As String
        Dim bookId = New eBook.BusinessLayer.CLS_Book().GetId(BookName)
        Dim BookTable = New CLS_MAESTRA() With {.ConnectionString = conString}.GetHeaderTableName(rptFctrkRetencion)

        ' The constructor seeds the first line without a newline, and the AppendLine() that
        ' follows ends it.
        Dim sb As New StringBuilder("-- =============================================")
        sb.AppendLine()
        sb.AppendLine("-- Reporte: RptFctrkRetencion")
        sb.AppendLine()
        sb.AppendLine("-- =============================================")
        ' The book id appears only inside a SQL comment header.
        sb.AppendLine(String.Format("-- Id Libro: {0}", bookId))
        sb.AppendLine()
        sb.AppendLine("ALTER  PROCEDURE [dbo].[" & spFctrkRetencion & "]")
        sb.AppendLine("	@Id int")
        sb.AppendLine("AS")
        sb.AppendLine("BEGIN")
        sb.AppendLine("	SET NOCOUNT ON;")
        sb.AppendLine("	SELECT	r.Serie,")
        sb.AppendLine("			r.Folio,")
        sb.AppendLine("			r.Id as IdOperacion,")
        sb.AppendLine("			r.SATUUID as FolioFiscal,")
        sb.AppendLine("			r.SATFecha as FechaEmision,")
        sb.AppendLine("			r.MontoTotalOperacion as Total")
        sb.AppendLine(String.Format("	-- Libro: {0}", BookName))
        sb.AppendLine(String.Format("	FROM {0} as r", BookTable))
        ' Returns the single operation whose id matches @Id, with its columns renamed for the
        ' report.
        sb.AppendLine("	WHERE r.id = @Id")
        sb.AppendLine(String.Format("	-- Fin del libro {0}", BookName))
        sb.AppendLine()
        sb.AppendLine("END")
        ' GO is a batch separator understood by client tools, not a T-SQL statement.
        sb.AppendLine("GO")

        Return sb.ToString()
    End Function

End Class
End Namespace
