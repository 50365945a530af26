' Reads and writes series records and their folio ranges, kept as a header table plus a detail
' table whose names CLS_MAESTRA resolves from the book prefix. Insert and Update turn a
' CLS_SerieInfo into one header field list plus one field list per folio range and hand both to
' Functions. The lookup methods all follow the same chain: they query the header by trimmed series
' name or id, map the first row with GetSerieHeader, add the detail rows to Folios, and then call
' GetSerieRange to choose the range covering a folio number. That order matters because
' GetSerieRange reads Folios and NextFolio, which the earlier steps fill. The remaining methods
' move the NextFolio counter, list series and SAT folio rows, and adjust the GeneraISH column and
' its template entry.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer
Public Class CLS_SerieDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Every header and detail lookup in this class passes this prefix to CLS_MAESTRA, and Insert
    ''' and Update pass it to Functions, so changing it moves all series data to another book.
    ''' </summary>
    Private Const m_BookNamePrefix As String = "eFact_Folios"
    ''' <summary>
    ''' Used as a literal table name, without going through CLS_MAESTRA, by the SAT folio queries
    ''' and by SatFoliosTableExists.
    ''' </summary>
    Private Const SatFoliosTableName As String = "SATfolios"


    ''' <summary>
    ''' Returns the same prefix constant; GetSeriesPAG resolves its header table through this
    ''' property.
    ''' </summary>
    Public Shared ReadOnly Property BookName
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    ''' <summary>
    ''' Prepares a value for a single-quoted T-SQL literal by doubling each apostrophe, so "A'B"
    ''' becomes "A''B"; Nothing becomes an empty string rather than throwing.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        Return If(Value, String.Empty).Replace("'", "''")
    End Function


    ''' <summary>
    ''' Returns the new num_doc and also writes it into SerieInfo.Id. The header's NextFolio column
    ''' is seeded from FirstFolio, not from NextFolio.
    ''' </summary>
    Public Function Insert(ByVal SerieInfo As CLS_SerieInfo) As Integer
        Try
            Dim Fields = New List(Of CLS_FieldValues)
            With SerieInfo
                ' Trim is called on .Serie, so Serie must not be Nothing; the stored value is
                ' trimmed to match the trimmed comparisons used by the lookups.
                Fields.Add(New CLS_FieldValues("Series", IIf(IsDBNull(.Serie.Trim()), String.Empty, .Serie.Trim()), ModEnums.FieldType.String))
                ' Example: FirstFolio 100 stores NextFolio 100, so the first GetFolioNumber call
                ' with no requested number hands out 100 and moves the counter to 101.
                Fields.Add(New CLS_FieldValues("NextFolio", .FirstFolio, ModEnums.FieldType.Number))
                Fields.Add(New CLS_FieldValues("Rfc", .Rfc, ModEnums.FieldType.String))
                Fields.Add(New CLS_FieldValues("OperationType", .OperationType, ModEnums.FieldType.Number))
                Fields.Add(New CLS_FieldValues("BookId", .BookId, ModEnums.FieldType.Number))
                ' Booleans are stored as 1/0 numbers; GetSerieHeader reads them back from the same
                ' columns.
                Fields.Add(New CLS_FieldValues("Active", IIf(.Active, 1, 0), ModEnums.FieldType.Number))
                Fields.Add(New CLS_FieldValues("IsRetencion", IIf(.IsRetencion, 1, 0), ModEnums.FieldType.Number))
                Fields.Add(New CLS_FieldValues("TimbraFactura", .TimbraFactura, ModEnums.FieldType.String))
                Fields.Add(New CLS_FieldValues("OmitirFactura", .OmitirFactura, ModEnums.FieldType.String))
            End With

            ' Each inner list becomes one detail row of the book, one row per entry in
            ' SerieInfo.Folios; an empty Folios list inserts a header with no ranges.
            Dim Details = New List(Of List(Of CLS_FieldValues))
            For Each Folio In SerieInfo.Folios
                Dim FolioFields = New List(Of CLS_FieldValues)
                With Folio
                    FolioFields.Add(New CLS_FieldValues("ApprovalNumber", .ApprovalNumber, ModEnums.FieldType.Number))
                    FolioFields.Add(New CLS_FieldValues("ApprovalYear", .ApprovalYear, ModEnums.FieldType.Number))
                    FolioFields.Add(New CLS_FieldValues("FirstFolio", .FirstFolio, ModEnums.FieldType.Number))
                    FolioFields.Add(New CLS_FieldValues("LastFolio", .LastFolio, ModEnums.FieldType.Number))
                    FolioFields.Add(New CLS_FieldValues("SerialKey", .SerialKey, ModEnums.FieldType.String))
                    FolioFields.Add(New CLS_FieldValues("XmlFolios", .XmlFolios, ModEnums.FieldType.String))
                End With
                Details.Add(FolioFields)
            Next

            ' Header and details are written in one call, and the returned id keys the later
            ' UpdateinBook call.
            Dim id As Integer = Functions.InsertinBook(m_BookNamePrefix, Fields, Details, ConnectionString)
            SerieInfo.Id = id

            ' For an empty series name, the Series field is written again on the new record by id,
            ' as a separate update after the insert.
            If SerieInfo.Serie = String.Empty Then
                Dim updateField As New List(Of CLS_FieldValues)
                updateField.Add(New CLS_FieldValues("Series", SerieInfo.Serie, ModEnums.FieldType.String))
                Functions.UpdateinBook(m_BookNamePrefix, updateField, Nothing, id, ConnectionString)
            End If

            Return id
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike Insert, this writes NextFolio from SerieInfo.NextFolio and leaves Active and
    ''' IsRetencion untouched. The record is located by SerieInfo.Id, so the object must come from a
    ''' lookup or from Insert.
    ''' </summary>
    Public Function Update(ByVal SerieInfo As CLS_SerieInfo) As Integer
        Try
            Dim fields = New List(Of CLS_FieldValues)
            With SerieInfo
                fields.Add(New CLS_FieldValues("Series", IIf(IsDBNull(.Serie.Trim()), "", .Serie.Trim()), ModEnums.FieldType.String))
                fields.Add(New CLS_FieldValues("NextFolio", .NextFolio, ModEnums.FieldType.Number))
                fields.Add(New CLS_FieldValues("Rfc", .Rfc, ModEnums.FieldType.String))
                fields.Add(New CLS_FieldValues("OperationType", .OperationType, ModEnums.FieldType.Number))
                fields.Add(New CLS_FieldValues("BookId", .BookId, ModEnums.FieldType.Number))
                fields.Add(New CLS_FieldValues("TimbraFactura", .TimbraFactura, ModEnums.FieldType.String))
                fields.Add(New CLS_FieldValues("OmitirFactura", .OmitirFactura, ModEnums.FieldType.String))
            End With

            ' Detail lists mirror Insert's but carry no XmlFolios field, so UpdateinBook gets no
            ' value for that column.
            Dim details = New List(Of List(Of CLS_FieldValues))
            For Each folio In SerieInfo.Folios
                Dim folioFields = New List(Of CLS_FieldValues)
                With folio
                    folioFields.Add(New CLS_FieldValues("ApprovalNumber", .ApprovalNumber, ModEnums.FieldType.Number))
                    folioFields.Add(New CLS_FieldValues("ApprovalYear", .ApprovalYear, ModEnums.FieldType.Number))
                    folioFields.Add(New CLS_FieldValues("FirstFolio", .FirstFolio, ModEnums.FieldType.Number))
                    folioFields.Add(New CLS_FieldValues("LastFolio", .LastFolio, ModEnums.FieldType.Number))
                    folioFields.Add(New CLS_FieldValues("SerialKey", .SerialKey, ModEnums.FieldType.String))
                End With
                details.Add(folioFields)
            Next

            ' The result is whatever UpdateinBook returns for this record; it is passed straight
            ' back to the caller.
            Dim id As Integer = Functions.UpdateinBook(m_BookNamePrefix, fields, details, SerieInfo.Id, ConnectionString)
            Return id
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when no header row matches; otherwise it returns the series with its ranges
    ''' loaded and the range covering NextFolio copied onto it.
    ''' </summary>
    Public Function GetSerieBySerie(ByVal SerieName As String) As CLS_SerieInfo
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            ' Both sides are trimmed and a NULL series compares as '', so " A " finds "A" and ""
            ' finds a series stored as NULL. The num_doc>0 test leaves out rows with num_doc of
            ' zero or below, and only the first matching row is used.
            Dim Query = String.Format("select * from {0} where num_doc>0 and (ltrim(rtrim(isnull(series,'')))='{1}');", tn.Trim(), SqlText(SerieName.Trim()))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Dim Serie As CLS_SerieInfo = Nothing
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                With dt.Rows(0)
                    ' Header first, then the folio rows keyed by the header's Id, then the range
                    ' for NextFolio; GetSerieRange throws if Folios is Nothing.
                    Serie = GetSerieHeader(Serie, dt.Rows(0))
                    GetSerieFolios(Serie)
                    GetSerieRange(Serie, Serie.NextFolio)
                End With
            End If
            Return Serie
        Catch ex As Exception
            ' Only the message travels on; the original exception and its stack are not attached
            ' to the new one.
            Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The header query uses the given connection string, but GetSerieFolios still reads the detail
    ''' rows through the instance ConnectionString.
    ''' </summary>
    Public Function GetSerieBySerie(ByVal SerieName As String, connectionString_ As String) As CLS_SerieInfo
        Dim ConnectionStr As String = connectionString_
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionStr
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", tn, SqlText(SerieName.Trim()))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionStr)
            Dim Serie As CLS_SerieInfo = Nothing
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                With dt.Rows(0)
                    Serie = GetSerieHeader(Serie, dt.Rows(0))
                    GetSerieFolios(Serie)
                    GetSerieRange(Serie, Serie.NextFolio)
                End With
            End If
            Return Serie
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Fills a new instance when SerieInfo is Nothing, so callers must use the returned object. A
    ''' DBNull column gets a default: Id 0, Rfc "", OperationType 1, Active 0, NextFolio 1, BookId
    ''' 0, IsRetencion 0, TimbraFactura "", OmitirFactura True. The IIf results are Objects and are
    ''' converted implicitly to each property's type.
    ''' </summary>
    Private Function GetSerieHeader(ByVal SerieInfo As CLS_SerieInfo, ByVal Row As DataRow) As CLS_SerieInfo
        If SerieInfo Is Nothing Then SerieInfo = New CLS_SerieInfo()
        With SerieInfo
            .Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
            .Rfc = IIf(Not IsDBNull(Row("rfc")), Row("rfc"), "")
            .OperationType = IIf(Not IsDBNull(Row("operationtype")), Row("operationtype"), 1)
            ' The series is trimmed on load, so GetFolioNumber receives the same trimmed text that
            ' the header comparisons use.
            .Serie = IIf(Not IsDBNull(Row("series")), Row("series").ToString().Trim(), "")
            .Active = IIf(Not IsDBNull(Row("active")), Row("active"), 0)
            .NextFolio = IIf(Not IsDBNull(Row("nextFolio")), Row("nextFolio"), 1)
            .BookId = IIf(Not IsDBNull(Row("BookId")), Row("BookId"), 0)
            .IsRetencion = IIf(Not IsDBNull(Row("IsRetencion")), Row("IsRetencion"), 0)
            .TimbraFactura = IIf(Not IsDBNull(Row("TimbraFactura")), Row("TimbraFactura"), String.Empty)
            .OmitirFactura = IIf(Not IsDBNull(Row("OmitirFactura")), Row("OmitirFactura"), True)
        End With
        Return SerieInfo
    End Function

    ''' <summary>
    ''' Scans every range and copies approval data from each one that satisfies FirstFolio &lt;= n
    ''' and LastFolio &gt;= n - 1, so the last matching range wins. Because of the minus one, range
    ''' 1–50 still matches n = 51 (50 &gt;= 50). Example with ranges 1–50 and 51–100 and n = 60: the
    ''' first range fails (50 &gt;= 59 is false), but if SerieInfo.LastFolio is below 50 it is
    ''' widened to LastFolio 50, FirstFolio 60; the second range matches and sets FirstFolio 51,
    ''' LastFolio 100.
    ''' </summary>
    Private Sub GetSerieRange(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As Long)
        If (SerieInfo IsNot Nothing) Then
            If SerieInfo.Folios IsNot Nothing Then
                For Each Folio As CLS_FoliosInfo In SerieInfo.Folios
                    ' A zero folio number means "use the series counter"; after the first pass the
                    ' value is non-zero unless NextFolio itself is 0.
                    If FolioNumber = 0 Then FolioNumber = SerieInfo.NextFolio
                    If (Folio IsNot Nothing) And (Folio.FirstFolio <= FolioNumber) And (Folio.LastFolio >= FolioNumber - 1) Then
                        With SerieInfo
                            .ApprovalNumber = Folio.ApprovalNumber
                            .ApprovalYear = Folio.ApprovalYear
                            .FirstFolio = Folio.FirstFolio
                            .LastFolio = Folio.LastFolio
                            .SerialKey = Folio.SerialKey
                            .XmlFolios = Folio.XmlFolios
                        End With
                    End If
                    ' Raises LastFolio to the highest range end seen so far and sets FirstFolio to
                    ' the requested folio, not to the range start; a later matching range
                    ' overwrites both.
                    If (SerieInfo.LastFolio < Folio.LastFolio) Then
                        SerieInfo.LastFolio = Folio.LastFolio
                        SerieInfo.FirstFolio = FolioNumber
                    End If
                Next
            Else
                ' Raised only when Folios is Nothing; an empty list passes without error and
                ' leaves the range fields unchanged.
                Throw New Exception("La serie especificada no tiene rangos activos. Favor de revisar con su administrador del sistema.")
            End If
        Else
            ' Lookup callers only reach this with a mapped header, so it guards direct misuse; the
            ' message is wrapped by the public callers.
            Throw New Exception("No recibí los datos de la serie a cargar.")
        End If
    End Sub

    ''' <summary>
    ''' Runs entirely on the caller's transaction: reads the header, reserves a folio through
    ''' GetFolioNumber unless Re_Timbrar is True, loads the ranges and picks the range for
    ''' FolioNumber. FolioNumber is a string, converted to Long when passed to GetSerieRange. With
    ''' FolioNumber "0" the range follows the reserved folio, because GetSerieRange falls back to
    ''' NextFolio.
    ''' </summary>
    Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Re_Timbrar As Boolean = False) As CLS_SerieInfo
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", tn, SqlText(SerieName.Trim()))
            ' The header is read through the transaction, so the read and the counter update that
            ' follows share one unit of work.
            Dim dt As DataTable = Transaction.ExecuteDatable(Query)
            Dim Serie As CLS_SerieInfo = Nothing
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                With dt.Rows(0)
                    Serie = GetSerieHeader(Serie, dt.Rows(0))
                    Dim Folio As Long = 0
                    If Re_Timbrar = False Then
                        Folio = GetFolioNumber(Serie.Serie, FolioNumber, Transaction)
                    End If
                    ' With Re_Timbrar True the counter in the table is not touched and NextFolio
                    ' becomes 0 on the returned object.
                    Serie.NextFolio = Folio 'ya con la actualizacion del Sp GetFolioNumber
                    GetSerieFoliosWithTransact(Serie, Transaction)
                    GetSerieRange(Serie, FolioNumber)

                End With
            End If
            Return Serie
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds and runs one T-SQL batch that returns the folio to use and moves NextFolio. CLng on
    ''' FolioNumber throws before anything is sent if the text is not numeric. The series is matched
    ''' as given, without trimming, so callers pass the already trimmed header value.
    ''' </summary>
    Public Function GetFolioNumber(ByVal Serie As String, ByVal FolioNumber As String, ByVal Transact As CLS_SqlCommandWithTransaction) As Object
        Dim m As New CLS_MAESTRA()
        m.ConnectionString = ConnectionString
        Dim tn = m.GetHeaderTableName(m_BookNamePrefix)

        Dim SB As StringBuilder = New StringBuilder
        SB.AppendFormat("declare @FolioNumber bigint {0}", vbCrLf)
        SB.AppendFormat("declare @FolioActual bigint {0}", vbCrLf)
        SB.AppendFormat("set @FolioNumber = {1} {0}", vbCrLf, CLng(FolioNumber))
        ' @FolioActual is read before any update, so the counter branch returns the value the
        ' counter held before it was incremented.
        SB.AppendFormat("set @FolioActual = (Select NextFolio from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, tn, SqlText(Serie))
        ' The whole If/Else below is governed by this exists test; for a series with no header row
        ' nothing is updated and no row is selected.
        SB.AppendFormat("If exists (select num_doc from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, tn, SqlText(Serie))
        ' Examples with NextFolio 10: request 15 returns 15 and sets NextFolio 16; request 5
        ' returns 5 and leaves 10; request 0 returns 10 and sets 11.
        SB.AppendFormat("If @FolioNumber > 0 {0}", vbCrLf)
        SB.AppendFormat("Begin {0}", vbCrLf)
        ' A requested number below the counter is returned as is without lowering NextFolio, so
        ' the counter only moves forward in this branch.
        SB.AppendFormat("If @FolioNumber >= @FolioActual {0}", vbCrLf)
        SB.AppendFormat("Begin {0}", vbCrLf)
        SB.AppendFormat("Update {1} set NextFolio = @FolioNumber + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, tn, SqlText(Serie))
        SB.AppendFormat("End {0}", vbCrLf)
        SB.AppendFormat("Select @FolioNumber As [Folio]", vbCrLf)
        SB.AppendFormat("End {0}", vbCrLf)
        ' This Else pairs with If @FolioNumber > 0, so zero or negative requests take the counter
        ' path.
        SB.AppendFormat("Else {0}", vbCrLf)
        SB.AppendFormat("Begin {0}", vbCrLf)
        SB.AppendFormat("Update {1} set NextFolio = NextFolio + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, tn, SqlText(Serie))
        SB.AppendFormat("Select @FolioActual As [Folio] {0}", vbCrLf)
        SB.AppendFormat("End {0}", vbCrLf)

        ' ExecuteScalar yields the single [Folio] value selected by whichever branch ran, assigned
        ' to a Long.
        Dim NextFolio As Long = Transact.ExecuteScalar(SB.ToString())
        Return NextFolio
    End Function

    ''' <summary>
    ''' Returns the active series whose operation type description equals "RECIBOS DE NOMINA",
    ''' running one CLS_TipoComprobanteDAO lookup per series. With no active series it returns
    ''' Nothing; when series exist but none match it returns an empty list.
    ''' </summary>
    Public Function GetSeriesReciboNET() As List(Of CLS_SerieInfo)
        Try
            Dim lstSeries = New List(Of CLS_SerieInfo)
            Dim lstReturn = New List(Of CLS_SerieInfo)
            lstSeries = GetSeries()

            If lstSeries IsNot Nothing AndAlso lstSeries.Count > 0 Then
                Dim daoTCFD = New CLS_TipoComprobanteDAO
                For Each s In lstSeries
                    Dim oTCFD = New CLS_TipoComprobanteInfo
                    oTCFD = daoTCFD.GetTipoComprobante(s.OperationType)

                    ' The match is an exact string comparison, so any difference in case or
                    ' spacing in the stored description excludes the series.
                    If oTCFD.Descripcion = "RECIBOS DE NOMINA" Then
                        lstReturn.Add(s)
                    End If

                Next

                Return lstReturn
            End If

        Catch ex As Exception
            ' Only the message is kept; the type and stack of the original exception are lost.
            Throw New Exception(ex.Message)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as the other overloads, but both the header and the detail reads go through the
    ''' caller's transaction, and the range is chosen for the stored NextFolio.
    ''' </summary>
    Public Function GetSerieBySerie(ByVal SerieName As String, ByVal CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction) As CLS_SerieInfo
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", tn, SqlText(SerieName.Trim()))
            Dim dt As DataTable = CLS_SqlCommandWithTransaction.ExecuteDatable(Query)
            Dim Serie As CLS_SerieInfo = Nothing
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                With dt.Rows(0)
                    Serie = GetSerieHeader(Serie, dt.Rows(0))
                    GetSerieFoliosWithTransact(Serie, CLS_SqlCommandWithTransaction)
                    GetSerieRange(Serie, Serie.NextFolio)

                End With
            End If
            Return Serie
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Chooses the range that covers the given folio instead of NextFolio, so an existing folio can
    ''' be resolved to its approval data; passing 0 falls back to NextFolio.
    ''' </summary>
    Public Function GetSerieBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As Long) As CLS_SerieInfo
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", tn, SqlText(SerieName.Trim()))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Dim Serie As CLS_SerieInfo = Nothing
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                With dt.Rows(0)
                    Serie = GetSerieHeader(Serie, dt.Rows(0))
                    GetSerieFolios(Serie)
                    GetSerieRange(Serie, FolioNumber)

                End With
            End If
            Return Serie
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerieFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Adds to the existing Folios list, so Folios must not be Nothing and a second call would add
    ''' every row again. Result is never assigned, so the return value is always Nothing.
    ''' </summary>
    Private Function GetSerieFolios(ByVal SerieInfo As CLS_SerieInfo)
        Dim Result As Object = Nothing
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim dtn = m.GetDetailTableName(m_BookNamePrefix)
            ' The Id is formatted in as a number, so a series with Id 0 matches nothing because of
            ' num_doc>0.
            Dim Query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1});", dtn, SerieInfo.Id)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                For Each DetRow As DataRow In dt.Rows
                    Dim Folio = New CLS_FoliosInfo
                    With Folio
                        ' These columns are assigned without DBNull checks, so a NULL in any of
                        ' them throws a cast error; only serialKey and XmlFolios fall back to "".
                        .Id = DetRow("idDet")
                        .ApprovalNumber = DetRow("approvalNumber")
                        .ApprovalYear = DetRow("approvalYear")
                        .FirstFolio = DetRow("firstFolio")
                        .LastFolio = DetRow("lastFolio")
                        .SerialKey = IIf(IsDBNull(DetRow("serialKey")), "", DetRow("serialKey"))
                        .XmlFolios = IIf(IsDBNull(DetRow("XmlFolios")), "", DetRow("XmlFolios"))
                    End With
                    SerieInfo.Folios.Add(Folio)
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Same mapping as GetSerieFolios but executed through the given transaction, so the ranges are
    ''' read within the caller's unit of work.
    ''' </summary>
    Private Function GetSerieFoliosWithTransact(ByVal SerieInfo As CLS_SerieInfo, ByVal Transaction As CLS_SqlCommandWithTransaction)
        Dim Result As Object = Nothing
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim dtn = m.GetDetailTableName(m_BookNamePrefix)
            Dim Query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1});", dtn, SerieInfo.Id)
            Dim dt As DataTable = Transaction.ExecuteDatable(Query)
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                For Each DetRow As DataRow In dt.Rows
                    Dim Folio = New CLS_FoliosInfo
                    With Folio
                        .Id = DetRow("idDet")
                        .ApprovalNumber = DetRow("approvalNumber")
                        .ApprovalYear = DetRow("approvalYear")
                        .FirstFolio = DetRow("firstFolio")
                        .LastFolio = DetRow("lastFolio")
                        .SerialKey = IIf(IsDBNull(DetRow("serialKey")), "", DetRow("serialKey"))
                        .XmlFolios = IIf(IsDBNull(DetRow("XmlFolios")), "", DetRow("XmlFolios"))
                    End With
                    SerieInfo.Folios.Add(Folio)
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns the raw active header rows; no ranges are loaded and no range is chosen.
    ''' </summary>
    Public Function GetSeriesTable() As DataTable
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim Query = "select * from {0} where (num_doc>0) and (Active=1)"
            Query = String.Format(Query, m.GetHeaderTableName(m_BookNamePrefix))
            Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Active series excluding those flagged IsRetencion = 1; a NULL flag counts as 0 and is kept.
    ''' </summary>
    Public Function GetSeriesComprobantesTables() As DataTable
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim Query = "select * from {0} where (num_doc>0) and (Active=1) and (ISNULL(IsRetencion,0)<>1)"
            Query = String.Format(Query, m.GetHeaderTableName(m_BookNamePrefix))
            Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Filtro is placed verbatim as the first WHERE condition and may use the aliases s and us.
    ''' Because of the join, a series appears once per matching row of the user-series table.
    ''' </summary>
    Public Function GetSeriesComprobantesTables(ByVal Filtro As String) As DataTable
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim Query = "select s.* from {0} s inner join {1} us on s.series=us.serie where {2} and (s.num_doc>0) and (s.Active=1) and (ISNULL(s.IsRetencion,0)<>1)"
            Dim Tname As String = m.GetHeaderTableName(m_BookNamePrefix)
            Dim UserSerieTable As String = m.GetHeaderTableName("eFact_UserSerie")
            Query = String.Format(Query, Tname, UserSerieTable, Filtro)
            Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' All detail rows of every series, run through the base class ExecuteDatatable rather than
    ''' SqlHelper.
    ''' </summary>
    Public Function GetSeriesDetailsTable() As DataTable
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim Query = "select * from {0} where (num_doc>0)"
            Query = String.Format(Query, m.GetDetailTableName(m_BookNamePrefix))
            Return ExecuteDatatable(Query, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds header-only objects: Folios is not filled and no range fields are set. Returns an
    ''' empty list, not Nothing, when no rows come back.
    ''' </summary>
    Public Function GetSeries() As List(Of CLS_SerieInfo)
        Try
            Dim Series As New List(Of CLS_SerieInfo)
            Dim Serie As CLS_SerieInfo = Nothing
            Dim dt = GetSeriesTable()
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                For Each Row As DataRow In dt.Rows
                    Serie = New CLS_SerieInfo
                    Serie = GetSerieHeader(Serie, Row)
                    Series.Add(Serie)
                Next
            End If
            Return Series
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' For each non-retention active series, runs one batch on the detail table of its BookId that
    ''' drops any default constraint on GeneraISH and then changes the column to FLOAT if it exists.
    ''' Returns the value from the last batch, or False when there are no series.
    ''' </summary>
    Public Function UpdateGeneraISHFieldFromTable() As Boolean
        Dim m As New CLS_MAESTRA
        m.ConnectionString = ConnectionString
        Dim Series = GetSeriesComprobantes()
        Dim Result As Boolean
        Dim CommandText As String = String.Empty
        Try
            For Each Serie In Series
                Dim DTN = m.GetDetailTableName(Serie.BookId)
                Dim sqlCMD As StringBuilder
                ' A one-element String array handed to String.Format fills the ParamArray itself,
                ' so {0} in the lines below becomes DTN.
                Dim TableName() = {DTN}
                sqlCMD = New StringBuilder
                sqlCMD.AppendLine(String.Format("DECLARE @Val VARCHAR(50); "))
                sqlCMD.AppendLine(String.Format("SET @Val='' ", TableName))
                ' If the column has no default constraint, @Val stays '' and OBJECT_ID('') is
                ' NULL, so the drop below is skipped.
                sqlCMD.AppendLine(String.Format("SELECT @Val = name FROM sys.default_constraints WHERE parent_object_id = object_id(N'{0}') AND col_name(parent_object_id, parent_column_id) = 'GeneraISH';", TableName))
                sqlCMD.AppendLine(String.Format("IF OBJECT_ID(@Val) IS NOT NULL "))
                sqlCMD.AppendLine(String.Format("BEGIN "))
                ' The constraint name is only known at run time, so the ALTER TABLE has to be
                ' built as a string and executed dynamically.
                sqlCMD.AppendLine(String.Format("EXECUTE ('ALTER TABLE {0} DROP CONSTRAINT ' + @Val) ", TableName))
                sqlCMD.AppendLine(String.Format("END; "))
                ' The column change runs only when GeneraISH exists, so the batch can be repeated
                ' on tables that never had the column.
                sqlCMD.AppendLine(String.Format("IF EXISTS ("))
                sqlCMD.AppendLine(String.Format("SELECT * "))
                sqlCMD.AppendLine(String.Format("FROM INFORMATION_SCHEMA.COLUMNS "))
                sqlCMD.AppendLine(String.Format("WHERE COLUMN_NAME = 'GeneraISH' and TABLE_NAME='{0}'", TableName))
                sqlCMD.AppendLine(String.Format(") "))
                sqlCMD.AppendLine(String.Format("BEGIN"))
                sqlCMD.AppendLine(String.Format("ALTER TABLE {0} ALTER COLUMN GeneraISH FLOAT ", TableName))
                sqlCMD.AppendLine(String.Format("END;"))

                CommandText = sqlCMD.ToString()

                Result = SqlHelper.ExecuteNonQuery(CommandText, ConnectionString)
                CommandText = String.Empty
            Next
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' For each non-retention active series, finds the template id in dbCONF_BLOQ by BookId and
    ''' deletes the GeneraISH field entry of that template from dbDOC_CVE02. Returns the value from
    ''' the last batch, or False when there are no series.
    ''' </summary>
    Public Function DeleteUnnecessaryFieldsFromTemplate() As Boolean
        Dim Series = GetSeriesComprobantes()
        Dim Result As Boolean
        Dim CommandText As String = String.Empty
        Try
            For Each Serie In Series
                Dim strsqlCMD As StringBuilder
                strsqlCMD = New StringBuilder
                strsqlCMD.AppendLine(String.Format("DECLARE @IdPlantilla INT; "))
                ' With no dbCONF_BLOQ row @IdPlantilla stays NULL, and cve_doc = NULL matches
                ' nothing, so the delete then removes no rows.
                strsqlCMD.AppendLine(String.Format("SELECT @IdPlantilla = ISNULL(CVE_DOC, 0) FROM dbCONF_BLOQ WHERE CVE_BLOQ = {0}; ", Serie.BookId))
                strsqlCMD.AppendLine(String.Format("DELETE FROM dbDOC_CVE02 WHERE NOMBRE='GeneraISH' and cve_doc=@IdPlantilla;"))
                CommandText = strsqlCMD.ToString()
                Result = SqlHelper.ExecuteNonQuery(CommandText, ConnectionString)
                CommandText = String.Empty
            Next
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' List form of GetSeriesComprobantesTables: header-only objects, and an empty list when
    ''' nothing matches.
    ''' </summary>
    Public Function GetSeriesComprobantes() As List(Of CLS_SerieInfo)
        Try
            Dim Series As New List(Of CLS_SerieInfo)
            Dim Serie As CLS_SerieInfo = Nothing
            Dim dt = GetSeriesComprobantesTables()
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                For Each Row As DataRow In dt.Rows
                    Serie = New CLS_SerieInfo
                    Serie = GetSerieHeader(Serie, Row)
                    Series.Add(Serie)
                Next
            End If
            Return Series
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same as the parameterless form but limited by the user-series join and the Filtro condition.
    ''' </summary>
    Public Function GetSeriesComprobantes(ByVal Filtro As String) As List(Of CLS_SerieInfo)
        Try
            Dim Series As New List(Of CLS_SerieInfo)
            Dim Serie As CLS_SerieInfo = Nothing
            Dim dt = GetSeriesComprobantesTables(Filtro)
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                For Each Row As DataRow In dt.Rows
                    Serie = New CLS_SerieInfo
                    Serie = GetSerieHeader(Serie, Row)
                    Series.Add(Serie)
                Next
            End If
            Return Series
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up by num_doc with no num_doc&gt;0 filter, so any id present in the table can be
    ''' loaded. Returns Nothing when there is no row, and rethrows errors unwrapped, unlike the
    ''' lookups by name.
    ''' </summary>
    Public Function GetSerie(ByVal ID As Integer) As CLS_SerieInfo
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim Query = String.Format("select * from {0} where num_doc={1}", tn, ID)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Dim Serie As CLS_SerieInfo = Nothing
            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                With dt.Rows(0)
                    Serie = GetSerieHeader(Serie, dt.Rows(0))
                    GetSerieFolios(Serie)
                    GetSerieRange(Serie, Serie.NextFolio)
                End With
            End If
            Return Serie
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Increments the stored counter by one for SerieInfo.Id; the NextFolio on the object is
    ''' neither read nor changed. Returns what ExecuteNonQuery reports.
    ''' </summary>
    Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo) As Integer
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlCmd As String = String.Format("update {0} set NextFolio=NextFolio+1 where(num_doc={1});", tn, SerieInfo.Id.ToString())
            Return SqlHelper.ExecuteNonQuery(sqlCmd, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same increment, run on the caller's transaction so it commits or rolls back with the rest of
    ''' that work.
    ''' </summary>
    Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim result As Integer
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlCmd As String = String.Format("update {0} set NextFolio=NextFolio+1 where(num_doc={1});", tn, SerieInfo.Id.ToString())
            result = CLS_SQLCommandWithTransaction.ExecuteNonQuery(sqlCmd)
            Return result
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Sets the stored counter to an absolute value for SerieInfo.Id; nothing stops it from moving
    ''' backwards.
    ''' </summary>
    Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long) As Integer
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlCmd As String = String.Format("update {0} set NextFolio={2} where(num_doc={1});", tn, SerieInfo.Id.ToString(), NextFolio)
            Return SqlHelper.ExecuteNonQuery(sqlCmd, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Absolute set run on the caller's transaction.
    ''' </summary>
    Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long, ByVal CLS_SQLComandWithTransact As CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim tn = m.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlCmd As String = String.Format("update {0} set NextFolio={2} where(num_doc={1});", tn, SerieInfo.Id.ToString(), NextFolio)
            Return CLS_SQLComandWithTransact.ExecuteNonQuery(sqlCmd)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Rows of the SAT folios table for one rfc, matched exactly after escaping; an empty table
    ''' means nothing is registered for that rfc.
    ''' </summary>
    Public Function GetFoliosSATbyRFC(ByVal emisorRFC As String) As DataTable
        Dim sqlQuery As String
        Dim dtfolios As DataTable
        Dim t As String = SatFoliosTableName
        Try
            sqlQuery = "SELECT * FROM " + t + " WHERE rfc='" + SqlText(emisorRFC) + "'"
            dtfolios = ExecuteDatatable(sqlQuery, Nothing, Nothing)
            Return dtfolios
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetFoliosSATbyRFC: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Every row of the SAT folios table, unfiltered.
    ''' </summary>
    Public Function GetFoliosListadoSAT() As DataTable
        Try
            Dim t As String = SatFoliosTableName
            Dim sqlQuery As String = "SELECT * FROM " + t
            Dim dtfolios = ExecuteDatatable(sqlQuery, Nothing, Nothing)
            Return dtfolios
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetFoliosListadoSAT: {0}", ex.Message))
        End Try
    End Function

    Public Function SatFoliosTableExists() As Boolean
        Try
            ' Checks against the system connection string from the global configuration, not the
            ' instance ConnectionString used by the other queries.
            Return SqlHelper.TableExists(SatFoliosTableName, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim m = String.Format("CLS_SerieDAO.SatFoliosTableExists: {0}", ex.Message)
            ' The message is written to the console before it is rethrown.
            Console.WriteLine(m)
            Throw New Exception(m)
        End Try
    End Function

    ''' <summary>
    ''' Returns every SERIALKEY in the detail table of series rows with num_doc &gt; 0; matching
    ''' against SerialKey is left to the caller.
    ''' </summary>
    Function VerifyIfExistSerialKey(ByVal SerialKey As String) As DataTable
        Try
            Dim m As New CLS_MAESTRA()
            m.ConnectionString = ConnectionString
            Dim dtn = m.GetDetailTableName(m_BookNamePrefix)
            Dim sql = String.Format("SELECT SERIALKEY FROM {0} where num_doc > 0", dtn)
            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lists template books as Id and BookName. In LIKE, '_' matches any single character, so
    ''' '%eFact_S%' also catches names such as "eFactXS"; three names are excluded by exact match.
    ''' </summary>
    Function GetSimpleSeriesTemplateTable() As DataTable
        Try
            Dim sql As New StringBuilder
            sql.AppendLine("select cve_doc as Id, desc_doc as BookName")
            sql.AppendLine("from dbconf_doc where desc_doc like '%eFact_S%' and desc_doc <> 'eFact_Sucursales' and desc_doc <> 'eFact_SRecibidas09' and desc_doc <> 'efact_Supplier'")
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql.ToString, ConnectionString)
            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Builds an SQL fragment such as " or (ep.SerieReferencia in (''A'',''B''))" from the series
    ''' of operation types with TipoOperacion 2. The quotes are doubled, so the values read as
    ''' literals only once the fragment sits inside another quoted string. It returns an empty
    ''' string when there is nothing to add or on any error.
    ''' </summary>
    Public Function GetSeriesNotasCreditoQueryPart() As String
        Dim mn As New CLS_MAESTRA()
        mn.ConnectionString = ConnectionString
        Dim TableSeries = mn.GetHeaderTableName(m_BookNamePrefix)
        Dim OperTypes = mn.GetHeaderTableName("eFact_OperType")
        Dim HeadersResult As String = String.Empty

        Try
            ' The left outer join keeps operation types that have no series; their NULL Series
            ' turns into an empty entry ''''.
            Dim Query As String = String.Format("select F.Series,F.OperationType from {0} OT left outer join {1} F on F.OperationType= OT.num_doc where OT.TipoOperacion={2} and OT.num_doc>0", OperTypes, TableSeries, 2)

            Dim dataT As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)

            If dataT Is Nothing Then Return String.Empty

            For Each oRow As DataRow In dataT.Rows
                If String.IsNullOrEmpty(HeadersResult) Then
                    ' The first value opens the list without a comma; each later one is appended
                    ' with a leading comma.
                    HeadersResult = String.Format("''{0}''", oRow("Series").ToString())
                Else
                    HeadersResult = HeadersResult & String.Format(",''{0}''", oRow("Series").ToString())
                End If
            Next

            If Not String.IsNullOrEmpty(HeadersResult) Then
                HeadersResult = String.Format(" or (ep.SerieReferencia in ({0}))", HeadersResult)
            End If

            Return HeadersResult
        Catch ex As Exception
            ' Errors are swallowed here, so the caller's query simply runs without this extra
            ' condition.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Active series, with their BookId, whose OperationType is the num_doc of the 'PAGOS'
    ''' operation type. If the subquery returns more than one row, SQL Server raises an error; if it
    ''' returns none, no series match.
    ''' </summary>
    Public Function GetSeriesPAG() As DataTable
        Dim daoMAESTRA As New CLS_MAESTRA
        daoMAESTRA.ConnectionString = ConnectionString
        Dim TableSeries = daoMAESTRA.GetHeaderTableName(BookName)
        Dim TableTypeComp = daoMAESTRA.GetHeaderTableName("eFact_OperType")

        Dim Query = String.Format("SELECT Series,BookId FROM {0} WHERE Active=1 AND num_doc > 0 AND OperationType=(select NUM_DOC from {1} where TypeDescription = 'PAGOS')", TableSeries, TableTypeComp)
        Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
    End Function

End Class
End Namespace
