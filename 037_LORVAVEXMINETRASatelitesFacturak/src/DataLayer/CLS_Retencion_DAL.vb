' Provides data access for retention documents kept in the eBOOK book named by BookName, plus
' name-only holders for other retention books. A caller can widen long text columns of the book's
' header table, reinstall the SP_Fctrk_Retencion procedure from a resource script, and write a
' document's generation or cancellation state through UpdateinBook. It can also build the report
' query text. The schema and report methods resolve table names at run time through CLS_MAESTRA,
' but the report query selects straight from the table named BookName.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums


Namespace DataLayer
    Public Class CLS_Retencion_DAL
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Used to find the header table to alter and the book id passed to the QR procedure;
        ''' getRetencionEmitidaScript also uses it verbatim as a table name.
        ''' </summary>
        Public Const BookName As String = "Retencion_Captura"
        Public Const rptFctrkRetencion As String = "rptFctrkRetencion"
        ''' <summary>
        ''' Name of the procedure that ExecuteScript_SP_Retencion drops before running the resource
        ''' script.
        ''' </summary>
        Public Const spFctrkRetencion As String = "SP_Fctrk_Retencion"
        ''' <summary>
        ''' Passed only to the two statements in ExecuteScript_SP_Retencion; the other
        ''' ExecuteNonQuery calls pass no timeout.
        ''' </summary>
        Private Const _Timeout As Integer = 999

        Public Sub New()
            MyBase.New()
            ' Falls back to an empty string when the configuration or its system connection string
            ' is missing, so construction itself does not fail on that.
            Me.ConnectionString = If(PROCNASA.GLOBAL.CONFIG Is Nothing OrElse String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString), "", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Sub
        ''' <summary>
        ''' Widens the xml, Sello, Cert and SelloSAT columns of the book's header table to
        ''' nvarchar(max), with one guarded statement per column. These are four of the values
        ''' UpdateStatusGenerado writes.
        ''' </summary>
        Public Sub AlterRetencionesTable()
            Try
                Dim oDAL As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                ' The table name is looked up with Me.ConnectionString, but the statements below
                ' run on the global system connection string. The two agree unless
                ' ConnectionString was changed after construction.
                Dim stable As String = oDAL.GetHeaderTableName(BookName)
                Dim s As String
                ' INFORMATION_SCHEMA reports nvarchar(max) as plain 'nvarchar', so the guard also
                ' matches an already widened column, and the ALTER leaves it unchanged. A missing
                ' column or another type makes the test false. The match is by table name only,
                ' and TOP 1 picks one row if several schemas have that table.
                s = String.Format(
                 "if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS" &
                 " where (table_name='{0}')and(column_name='{1}'))='nvarchar')" &
                 " begin" &
                 "      ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)" &
                 " end", stable, "xml")
                LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(s.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                s = String.Format(
                "if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS" &
                " where (table_name='{0}')and(column_name='{1}'))='nvarchar')" &
                " begin" &
                "      ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)" &
                " end", stable, "Sello")

                LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(s.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                s = String.Format(
                "if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS" &
                " where (table_name='{0}')and(column_name='{1}'))='nvarchar')" &
                " begin" &
                "      ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)" &
                " end", stable, "Cert")
                LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(s.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                s = String.Format(
                "if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS" &
                " where (table_name='{0}')and(column_name='{1}'))='nvarchar')" &
                " begin" &
                "      ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)" &
                " end", stable, "SelloSAT")
                LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(s.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Writes one document's generation result to its row, identified by BookId and Id, as 13
        ''' field values, and returns what UpdateinBook returns. Text fields go as Merge, the two
        ''' flags as Bit and the two dates as Datetime.
        ''' </summary>
        Public Function UpdateStatusGenerado(operationInfo As CFDLib.Entities.Retenciones.BaseRetencionEntity) As Integer
            Dim listaFieldValues As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
            With operationInfo
                ' Some column names differ from the properties feeding them: Folio takes FolioInt,
                ' FechaTimb takes FechaTimbrado and CertSAT takes CertificadoSAT.
                Dim oFieldValue As LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("serie", .Serie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Folio", .FolioInt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                ' Flags are written as the text '1' or '0', so IsGenerated = True gives '1'.
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("isGenerated", CStr(IIf(.IsGenerated, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bit)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("isCancelled", CStr(IIf(.IsCancelled, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bit)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("uuid", .UUID, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cert", .Cert, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCert", .NumCert, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Sello", .Sello, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("xml", .XML, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaExp", CStr(.FechaExp), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimb", CStr(.FechaTimbrado), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SelloSAT", .SelloSAT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
                oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CertSAT", .CertificadoSAT, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Merge)
                listaFieldValues.Add(oFieldValue)
            End With
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(operationInfo.BookId, listaFieldValues, Nothing, operationInfo.Id, Me.ConnectionString)
        End Function

        ''' <summary>
        ''' Updates only cancelledOn and isCancelled on the document's row and rethrows any
        ''' exception unchanged.
        ''' </summary>
        Public Function UpdateEstatusCancelado(operationInfo As CFDLib.Entities.Retenciones.BaseRetencionEntity) As Integer
            Try
                Dim listaFieldValues As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With operationInfo
                    Dim oFieldValue As LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("cancelledOn", CStr(.CancelledOn), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Datetime)
                    listaFieldValues.Add(oFieldValue)
                    ' Unlike UpdateStatusGenerado, the flag goes as CStr of a Boolean, giving
                    ' 'True' or 'False', typed Bool rather than Bit.
                    oFieldValue = New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("isCancelled", CStr(.IsCancelled), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool)
                    listaFieldValues.Add(oFieldValue)
                End With
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(operationInfo.BookId, listaFieldValues, Nothing, operationInfo.Id, Me.ConnectionString)
            Catch ex As Exception
                Throw

            End Try

        End Function

        ''' <summary>
        ''' Reinstalls SP_Fctrk_Retencion by dropping any dbo procedure of that name and then
        ''' running the resource script after pointing it at the company-info header table.
        ''' </summary>
        Public Sub ExecuteScript_SP_Retencion()
            Try
                Dim objBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim bkID As Integer = objBook.GetId(BookName)

                Dim oMaestraDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                Dim headerTable As String = oMaestraDAL.GetHeaderTableName("eFact_CompanyInfo")


                ' Types 'P' and 'PC' cover T-SQL and CLR procedures, so either kind with this name
                ' is dropped.
                Dim strDelete As String = String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spFctrkRetencion)
                ' The drop and the script both run on LORVAVEX.EVRERA's configured connection
                ' string, not on Me.ConnectionString.
                LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(strDelete, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

                Dim strQuery As String = My.Resources.SP_Fctrk_Retencion
                ' Every occurrence of the token ECOMPANIAENC is replaced, so the script must use
                ' that exact token wherever it refers to the company table.
                strQuery = strQuery.Replace("ECOMPANIAENC", headerTable)
                LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(strQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                ' Only the method label and the original message are kept; the original exception
                ' is not attached as the inner exception.
                Dim msgErrore As String = String.Format("{0}: {1}", "CLS_BasicReportDAL.ExecuteScript_SP_Retencion", ex.Message)
                Console.WriteLine(msgErrore)
                Throw New Exception(msgErrore)
            End Try
        End Sub

        Public Shared Function getRetencionEmitidaScript(conString As String) As String
            Dim objBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim bkID As Integer = objBook.GetId(BookName)

            Dim oMaestraDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = conString}
            Dim headerTable As String = oMaestraDAL.GetHeaderTableName("eFact_CompanyInfo")

            Dim str As New StringBuilder

            str.AppendLine("--CREAR TABLA TEMPORAL CON EL RESULTADO DEL CÓDIGO QR")
            str.AppendLine("CREATE TABLE #RESULTADOS (COMPROBANTEID FLOAT, COMPBOOKID FLOAT, DIRECC FLOAT, QR IMAGE)")
            str.AppendLine("")
            str.AppendLine("--LLENAR CON RESULTADOS DEL STORED PROCEDURE DEL QR")
            ' With a book id of 57, this line reads 'INSERT INTO #RESULTADOS EXEC
            ' DBO.USP_RPT_GETCOMPROBANTEQRCODE @DOC,57,0'. The procedure's result must match the
            ' four columns of #RESULTADOS.
            str.AppendLine(String.Format("INSERT INTO #RESULTADOS EXEC DBO.USP_RPT_GETCOMPROBANTEQRCODE @DOC,{0},0", bkID))
            str.AppendLine("")


            str.AppendLine("---SELECCIONAR TODA LA INFO NECESARIA")
            str.AppendLine("SELECT FECHAEXP AS [FECHA], SERIE AS [SERIE], FOLIO AS [FOLIO], UUID AS [FIOLO_FISCAL], CERTSAT AS")
            str.AppendLine(" [NO_SERIE_SAT],")
            str.AppendLine(" MONTOTOTAL AS [TOTAL], MONTOTOTALRETEN AS [TOTAL_RETENIDO], SELLO AS [SELLO_DE_CFDI], SELLOSAT AS ")
            str.AppendLine("[SELLO_DE_SAT], ")
            str.AppendLine(" FECHATIMB AS [FECHA_TIMBRADO], RFC  AS [RFC], RAZONSOCIAL AS [RAZON_SOCIAL], NUMCERT AS [NO_SERIECFDI], ")
            ' Only NOEXTERIOR is wrapped in ISNULL and shows 'SN' when NULL. Under SQL Server's
            ' default null concatenation, a NULL in any other address part makes the whole ADRESS
            ' NULL.
            str.AppendLine(" ('CALLE ' + CALLE + ' NO. EXTERIOR ' + ISNULL(NOEXTERIOR,'SN') + ' COLONIA ' + COLONIA + ' MUNICIPIO ")
            str.AppendLine("' + MUNICIPIO + ' ESTADO ' +")
            str.AppendLine(" ESTADO + ' ' + PAIS + ' CP. ' + CODIGOPOSTAL) AS [ADRESS], ")
            str.AppendLine("RAZNSOCIALRECEP AS [RS_RECEPTOR], ")
            str.AppendLine(" QR ")
            str.AppendLine(String.Format("FROM {0} ", BookName))
            ' Only the company row with NUM_DOC = 1 is joined, so the result is empty when that
            ' row is absent.
            str.AppendLine(String.Format("JOIN {0} ON {0}.NUM_DOC = 1 ", headerTable))
            ' Each #RESULTADOS row whose COMPROBANTEID equals @DOC is paired with the document,
            ' and no such row means no output.
            str.AppendLine("JOIN #RESULTADOS ON COMPROBANTEID = @DOC ")
            ' A document whose ISGENERATED is not 1 yields no rows.
            str.AppendLine(String.Format("WHERE ISGENERATED=1 AND {0}.NUM_DOC = @DOC", BookName))
            str.AppendLine("")
            str.AppendLine("--BORRAR TABLA TEMPORAL ")
            str.AppendLine("DROP TABLE #RESULTADOS")

            Return str.ToString
        End Function

    End Class

    ''' <summary>
    ''' This class and those after it only expose one retention book name and an empty constructor,
    ''' with no data access of their own.
    ''' </summary>
    Public Class CLS_ArrendamientoenFideicomiso_DAL
        Public Const BookName As String = "Retencion_ArrendamientoFideicomiso"
        Public Sub New()

        End Sub
    End Class

    Public Class CLS_Dividendos_DAL
        Public Const BookName As String = "Retencion_Dividendos"
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' BookName is shorter than the class name, so use the constant rather than deriving the name
    ''' from the class.
    ''' </summary>
    Public Class CLS_EnajenaciondeAcciones_DAL
        Public Const BookName As String = "Retencion_EnajenacionAcciones"
        Public Sub New()

        End Sub
    End Class

    Public Class CLS_FideicomisoNoEmpresarial_DAL
        Public Const BookName As String = "Retencion_FideicomisoNoEmpresarial"
        Public Sub New()

        End Sub
    End Class

    Public Class CLS_InteresesHipotecarios_DAL
        Public Const BookName As String = "Retencion_InteresesHipotecarios"
        Public Sub New()

        End Sub
    End Class

    Public Class CLS_Intereses_DAL
        Public Const BookName As String = "Retencion_Intereses"
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' BookName abbreviates part of the class name, so use the constant rather than deriving the
    ''' name from the class.
    ''' </summary>
    Public Class CLS_OperacionesConDerivados_DAL
        Public Const BookName As String = "Retencion_OpConDerivados"
        Public Sub New()

        End Sub
    End Class

    Public Class CLS_PagosaExtranjeros_DAL
        Public Const BookName As String = "Retencion_PagosaExtranjeros"
        Public Sub New()

        End Sub
    End Class

    Public Class CLS_PlanesDeRetiro_DAL
        Public Const BookName As String = "Retencion_PlanesDeRetiro"

        Public Sub New()

        End Sub
    End Class

    Public Class CLS_Premios_DAL
        Public Const BookName As String = "Retencion_Premios"

        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Like the other holders, its only member besides the constructor is BookName.
    ''' </summary>
    Public Class CLS_SectorFinaciero_DAL
        Public Const BookName As String = "Retencion_SectorFinanciero"

        Public Sub New()

        End Sub
    End Class
End Namespace
