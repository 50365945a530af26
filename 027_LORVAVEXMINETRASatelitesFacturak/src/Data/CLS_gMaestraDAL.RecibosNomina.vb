' Resolves physical table names at run time through CLS_MAESTRA.GetHeaderTableName, then either
' runs SQL through SqlHelper (Delete, AltergMaestra) or returns a T-SQL string for the caller to
' run (GetRecibosDuplicados, GetNominaExcel), so the two query builders touch no database
' themselves. Table names are spliced into the SQL text as they come back from the lookup, so the
' lookup must succeed before any statement is meaningful. DownloadXml is separate: it parses an
' XML string and writes it to a fixed file beside the executable.
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.Common
Imports LORVAVEX.EVRERA.DataAccess
Imports System.IO
Imports System.Windows.Forms
Imports iTextSharp.text.pdf

Namespace Data
    Partial Public Class CLS_gMaestraDAL
        ' Constants this class reads whose declarations the first commit lacks. The books are those Guardata's installer
        ' makes: the master book gMaestra (the month's lists, the annual reports, the generated invoices' status),
        ' its vouchers' book gComprobanteENC (related to gMaestra by IdgMaestra; its header table has the book's name)
        ' and the payment complements' books. The others stand for nothing any installer or schema makes (README) and
        ' hold their own names.
        Private Const BOOK_DOCTOS As String = Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_ComplementosPagosDAL.m_BookName3
        Private Const BOOK_PAGOS As String = Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_ComplementosPagosDAL.m_BookName2
        Private Const BOOK_PAGOS_TOTALES As String = Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_ComplementosPagosDAL.m_BookName7
        Private Const BookTimbradoEmitidos As String = m_BookName
        Private Const CONS_CFDI_RELACCIONADO As String = "CONS_CFDI_RELACCIONADO"
        Private Const DBFACTURAK As String = "DBFACTURAK"
        ''' <summary>
        ''' Used as the format string for the header table key when Satellite = 1 in both query
        ''' builders; the other satellite values pass FacturaK.DATACLASS directly.
        ''' </summary>
        Private Const FieldPattern As String = "FieldPattern"
        Private Const NOMBRE_LIBRO_GF_FACTURAS_GENERADAS As String = m_BookName
        Private Const NOMBRE_LIBRO_GF_FACTURAS_GENERADAS_COMPROBANTES As String = CLS_gComprobanteDAL.m_BookName
        Private Const SatelliteProcnasa As String = "SatelliteProcnasa"
        Private Const _PrefixComprobante As String = CLS_gComprobanteDAL.m_BookName
        Private Const _PrefixRelComprobante As String = CLS_gComprobanteDAL.m_BookName
        Private Const _PrefixRelMaestra As String = "PrefixRelMaestra"
        Private Const _PrefixReporte_CentroCostos As String = "PrefixReporte_CentroCostos"
        Private Const _PrefixTable As String = m_BookName

        ''' <summary>
        ''' Connection string that Delete hands to CLS_MAESTRA for the table-name lookup; the UPDATE
        ''' itself runs on ConnectionString, so both must point at databases that agree on the
        ''' header table.
        ''' </summary>
        Private _bookConnectionString As String
        Private _Join As Integer

#Region "Metodos"
        ''' <summary>
        ''' Marks a header row as cancelled by setting gCancelado to 3 instead of removing it, so
        ''' the row stays readable by queries that filter on gCancelado. Returns 0 when no header
        ''' table name is found for FacturaK.DATACLASS; otherwise it returns whatever
        ''' SqlHelper.ExecuteScalar yields for the UPDATE, converted with CInt.
        ''' </summary>
        Public Overridable Function Delete(Id As Integer) As Integer
            Try
                Dim dal As New CLS_MAESTRA
                dal.ConnectionString = _bookConnectionString
                ' The resolved name is stored in the shared _TableName member, so later code in
                ' this class that reads _TableName sees the table of the last Delete call.
                _TableName = dal.GetHeaderTableName(FacturaK.DATACLASS)
                ' With an empty or Nothing name no SQL is sent and control falls through to Return
                ' 0.
                If String.IsNullOrEmpty(_TableName) = False Then
                    ' Id is an Integer, so formatting it into the text yields only digits; the 0
                    ' passed last goes to SqlHelper as its final argument.
                    Return CInt(SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET gCancelado = 3 WHERE ID ={1}", _TableName, Id), ConnectionString, 0))
                End If

            Catch ex As Exception
                ' Callers receive a plain Exception carrying only the message text; the original
                ' exception type and its inner details are not passed on.
                Throw New Exception(ex.Message)
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Adds the gRFCEmisor column to the master header table and then backfills it, so rows
        ''' that existed before the column get '' rather than NULL. The header table name comes from
        ''' the same FacturaK.DATACLASS lookup that Delete uses, here made with this object's
        ''' ConnectionString.
        ''' </summary>
        Public Overridable Sub AltergMaestra()
            Try
                Dim _bookdal = New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
                Dim TableName As String = _bookdal.GetHeaderTableName(FacturaK.DATACLASS)
                If String.IsNullOrEmpty(TableName) = False Then
                    ' The column is created NULL-able so the ALTER succeeds on a table that
                    ' already has rows; the next statement then replaces those NULLs.
                    Dim Query = String.Format("ALTER TABLE {0} ADD {1} [nvarchar](150) NULL ", TableName, "gRFCEmisor")


                    ' Must run before the UPDATE, which refers to the new column. If the column
                    ' already exists, SQL Server rejects the ALTER, the exception is rethrown
                    ' below and the UPDATE is not reached.
                    SqlHelper.ExecuteNonQuery(Query, ConnectionString)

                    ' Only rows still NULL are touched, so values written between the two
                    ' statements are kept.
                    SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET {1} ='' WHERE {1} IS NULL", TableName, "gRFCEmisor"), ConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Parses the XML text and writes it to Temp.xml in the application's startup folder,
        ''' returning that full path. Every call writes to the same file name, so each call
        ''' overwrites the previous file and two callers working at once share one file. Text that
        ''' is not well-formed XML makes LoadXml throw before anything is written, and the caller
        ''' then gets a plain Exception with the message only.
        ''' </summary>
        Public Function DownloadXml(XML As String) As String
            Dim File As String
            Try
                File = Path.Combine(Application.StartupPath, "Temp.xml")

                Dim doc As New XmlDocument()
                doc.LoadXml(XML)
                doc.Save(File)
                Return File
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Returns, without executing it, a T-SQL batch with two SELECTs: first the receipt groups
        ''' that occur more than once, then one heading row taken from the newest header record. The
        ''' caller must run the text against the database that holds the three looked-up tables.
        ''' </summary>
        Public Function GetRecibosDuplicados(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As String
            Try
                Dim _bookdal As New CLS_MAESTRA
                Dim _BitacoraName As Object = String.Empty
                Dim _TablaFirma As Object = String.Empty
                Dim _TablaEnvio As Object = String.Empty

                ' The two branches differ only in the key used for the header table; the signed
                ' and send tables use the same keys in both.
                If Satellite = 1 Then
                    _BitacoraName = _bookdal.GetHeaderTableName(String.Format(FieldPattern, FacturaK.DATACLASS))
                    _TablaFirma = _bookdal.GetHeaderTableName(FacturaK.FIRMADO)
                    _TablaEnvio = _bookdal.GetHeaderTableName(FacturaK.ENVIO)
                Else
                    _BitacoraName = _bookdal.GetHeaderTableName(FacturaK.DATACLASS)
                    _TablaFirma = _bookdal.GetHeaderTableName(FacturaK.FIRMADO)
                    _TablaEnvio = _bookdal.GetHeaderTableName(FacturaK.ENVIO)
                End If

                Dim texto As New System.Text.StringBuilder
                'Se obtienen los datos de los recibos reprocesados
                texto.AppendLine(String.Format("SELECT "))
                texto.AppendLine(String.Format("'' as 'Versión'", FieldsMaestra.VersionCFDI))
                texto.AppendLine(String.Format(", gMaestra.gRFCReceptor as 'RFC'", FieldsMaestra.RFCReceptor))
                texto.AppendLine(String.Format(", '' as 'Razón Social'", FieldsMaestra.RazonSocialReceptor))
                texto.AppendLine(String.Format(", rec.FechaInicialPago as 'Fecha Inicial'", FieldsRecibo.FechaInicialPago))
                texto.AppendLine(String.Format(", rec.FechaFinalPago as 'Fecha Final'", FieldsRecibo.FechaFinalPago))
                texto.AppendLine(String.Format(",rec.FechaPago as 'Fecha Pago'", FieldsRecibo.FechaPago))
                texto.AppendLine(String.Format(",SUM(gComp.gTotal) 'Total'", FieldsComprobante.Total))
                ' DENSE_RANK gives equal numbers to rows with the same ordering value and no gaps
                ' between numbers; for example, three groups whose keys sort as A, A, B get 1, 1,
                ' 2 in the Reproceso column.
                texto.AppendLine(String.Format(", DENSE_RANK() OVER(ORDER BY rec.FechaInicialPago+rec.FechaFinalPago+rec.FechaPago+ gMaestra.gRFCReceptor,  COUNT(*)) AS 'Reproceso'", FieldsMaestra.RFCReceptor, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago, FieldsRecibo.FechaPago, FieldsComprobante.Total))
                texto.AppendLine(String.Format("FROM "))
                texto.AppendLine(String.Format("{0} gMaestra ", _BitacoraName))
                ' Header rows link to the signed table by gID = gIDgMaestra, and each signed row
                ' links to the send table by its Id = ReciboId, so one header row fans out to all
                ' its receipt lines.
                texto.AppendLine(String.Format("JOIN {0} gComp on gMaestra.gID=gComp.gIDgMaestra ", _TablaFirma, FieldsMaestra.ID, FieldsComprobante.IdgMaestra))
                texto.AppendLine(String.Format("JOIN {0} Rec on gcomp.Id=Rec.ReciboId ", _TablaEnvio, FieldsComprobante.Id, FieldsRecibo.ComprobanteId))
                texto.AppendLine(String.Format("WHERE", FieldsMaestra.Origen, FieldsMaestra.FechaPago))
                ' Only header rows with gCancelado = 1 are considered; rows marked 3 by Delete
                ' fall outside this query.
                texto.AppendLine(String.Format("gMaestra.gCancelado = 1", FieldsMaestra.Cancelado))
                texto.AppendLine(String.Format("group by rec.Version, rec.FechaInicialPago, rec.FechaFinalPago, rec.FechaPago,gComp.gTotal,gMaestra.gRFCReceptor", FieldsMaestra.ID, FieldsMaestra.VersionCFDI, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago, FieldsRecibo.FechaPago))
                ' Keeps only groups backed by two or more joined rows, which is what marks a
                ' receipt as repeated.
                texto.AppendLine(String.Format("HAVING COUNT(*) > 1"))
                'Se obtiene titulos de las tablas para exportar Cancelados
                texto.AppendLine(String.Format("--Se obtiene titulos de las tablas para exportar Cancelados "))
                texto.AppendLine(String.Format("SELECT  "))
                texto.AppendLine(String.Format("-- gMaestra.*, "))
                texto.AppendLine(String.Format("gMaestra.{0} as 'RFC Emisor'", FieldsMaestra.RFCEmisor))
                texto.AppendLine(String.Format(", '' as 'Razón Social'"))
                texto.AppendLine(String.Format(", gMaestra.{0} as 'UUID', gMaestra.{1} as 'Subtotal', gMaestra.{2} as 'Descuento', gMaestra.{3} as 'Total', gMaestra.{4} as 'Cancelado'", FieldsMaestra.uuid, FieldsMaestra.Subtotal, FieldsMaestra.Descuento, FieldsMaestra.Total, FieldsMaestra.Cancelado))
                texto.AppendLine(String.Format("FROM  "))
                texto.AppendLine(String.Format("("))
                ' The derived table holds just the header row with the highest ID, so this second
                ' result set has at most one row.
                texto.AppendLine(String.Format("SELECT TOP 1 * FROM {0} ORDER BY {1} DESC", _BitacoraName, FieldsMaestra.ID))
                texto.AppendLine(String.Format(") gMaestra "))
                texto.AppendLine(String.Format("WHERE ( gMaestra.{0} = '' ", FieldsMaestra.uuid))
                ' '' = '' is always true, so the OR lets that newest row through whatever its UUID
                ' holds.
                texto.AppendLine(String.Format("OR '' = '' "))
                texto.AppendLine(String.Format(") "))

                Return texto.ToString
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Returns, without executing it, a T-SQL batch that flattens payroll receipt lines into
        ''' temporary tables and ends with one SELECT of header columns for the export. With SET
        ''' NOCOUNT ON and every intermediate step written with SELECT INTO, the final SELECT is the
        ''' only statement that sends rows back, so the caller can read the first result set. The
        ''' batch creates and drops its own temp tables and must run as one unit on one connection.
        ''' </summary>
        Public Function GetNominaExcel(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As String
            Try
                Dim _bookdal As New CLS_MAESTRA
                Dim _BitacoraName As Object = String.Empty
                Dim _TablaEnvio As Object = String.Empty

                ' Same table lookups as GetRecibosDuplicados; only the header table and the send
                ' table are kept.
                If Satellite = 1 Then
                    _BitacoraName = _bookdal.GetHeaderTableName(String.Format(FieldPattern, FacturaK.DATACLASS))
                    _bookdal.GetHeaderTableName(FacturaK.FIRMADO)
                    _TablaEnvio = _bookdal.GetHeaderTableName(FacturaK.ENVIO)
                Else
                    _BitacoraName = _bookdal.GetHeaderTableName(FacturaK.DATACLASS)
                    _bookdal.GetHeaderTableName(FacturaK.FIRMADO)
                    _TablaEnvio = _bookdal.GetHeaderTableName(FacturaK.ENVIO)
                End If
                Dim texto As New System.Text.StringBuilder
                'Se obtiene datos de los recibos de nomina
                texto.AppendLine(String.Format("--Querys para gComp , Rec"))
                texto.AppendLine(String.Format("SET NOCOUNT ON "))
                ' Drops a #Nomina left in the session by an earlier run, since SELECT INTO fails
                ' when the target table already exists.
                texto.AppendLine(String.Format("IF OBJECT_ID('tempdb..#Nomina') IS NOT NULL "))
                texto.AppendLine(String.Format("DROP TABLE #Nomina "))
                texto.AppendLine(String.Format("--Se obtiene datos Cancelados CORE_EMISOR "))
                texto.AppendLine(String.Format("select "))
                texto.AppendLine(String.Format(" --gMaestra.* , gcomp.* , rec.* "))
                texto.AppendLine(String.Format("rec.ID AS RenglonId"))
                texto.AppendLine(String.Format(",rec.ReciboId"))
                texto.AppendLine(String.Format(",gMaestra.gID AS gIdMaestra"))
                texto.AppendLine(String.Format(",gMaestra.{0} AS Origen", FieldsMaestra.Origen))
                texto.AppendLine(String.Format(",gMaestra.{0}", FieldsMaestra.Serie))
                texto.AppendLine(String.Format(",gMaestra.{0}", FieldsMaestra.Folio))
                texto.AppendLine(String.Format(",gMaestra.{0}", FieldsMaestra.uuid))
                texto.AppendLine(String.Format(",gMaestra.{0}", FieldsMaestra.RFCReceptor))
                texto.AppendLine(String.Format(",gMaestra.{0}", FieldsMaestra.RazonSocialReceptor))
                texto.AppendLine(String.Format(",gMaestra.{0} AS Subtotal", FieldsMaestra.Subtotal))
                texto.AppendLine(String.Format(",gMaestra.{0} AS Descuento", FieldsMaestra.Descuento))
                texto.AppendLine(String.Format(",gMaestra.{0} AS Total", FieldsMaestra.Total))
                texto.AppendLine(String.Format(",gMaestra.{0}", FieldsMaestra.Moneda))
                texto.AppendLine(String.Format(",gMaestra.{0}", FieldsMaestra.TipoDeCambio))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.Version))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.TipoNomina))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.Series_Folios))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.TipoRegimen))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.TipoMovimiento))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.Departamento))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.Puesto))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.NumEmpleado))
                texto.AppendLine(String.Format(",rec.{0}", FieldsRecibo.PeriodicidadPago))
                ' Style 103 turns each date into day/month/year text of ten characters, under the
                ' same column name as the source field.
                texto.AppendLine(String.Format(",CONVERT(VARCHAR(10), rec.{0}, 103) AS {1}", FieldsRecibo.FechaPago, FieldsRecibo.FechaPago))
                texto.AppendLine(String.Format(",CONVERT(VARCHAR(10), rec.{0}, 103) AS {1}", FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaInicialPago))
                texto.AppendLine(String.Format(",CONVERT(VARCHAR(10), rec.{0}, 103) AS {1}", FieldsRecibo.FechaFinalPago, FieldsRecibo.FechaFinalPago))
                texto.AppendLine(String.Format(",ISNULL(rec.{0}, 0) AS {1}", FieldsRecibo.NumDiasPagados, FieldsRecibo.NumDiasPagados))
                ' Percepciones, Concepto and ImporteExento switch on TipoMovimiento: 'P' and 'D'
                ' take the perception/deduction fields, 'O' takes the other-payment fields. Any
                ' other code, or NULL, matches no WHEN and, with no ELSE, yields NULL; for
                ' ImporteExento that NULL is not turned into 0 by the ISNULL inside the branches.
                texto.AppendLine(String.Format(",CASE rec.{0}", FieldsRecibo.TipoMovimiento))
                texto.AppendLine(String.Format(" WHEN 'P' THEN rec.{0}", FieldsRecibo.TipoPercepcion_Deduccion))
                texto.AppendLine(String.Format(" WHEN 'D' THEN rec.{0}", FieldsRecibo.TipoPercepcion_Deduccion))
                texto.AppendLine(String.Format(" WHEN 'O' THEN rec.{0} END", FieldsRecibo.TipoOtroPago))
                texto.AppendLine(String.Format(" AS Percepciones"))
                texto.AppendLine(String.Format(",CASE rec.{0}", FieldsRecibo.TipoMovimiento))
                texto.AppendLine(String.Format(" WHEN 'P' THEN rec.{0}", FieldsRecibo.Concepto))
                texto.AppendLine(String.Format(" WHEN 'D' THEN rec.{0} ", FieldsRecibo.Concepto))
                texto.AppendLine(String.Format(" WHEN 'O' THEN rec.{0} END", FieldsRecibo.OtroPagoConcepto))
                texto.AppendLine(String.Format(" AS {0}", FieldsRecibo.Concepto))
                texto.AppendLine(String.Format(",ISNULL(rec.{0}, 0) AS {1}", FieldsRecibo.ImporteGravado, FieldsRecibo.ImporteGravado))
                texto.AppendLine(String.Format(",CASE rec.{0}", FieldsRecibo.TipoMovimiento))
                texto.AppendLine(String.Format(" WHEN 'P' THEN ISNULL(rec.{0}, 0)", FieldsRecibo.ImporteExento))
                texto.AppendLine(String.Format(" WHEN 'D' THEN ISNULL(rec.{0}, 0)", FieldsRecibo.ImporteExento))
                texto.AppendLine(String.Format(" WHEN 'O' THEN ISNULL(rec.{0}, 0) END", FieldsRecibo.OtroPagoImporte))
                texto.AppendLine(String.Format(" AS {0}", FieldsRecibo.ImporteExento))
                texto.AppendLine(String.Format(",ISNULL(rec.{0}, 0) AS [{1}]", FieldsRecibo.DeduccionImporte, FieldsRecibo.DeduccionImporte))
                texto.AppendLine(String.Format("INTO #Nomina FROM "))
                texto.AppendLine(String.Format("{0} gMaestra ", _BitacoraName))
                ' Receipt lines are matched to header rows by ClaveNomina on both sides, not by
                ' the signed-voucher link that GetRecibosDuplicados uses.
                texto.AppendLine(String.Format("JOIN {0} Rec ON Rec.{1} = gMaestra.{2} ", _TablaEnvio, FieldsRecibo.ClaveNomina, FieldsMaestra.ClaveNomina))
                texto.AppendLine(String.Format("WHERE gMaestra.{0} IN ('') ", FieldsMaestra.ID))
                ' A NULL Origen compares as unknown in <> '', so rows with no Origen are dropped
                ' as well as rows with an empty one.
                texto.AppendLine(String.Format("AND gMaestra.{0} <> '' ", FieldsMaestra.Origen))
                texto.AppendLine(String.Format("AND gMaestra.{0} IS NOT NULL ", FieldsMaestra.FechaTimbrado))
                ' Treats 1, empty and NULL as the not-cancelled states, so rows cancelled through
                ' Delete (value 3) are left out.
                texto.AppendLine(String.Format("AND (gMaestra.{0} = 1 OR gMaestra.{0} = '' OR gMaestra.{0} IS NULL) ", FieldsMaestra.Cancelado))
                'Se obtiene encabezados de las tablas para exportar Recibos de Nomina
                texto.AppendLine(String.Format("--Se obtiene encabezados de las tablas para exportar Recibos de Nomina CORE_EMISOR"))
                ' DISTINCT includes the UUID, so two vouchers with otherwise identical headers
                ' still give two rows here; the UUID is dropped from the grouping in the final
                ' SELECT.
                texto.AppendLine(String.Format("SELECT DISTINCT {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15}, {16}, {17}, {18} ", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago, FieldsMaestra.uuid))
                texto.AppendLine(String.Format("INTO #Encabezados "))
                texto.AppendLine(String.Format("FROM #Nomina "))
                texto.AppendLine(String.Format("--Se obtienen los conceptos "))
                texto.AppendLine(String.Format("SELECT DISTINCT "))
                texto.AppendLine(String.Format("{0} ", FieldsRecibo.Concepto))
                texto.AppendLine(String.Format("INTO #Conceptos "))
                texto.AppendLine(String.Format("FROM #Nomina "))
                texto.AppendLine(String.Format("IF OBJECT_ID('tempdb..#Importes') IS NOT NULL "))
                texto.AppendLine(String.Format("DROP TABLE #Importes "))
                texto.AppendLine(String.Format("--Se suman importes gravados, exentos y deducciones "))
                texto.AppendLine(String.Format("--por recibo y concepto "))
                ' For each receipt and concept, adds taxable, exempt and deduction amounts with
                ' NULL counted as 0; for example, taxable 100, exempt 20 and a NULL deduction give
                ' 120.
                texto.AppendLine(String.Format("SELECT ReciboId, {0}, SUM(ISNULL({1}, 0) + ISNULL({2}, 0) + ISNULL({3}, 0)) AS Importe INTO #Importes FROM #Nomina GROUP BY ReciboId, {0} ", FieldsRecibo.Concepto, FieldsRecibo.ImporteGravado, FieldsRecibo.ImporteExento, FieldsRecibo.DeduccionImporte))
                texto.AppendLine(String.Format("--Se obtiene el resultado final "))
                texto.AppendLine(String.Format("SELECT "))
                ' Indexes 5 to 7 become empty text columns named Percepciones, Deducciones and
                ' OtrosPagos, giving the export fixed headings for them.
                texto.AppendLine(String.Format("{0}, {1}, {2}, {3}, {4}, '' AS [{5}], '' AS [{6}], '' AS [{7}], {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15}, {16}, {17}, {18}, {19}, {20} ", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, "Percepciones", "Deducciones", "OtrosPagos", FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago))
                texto.AppendLine(String.Format("FROM #Encabezados "))
                ' Headers whose UUID is NULL are excluded from the output.
                texto.AppendLine(String.Format("WHERE {0} IS NOT NULL ", FieldsMaestra.uuid))
                ' The GROUP BY lists every selected column except the three literal headings
                ' (indexes 5 to 7), so rows that differ only in UUID collapse into one output row.
                texto.AppendLine(String.Format("GROUP BY {0}, {1}, {2}, {3}, {4}, {8}, {9}, {10}, {11}, {12}, {13}, {14}, {15}, {16}, {17}, {18}, {19}, {20} ", FieldsMaestra.Origen, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsMaestra.RFCReceptor, FieldsMaestra.RazonSocialReceptor, "Percepciones", "Deducciones", "OtrosPagos", FieldsMaestra.Moneda, FieldsMaestra.TipoDeCambio, FieldsRecibo.Version, FieldsRecibo.TipoNomina, FieldsRecibo.Series_Folios, FieldsRecibo.TipoRegimen, FieldsRecibo.Departamento, FieldsRecibo.Puesto, FieldsRecibo.NumEmpleado, FieldsRecibo.PeriodicidadPago, FieldsRecibo.FechaPago, FieldsRecibo.FechaInicialPago, FieldsRecibo.FechaFinalPago))
                ' Sorts by the first selected column, the Origen field.
                texto.AppendLine(String.Format("ORDER BY 1 "))
                ' Dropping all four temp tables at the end leaves the session free for the next
                ' run of the same batch, whose SELECT INTO statements would otherwise fail on
                ' existing tables.
                texto.AppendLine(String.Format("DROP TABLE #Nomina "))
                texto.AppendLine(String.Format("DROP TABLE #Encabezados "))
                texto.AppendLine(String.Format("DROP TABLE #Conceptos "))
                texto.AppendLine(String.Format("DROP TABLE #Importes "))
                texto.AppendLine(String.Format("SET NOCOUNT OFF "))
                Return texto.ToString
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

    End Class
End Namespace
