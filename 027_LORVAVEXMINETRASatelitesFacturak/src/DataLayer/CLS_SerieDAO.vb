' Reads and writes series records kept as an eBook structure: one header row per series plus
' detail rows holding its folio ranges. CLS_MAESTRA resolves the physical header and detail table
' names from BookName. Insert and Update pass field-value lists to the eBook Functions helpers,
' while the readers query SQL directly. Each reader fills the header with FillGeneralValues,
' appends the ranges with FillDetailValues and then calls SetLastFolioObtained to copy the range
' holding a given folio onto the series object. Overloads that take a
' CLS_SqlCommandWithTransaction keep the read and the NEXTFOLIO counter change inside the caller's
' transaction. The remaining members run batches over the per-series books, the FIELKSAT tables
' and the reset done by RestartProject.
Imports System.Text

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    ''' <summary>
    ''' ConnectionString, ExecuteDatatable and ExecuteNonQuery are not declared in this class, so
    ''' they come from CLS_BaseDataObject. Every non-shared query here runs against that inherited
    ''' ConnectionString, except the overloads that take a transaction or an alternate connection
    ''' string.
    ''' </summary>
    Public Class CLS_SerieDAO
        Inherits CLS_BaseDataObject
        ' Column names this class reads whose declarations the first commit lacks: the columns Insert writes.
        Private Const SerieActiveFieldname As String = "ACTIVE"
        ''' <summary>
        ''' The approval, folio and serial-key constants name columns of the detail table.
        ''' FillDetailValues reads them from each detail row.
        ''' </summary>
        Private Const SerieApprovalNumberFieldname As String = "APPROVALNUMBER"
        Private Const SerieApprovalYearFieldname As String = "APPROVALYEAR"
        ''' <summary>
        ''' SerieFolioIdFieldname and SerieIdFieldname are both "ID". The first is read from detail
        ''' rows into CLS_FoliosInfo.Id, and the second from the header row into CLS_SerieInfo.Id.
        ''' </summary>
        Private Const SerieFolioIdFieldname As String = "ID"
        Private Const SerieIdFieldname As String = "ID"
        Private Const SerieKeyFieldname As String = "SERIALKEY"
        Private Const SerieLastFolioFieldname As String = "LASTFOLIO"
        ''' <summary>
        ''' NEXTFOLIO exists in both tables. In the header it is the series counter read into
        ''' NextFolio. In a detail row it holds the first folio of the range and is read back as
        ''' FirstFolio.
        ''' </summary>
        Private Const SerieNextFolioFieldname As String = "NEXTFOLIO"
        Private Const SerieOperationTypeFieldname As String = "OPERATIONTYPE"
        Private Const SerieRfcFieldname As String = "RFCEMISOR"
        Private Const SerieSerieFieldname As String = "SERIE"

        ''' <summary>
        ''' Structure name of the series book. Every method passes it to CLS_MAESTRA to get the real
        ''' header or detail table name. The property has no declared type, so callers receive it as
        ''' Object.
        ''' </summary>
        Public Shared ReadOnly Property BookName()
            Get
                Return "__STRUCTURE_EMISOR_FACTURAK3.3_SERIES__"
            End Get
        End Property


#Region " Methods "
        ''' <summary>
        ''' Builds one header field list and one field list per folio range, then inserts them as a
        ''' single book entry. The new ID is written back into SerieInfo.Id and is also returned.
        ''' </summary>
        Public Function Insert(ByVal SerieInfo As CLS_SerieInfo) As Integer
            Try
                Dim lstMasterKeyFieldsValue As New List(Of Common.DataLayer.CLS_FieldValues)
                With SerieInfo
                    ' Trim runs before IIf evaluates anything, so Serie must not be Nothing. The
                    ' value passed on is the trimmed Serie text.
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("SERIE", IIf(IsDBNull(.Serie.Trim()), String.Empty, .Serie.Trim()), eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    ' On insert, the header counter starts at the series FirstFolio. Update writes
                    ' NextFolio into this column instead.
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("NEXTFOLIO", .FirstFolio, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))

                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("RFCEMISOR", .Rfc, eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("OPERATIONTYPE", .OperationType, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))

                    'Campo agregado 25 Noviembre 2015 PARA RELACIONAR SERIE CON PLANTILLA Y TIMBRAR
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("BOOKID", .BookId, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))

                    ' Booleans are stored as 1 or 0 and passed as strings. FillGeneralValues turns
                    ' them back into Boolean, so True becomes "1".
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("ACTIVE", CType(IIf(.Active, 1, 0), String), eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("ISRETENCION", CType(IIf(.IsRetencion, 1, 0), String), eBOOK.DataLayer.ModEnums.FieldType.FTInteger))

                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("TIMBRARFACTURA", .TimbraFactura, eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    ' OMITIR_FACTURA goes in as the string form of the Boolean. When reading,
                    ' FillGeneralValues converts it back and uses True if the column is null.
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("OMITIR_FACTURA", CType(.OmitirFactura, String), eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                End With


                ' Each inner list is one detail row. The outer list has one entry per
                ' CLS_FoliosInfo in SerieInfo.Folios, in list order. Folios must not be Nothing,
                ' or the loop throws.
                Dim lstDetailsFieldsValue As New List(Of List(Of Common.DataLayer.CLS_FieldValues))
                Dim lstFoliosFieldsValueRow As List(Of Common.DataLayer.CLS_FieldValues)

                For Each folioinfo As CLS_FoliosInfo In SerieInfo.Folios
                    lstFoliosFieldsValueRow = New List(Of Common.DataLayer.CLS_FieldValues)

                    With folioinfo
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("APPROVALNUMBER", .ApprovalNumber, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("APPROVALYEAR", .ApprovalYear, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        ' The range's FirstFolio goes into the detail NEXTFOLIO column. That is
                        ' the column FillDetailValues reads back as FirstFolio.
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("NEXTFOLIO", .FirstFolio, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("LASTFOLIO", .LastFolio, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("SERIALKEY", .SerialKey, eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                        ' XmlUrlFolios is written only here. Update's detail rows do not include
                        ' it.
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("XmlUrlFolios", .XmlFolios, eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    End With
                    lstDetailsFieldsValue.Add(lstFoliosFieldsValueRow)
                Next
                ' InsertinBook receives the header and detail lists together, and its integer
                ' result is treated as the new series ID.
                Dim ret As Integer = Functions.InsertinBook(BookName, lstMasterKeyFieldsValue, lstDetailsFieldsValue, ConnectionString)
                SerieInfo.Id = ret

                ' When the series name is empty, SERIE is written again through UpdateinBook. This
                ' call is keyed on the new ID and passes Nothing for the details.
                If SerieInfo.Serie = String.Empty Then
                    Dim lstFieldValues As New List(Of Common.DataLayer.CLS_FieldValues)
                    lstFieldValues.Add(New Common.DataLayer.CLS_FieldValues("SERIE", SerieInfo.Serie, eBOOK.DataLayer.ModEnums.FieldType.FTChar))

                    Functions.UpdateinBook(BookName, lstFieldValues, Nothing, CType(ret, Long), ConnectionString)
                End If


                Return ret



            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' UPDATE a Serie information - update header and details - all details are considered as 'inserted'
        ''' </summary>
        ''' <param name="SerieInfo">An object containing the Serie information in memory to be save</param>
        ''' <returns>The value returned by the eBOOK WinApp Functions.UpdateinBook process</returns>
        ''' <remarks>The Key field value passed to eBOOK Functions.UpdateinBook is the ID value on general (it corresponds to the Serie ID) Serie information to update</remarks>
        Public Function Update(ByVal SerieInfo As CLS_SerieInfo) As Integer
            ' The header is keyed on SerieInfo.Id, so the object must carry the ID that Insert or
            ' a reader produced.
            Try
                Dim lstMasterKeyFieldsValue As New List(Of Common.DataLayer.CLS_FieldValues)

                With SerieInfo
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("SERIE", IIf(IsDBNull(.Serie.Trim()), String.Empty, .Serie.Trim()), eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    ' Update writes the in-memory NextFolio counter, so a value changed by
                    ' SetNextFolio in the database is replaced by whatever the object holds.
                    ' ACTIVE and ISRETENCION are not part of this list.
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("NEXTFOLIO", .NextFolio, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))

                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("RFCEMISOR", .Rfc, eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("OPERATIONTYPE", .OperationType, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))

                    ''Campo agregado 25 Noviembre 2015 PARA RELACIONAR SERIE CON PLANTILLA Y TIMBRAR
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("BOOKID", .BookId, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))

                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("TIMBRARFACTURA", CType(.TimbraFactura, String), eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    lstMasterKeyFieldsValue.Add(New Common.DataLayer.CLS_FieldValues("OMITIR_FACTURA", CType(.OmitirFactura, String), eBOOK.DataLayer.ModEnums.FieldType.FTChar))

                End With


                Dim lstDetailsFieldsValue As New List(Of List(Of Common.DataLayer.CLS_FieldValues))
                Dim lstFoliosFieldsValueRow As List(Of Common.DataLayer.CLS_FieldValues)
                ' The detail rows repeat Insert's mapping except XmlUrlFolios. The same
                ' NEXTFOLIO-holds-FirstFolio rule applies.
                For Each FolioInfo As CLS_FoliosInfo In SerieInfo.Folios
                    lstFoliosFieldsValueRow = New List(Of Common.DataLayer.CLS_FieldValues)
                    With FolioInfo
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("APPROVALNUMBER", .ApprovalNumber, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("APPROVALYEAR", .ApprovalYear, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("NEXTFOLIO", .FirstFolio, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("LASTFOLIO", .LastFolio, eBOOK.DataLayer.ModEnums.FieldType.FTInteger))
                        lstFoliosFieldsValueRow.Add(New Common.DataLayer.CLS_FieldValues("SERIALKEY", .SerialKey, eBOOK.DataLayer.ModEnums.FieldType.FTChar))
                    End With
                    lstDetailsFieldsValue.Add(lstFoliosFieldsValueRow)
                Next

                ' The value returned is whatever UpdateinBook returns for this header key.
                Return Functions.UpdateinBook(BookName, lstMasterKeyFieldsValue, lstDetailsFieldsValue, SerieInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Recupera un objeto SerieInfo desde la base de datos dada su descripcion
        ''' </summary>
        ''' <param name="SerieName">Nomrbe de la serie a buscar</param>
        ''' <returns>Objeto CLS_SerieInfo</returns>
        Public Function GetSerieBySerie(ByVal SerieName As String) As CLS_SerieInfo
            ' Looks up a series by name on the default connection. It returns Nothing when no row
            ' matches, and otherwise a series with its ranges loaded and the range holding its
            ' NEXTFOLIO applied.
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                ' The name is trimmed and each apostrophe is doubled before being embedded. For
                ' example, A'1 becomes 'A''1' in the WHERE clause.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE SERIE = '{1}'", tableName.Trim(), SerieName.Trim().Replace("'", "''")), ConnectionString)
                Dim serieInfo As CLS_SerieInfo = Nothing

                If Not dt Is Nothing Then
                    ' Only the first matching row is used when several rows share the same SERIE.
                    If dt.Rows.Count > 0 Then
                        Dim dataRowSerie As DataRow = dt.Rows(0)
                        ' serieInfo is Nothing here, so FillGeneralValues creates the object.
                        serieInfo = Me.FillGeneralValues(serieInfo, dataRowSerie)
                        ' Ranges must be loaded before SetLastFolioObtained, because that method
                        ' walks Folios and throws if Folios is Nothing.
                        Me.FillDetailValues(serieInfo)

                        Me.SetLastFolioObtained(serieInfo, serieInfo.NextFolio)
                    End If
                End If

                Return serieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Recupera un objeto SerieInfo desde la base de datos dada su descripcion
        ''' </summary>
        ''' <param name="SerieName">Nombre de la serie a buscar</param>
        ''' <param name="connectionString_">ConnectionString alterna si se requiere usar una cadena de conexión distinta a la por default "ConnectionString"</param>
        ''' <returns>Objeto CLS_SerieInfo</returns>
        Public Function GetSerieBySerie(ByVal SerieName As String, ByVal connectionString_ As String) As CLS_SerieInfo
            ' This local hides the inherited ConnectionString only inside this method. The header
            ' lookup and the header query use the alternate string. FillDetailValues below
            ' resolves and reads the detail table through the instance's own ConnectionString.
            Dim ConnectionString As String = connectionString_
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                ' Unlike the first overload, the resolved table name is used as returned, without
                ' Trim.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE SERIE = '{1}'", tableName, SerieName.Trim().Replace("'", "''")), ConnectionString)
                Dim serieInfo As CLS_SerieInfo = Nothing

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim dataRowSerie As DataRow = dt.Rows(0)
                        serieInfo = Me.FillGeneralValues(serieInfo, dataRowSerie)
                        Me.FillDetailValues(serieInfo)

                        Me.SetLastFolioObtained(serieInfo, serieInfo.NextFolio)
                    End If
                End If

                Return serieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Llena el objeto serieInfo con los valores de la fila dada en dataRowSerie, si serieInfo es null se crea un nuevo objeto
        ''' </summary>
        ''' <param name="serieInfo">objeto SerieInfo a llenar</param>
        ''' <param name="dataRowSerie">objeto DataRow que contiene los datos</param>
        ''' <returns>serieInfo: Objeto asignado a la tabla interna</returns>
        Private Function FillGeneralValues(serieInfo As CLS_SerieInfo, dataRowSerie As DataRow) As CLS_SerieInfo
            ' Copies header columns into the series, replacing DBNull with a default per column.
            ' The defaults are 0 for Id and BookId, an empty string for Rfc, Serie and
            ' TimbraFactura, 1 for OperationType and NextFolio, False for Active and IsRetencion,
            ' and True for OmitirFactura.
            If serieInfo Is Nothing Then serieInfo = New CLS_SerieInfo()
            With serieInfo
                .Id = CType(IIf(Not IsDBNull(dataRowSerie(SerieIdFieldname)), dataRowSerie(SerieIdFieldname), 0), Integer)
                .Rfc = CType(IIf(Not IsDBNull(dataRowSerie(SerieRfcFieldname)), dataRowSerie(SerieRfcFieldname), String.Empty), String)
                .OperationType = CType(IIf(Not IsDBNull(dataRowSerie(SerieOperationTypeFieldname)), dataRowSerie(SerieOperationTypeFieldname), 1), TypeCFD)
                ' Serie is trimmed on read, which matches the trimming done by Insert, Update and
                ' the name lookups.
                .Serie = IIf(Not IsDBNull(dataRowSerie(SerieSerieFieldname)), dataRowSerie(SerieSerieFieldname).ToString().Trim(), String.Empty)
                .Active = CType(IIf(Not IsDBNull(dataRowSerie(SerieActiveFieldname)), dataRowSerie(SerieActiveFieldname), 0), Boolean)
                .NextFolio = CType(IIf(Not IsDBNull(dataRowSerie(SerieNextFolioFieldname)), dataRowSerie(SerieNextFolioFieldname), 1), Long)

                'Campo agregado 25 Noviembre 2015 RELACION CAMPO SERIE PLANTILLA FACTURA - TIMBRAR
                .BookId = CType(IIf(Not IsDBNull(dataRowSerie("BOOKID")), dataRowSerie("BOOKID"), 0), Integer)
                .IsRetencion = CType(IIf(Not IsDBNull(dataRowSerie("ISRETENCION")), dataRowSerie("ISRETENCION"), 0), Boolean)

                'Campo agregado 30 Mayo 2017
                .TimbraFactura = CType(IIf(Not IsDBNull(dataRowSerie("TIMBRARFACTURA")), dataRowSerie("TIMBRARFACTURA"), String.Empty), String)

                ' OmitirFactura is the only Boolean that defaults to True when null.
                .OmitirFactura = CType(IIf(Not IsDBNull(dataRowSerie("OMITIR_FACTURA")), dataRowSerie("OMITIR_FACTURA"), True), Boolean)

            End With
            Return serieInfo
        End Function

        ''' <summary>
        ''' Walks the ranges in Folios order and copies onto the series the approval number, year,
        ''' bounds, serial key and XML of each range accepting LastFolioObtained, so the last
        ''' accepting range wins. The test allows a folio one past a range's end. With range 1–100
        ''' and folio 101, 1 ≤ 101 and 100 ≥ 100, so that range matches. It throws when serieinfo or
        ''' its Folios is Nothing.
        ''' </summary>
        Private Sub SetLastFolioObtained(ByVal serieinfo As CLS_SerieInfo, ByVal LastFolioObtained As Long)
            If Not serieinfo Is Nothing Then
                If Not serieinfo.Folios Is Nothing Then

                    For Each fi As CLS_FoliosInfo In serieinfo.Folios
                        'Si el next folio (Ultimo folio utilizado) es mayor o igual al primer folio del intervalo
                        If LastFolioObtained = 0 Then
                            LastFolioObtained = serieinfo.NextFolio
                        End If
                        If Not fi Is Nothing And fi.FirstFolio <= LastFolioObtained And fi.LastFolio >= (LastFolioObtained - 1) Then
                            'Encontro un intervalo que contenga el folio mapearle la llave la serie
                            serieinfo.ApprovalNumber = fi.ApprovalNumber
                            serieinfo.ApprovalYear = fi.ApprovalYear
                            serieinfo.FirstFolio = fi.FirstFolio
                            serieinfo.LastFolio = fi.LastFolio
                            serieinfo.SerialKey = fi.SerialKey
                            serieinfo.XmlFolios = fi.XmlFolios
                        End If

                        ' When a range ends above the series LastFolio, the series LastFolio is
                        ' widened to that end and FirstFolio becomes LastFolioObtained. This can
                        ' overwrite the FirstFolio a match just set. For example, with ranges
                        ' 1–100 then 101–200 and folio 150, the second range matches, and the
                        ' widening step then leaves 101–200 unchanged because 200 is not below
                        ' 200.
                        If serieinfo.LastFolio < fi.LastFolio Then
                            serieinfo.LastFolio = fi.LastFolio
                            serieinfo.FirstFolio = LastFolioObtained
                        End If
                    Next
                Else
                    Throw New Exception("The folios list is nothing")
                End If
            Else
                Throw New Exception("serieInfo is nothing")
            End If
        End Sub

        ''' <summary>
        ''' Transactional read that also fixes NextFolio. With Re_Timbrar it is 0. Otherwise it is
        ''' the value GetFolioNumber returns within the same transaction. The caller's FolioNumber
        ''' then selects the range through SetLastFolioObtained.
        ''' </summary>
        Public Function GetSerieFolio(ByVal SerieName As String, FolioNumber As String, Transaction As CLS_SqlCommandWithTransaction, Optional Re_Timbrar As Boolean = False) As CLS_SerieInfo
            Try
                ' Only the table-name lookup goes through ConnectionString. The row itself is read
                ' through the transaction.
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim sentence As String = String.Format("SELECT * FROM {0} WHERE SERIE = '{1}'", tableName, SerieName.Trim().Replace("'", "''"))
                Dim dt As DataTable = Transaction.ExecuteDatable(sentence)
                Dim serieInfo As CLS_SerieInfo = Nothing

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then

                        Dim dataRowSerie As DataRow = dt.Rows(0)
                        serieInfo = Me.FillGeneralValues(serieInfo, dataRowSerie)
                        Dim NextFolio = CType(0, Long)
                        If Not Re_Timbrar Then
                            NextFolio = CType(Me.GetFolioNumber(serieInfo.Serie, FolioNumber, Transaction), Long)
                        End If

                        ' NextFolio is overwritten before the details load, so a zero here makes
                        ' SetLastFolioObtained fall back to 0 only when FolioNumber is also 0.
                        serieInfo.NextFolio = NextFolio
                        Me.FillDetailValues(serieInfo, Transaction)

                        ' FolioNumber must be a numeric string. A non-numeric value throws, and
                        ' the catch below rewraps the exception with its message.
                        Me.SetLastFolioObtained(serieInfo, CType(FolioNumber, Long))
                    End If
                End If

                Return serieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The function has no declared return type, so its Long result reaches callers as Object.
        ''' GetSerieFolio converts it again.
        ''' </summary>
        Public Function GetFolioNumber(ByVal Serie As String, FolioNumber As String, Transact As CLS_SqlCommandWithTransaction)
            Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Const DatePart As String = "dd/MM/yyyy"
            Dim Serieparam As Object
            ' Apostrophes in both inputs are doubled before the values are placed inside quoted
            ' SQL literals.
            Dim SerieValue As String = Replace(Serie, "'", "''")
            Dim FolioValue As String = Replace(FolioNumber, "'", "''")

            Dim QueryFolio As New StringBuilder
            QueryFolio.AppendFormat("IF CONVERT(VARCHAR(max), OBJECT_NAME(OBJECT_ID)) NOT IN ('{0}#IDX')", DatePart)
            QueryFolio.AppendFormat("   Declare @{0} smallint", DatePart)
            QueryFolio.AppendFormat("   Declare @{0} nvarchar(16)= '{1}'", DatePart, FolioValue)
            QueryFolio.AppendFormat("   Set @{0} = (Select ISNULL((Select RTRIM(LTRIM(SERIE)) From {1} Where SERIE = '{2}'), 0))", DatePart, tableName, SerieValue)
            QueryFolio.AppendFormat("   IF EXISTS(Select * From {1} Where SERIE = '{2}')", DatePart, tableName, SerieValue)
            QueryFolio.AppendFormat("", DatePart)
            QueryFolio.AppendFormat("BEGIN", DatePart)
            QueryFolio.AppendFormat("", DatePart)
            QueryFolio.AppendFormat("BEGIN", DatePart)
            QueryFolio.AppendFormat("   Select RTRIM(CAST(ISNULL(A.NEXTFOLIO,'{0}')AS Nvarchar(16))) AS NextFolio FROM {1} A LEFT JOIN {1} B ON A.IDSERIE=B.ID Where A.SERIE = '{2}'", DatePart, tableName, SerieValue)
            QueryFolio.AppendFormat("END", DatePart)
            QueryFolio.AppendFormat("Select @{0}", DatePart)
            QueryFolio.AppendFormat("END", DatePart)
            QueryFolio.AppendFormat("ELSE", DatePart)
            QueryFolio.AppendFormat("BEGIN", DatePart)
            QueryFolio.AppendFormat("", DatePart, tableName, SerieValue)
            QueryFolio.AppendFormat("Select @{0}", DatePart)
            QueryFolio.AppendFormat("END", DatePart)

            ' ExecuteScalar runs the built batch on the caller's transaction. Its single value is
            ' then converted to Long, so a null or non-numeric result throws.
            Serieparam = Transact.ExecuteScalar(QueryFolio.ToString())

            Return CType(Serieparam, Long)
        End Function

        ''' <summary>
        ''' Obtiene las series que pueden ser trabajadas mediante reciboNET
        ''' </summary>
        ''' <returns>Objeto List(Of SerieInfo)</returns>
        Public Function GetSeriesReciboNET() As List(Of CLS_SerieInfo)
            ' Filters GetSeries down to series whose receipt type description is exactly
            ' "Factura", a case-sensitive comparison. Each series makes one CLS_TipoComprobanteDAO
            ' lookup. GetSeries returns an empty list rather than Nothing, so no series at all
            ' yields Nothing here, while series with no match yield an empty list.
            Try
                Dim list As New List(Of CLS_SerieInfo)
                Dim response As New List(Of CLS_SerieInfo)
                list = GetSeries()
                If Not list Is Nothing Then
                    If list.Count > 0 Then
                        Dim tipoBAL As New CLS_TipoComprobanteDAO
                        Dim tipoComp As CLS_TipoComprobanteInfo
                        For Each item As CLS_SerieInfo In list
                            tipoComp = New CLS_TipoComprobanteInfo()
                            tipoComp = tipoBAL.GetTipoComprobante(item.OperationType)

                            If tipoComp.Descripcion = "Factura" Then
                                response.Add(item)
                            End If
                        Next
                        Return response
                    End If
                End If
            Catch ex As Exception
                ' Only the message survives into the new exception.
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same as the name lookup, but both header and details are read through the given
        ''' transaction. The parameter shares its type's name, so inside this method that name
        ''' refers to the argument.
        ''' </summary>
        Public Function GetSerieBySerie(ByVal SerieName As String, ByVal CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction) As CLS_SerieInfo
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim sentence As String = String.Format("SELECT * FROM {0} WHERE SERIE = '{1}'", tableName, SerieName.Trim().Replace("'", "''"))
                Dim dt As DataTable = CLS_SqlCommandWithTransaction.ExecuteDatable(sentence)
                Dim serieInfo As CLS_SerieInfo = Nothing

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then

                        Dim dataRowSerie As DataRow = dt.Rows(0)
                        serieInfo = Me.FillGeneralValues(serieInfo, dataRowSerie)

                        Me.FillDetailValues(serieInfo, CLS_SqlCommandWithTransaction)

                        Me.SetLastFolioObtained(serieInfo, serieInfo.NextFolio)
                    End If
                End If

                Return serieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns a Serie info obtained from the database system, filtering by its Serie name, also configures the 'SerieInfo.NExtFolio' based in the folio asigned to this method.
        ''' </summary>
        ''' <param name="SerieName">Serie name to filter the value in the database</param>
        Public Function GetSerieBySerieFolio(ByVal SerieName As String, FolioNumber As Long) As CLS_SerieInfo
            ' Same lookup as GetSerieBySerie, but the caller's folio picks the range. Passing 0
            ' makes SetLastFolioObtained use the header NEXTFOLIO instead.
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE SERIE = '{1}'", tableName, SerieName.Trim().Replace("'", "''")), ConnectionString)
                Dim serieInfo As CLS_SerieInfo = Nothing

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim dataRowSerie As DataRow = dt.Rows(0)
                        serieInfo = Me.FillGeneralValues(serieInfo, dataRowSerie)
                        Me.FillDetailValues(serieInfo)

                        Me.SetLastFolioObtained(serieInfo, FolioNumber)
                    End If
                End If

                Return serieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("GetSerieBySerie.GetSerieBySerie() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Appends one CLS_FoliosInfo per detail row whose IDSERIE equals the series ID. Folios
        ''' must already exist and is not cleared, so a second call duplicates the ranges. With no
        ''' declared return type, the function returns Nothing as Object.
        ''' </summary>
        Private Function FillDetailValues(ByVal serieinfo As CLS_SerieInfo)
            Dim dt_detail As DataTable = Nothing
            Dim dr_detail As DataRow
            Dim folioinfo As CLS_FoliosInfo
            Try
                Dim TableDetailName As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetDetailTableName(BookName)

                ' The ID is an integer and is formatted unquoted, for example IDSERIE = 42.
                dt_detail = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE IDSERIE = {1}", TableDetailName, serieinfo.Id), ConnectionString)

                If Not dt_detail Is Nothing Then
                    If dt_detail.Rows.Count > 0 Then

                        For Each dr_detail In dt_detail.Rows
                            folioinfo = New CLS_FoliosInfo()

                            ' The numeric detail columns are converted without a DBNull check, so
                            ' a null in any of them throws. Only SERIALKEY and XmlUrlFolios fall
                            ' back to empty strings.
                            folioinfo.Id = CType(dr_detail(SerieFolioIdFieldname), Integer)
                            folioinfo.ApprovalNumber = CType(dr_detail(SerieApprovalNumberFieldname), Integer)
                            folioinfo.ApprovalYear = CType(dr_detail(SerieApprovalYearFieldname), Integer)
                            ' The detail NEXTFOLIO column is the range's first folio, mirroring
                            ' how Insert writes FirstFolio.
                            folioinfo.FirstFolio = CType(dr_detail(SerieNextFolioFieldname), Long)
                            folioinfo.LastFolio = CType(dr_detail(SerieLastFolioFieldname), Long)
                            folioinfo.SerialKey = IIf(IsDBNull(dr_detail(SerieKeyFieldname)), String.Empty, dr_detail(SerieKeyFieldname))
                            folioinfo.XmlFolios = IIf(IsDBNull(dr_detail("XmlUrlFolios")), String.Empty, dr_detail("XmlUrlFolios"))

                            serieinfo.Folios.Add(folioinfo)

                        Next

                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Transactional twin of FillDetailValues. The detail table name is still resolved through
        ''' ConnectionString, while the rows come through the transaction.
        ''' </summary>
        Private Function FillDetailValues(ByVal serieinfo As CLS_SerieInfo, ByVal CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction)
            Dim dt_detail As DataTable = Nothing
            Dim dr_detail As DataRow
            Dim folioinfo As CLS_FoliosInfo
            Try
                Dim TableDetailName As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetDetailTableName(BookName)

                Dim detailTableSentece As String = String.Format("SELECT * FROM {0} WHERE IDSERIE = {1}", TableDetailName, serieinfo.Id)

                dt_detail = CLS_SqlCommandWithTransaction.ExecuteDatable(detailTableSentece)

                If Not dt_detail Is Nothing Then
                    If dt_detail.Rows.Count > 0 Then

                        For Each dr_detail In dt_detail.Rows
                            folioinfo = New CLS_FoliosInfo()

                            folioinfo.Id = CType(dr_detail(SerieFolioIdFieldname), Integer)
                            folioinfo.ApprovalNumber = CType(dr_detail(SerieApprovalNumberFieldname), Integer)
                            folioinfo.ApprovalYear = CType(dr_detail(SerieApprovalYearFieldname), Integer)
                            folioinfo.FirstFolio = CType(dr_detail(SerieNextFolioFieldname), Long)
                            folioinfo.LastFolio = CType(dr_detail(SerieLastFolioFieldname), Long)
                            folioinfo.SerialKey = IIf(IsDBNull(dr_detail(SerieKeyFieldname)), String.Empty, dr_detail(SerieKeyFieldname))
                            folioinfo.XmlFolios = IIf(IsDBNull(dr_detail("XmlUrlFolios")), String.Empty, dr_detail("XmlUrlFolios"))

                            serieinfo.Folios.Add(folioinfo)

                        Next
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Raw header table with every series and no filter. GetSeries maps it to objects.
        ''' </summary>
        Public Function GetSeriesTable() As DataTable
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", tableName), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' All series except those with OPERATIONTYPE 13, the value GetSeriesNotasCreditoQueryPart
        ''' selects on.
        ''' </summary>
        Public Function GetSeriesComprobantesTables() As DataTable
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE OPERATIONTYPE<>13", tableName), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Filtro is inserted verbatim after WHERE and may refer to the aliases SERIES and
        ''' FACTURAS. Because of the LEFT JOIN, a series with several matching comprobante rows
        ''' appears once per match.
        ''' </summary>
        Public Function GetSeriesComprobantesTables(ByVal Filtro As String) As DataTable
            Try
                Dim maestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim SeriesTable As String = maestra.GetHeaderTableName(BookName)
                Dim ComprobanteTable As String = maestra.GetHeaderTableName("__STRUCTURE_EMISOR_FACTURAK3.3_COMPROBANTES__")
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT SERIES.* FROM {0} SERIES LEFT JOIN {1} FACTURAS ON SERIES.SERIE=FACTURAS.Serie WHERE {2}", SeriesTable, ComprobanteTable, Filtro), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Every folio-range row of every series, unfiltered.
        ''' </summary>
        Public Function GetSeriesDetailsTable() As DataTable
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetDetailTableName(BookName)
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", tableName), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps each header row with FillGeneralValues only, so the returned series carry no ranges
        ''' from the detail table. No rows gives an empty list.
        ''' </summary>
        Public Function GetSeries() As List(Of CLS_SerieInfo)
            Dim serieinfo As CLS_SerieInfo = Nothing
            Try
                Dim lstseries As New List(Of CLS_SerieInfo)
                Dim dt As DataTable = Me.GetSeriesTable()
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            serieinfo = New CLS_SerieInfo()
                            serieinfo = Me.FillGeneralValues(serieinfo, dr)

                            lstseries.Add(serieinfo)
                        Next
                    End If
                End If

                Return lstseries
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' For each series from GetSeriesComprobantes, runs one batch against the detail table of
        ''' that series' BookId. The batch stages the newest certified FACTURA .xml row in #pdf and
        ''' #xml and may set URLPDF on one row. It then sets ISH on every row to one computed value.
        ''' The series list is loaded before the Try block.
        ''' </summary>
        Public Function UpdateGeneraISHFieldFromTable() As Boolean
            Dim result As Boolean
            Dim DetailTable As String
            Dim TableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim SeriesComprobantes As List(Of CLS_SerieInfo) = Me.GetSeriesComprobantes()

            Try
                For Each SerieInfo As CLS_SerieInfo In SeriesComprobantes
                    DetailTable = TableName.GetDetailTableName(SerieInfo.BookId)

                    ' A single-element String array passed to String.Format becomes its argument
                    ' list, so every {0} in the batch is DetailTable.
                    Dim cols() As String = New String() {DetailTable}

                    Dim sqlstr As New StringBuilder

                    sqlstr.AppendLine(String.Format(""))
                    ' #pdf holds one row: the XML path with the ArchivosXML segment replaced by
                    ' Pdf, plus that row's ID, taken from the newest row by CERTSAT.
                    sqlstr.AppendLine(String.Format("SELECT TOP 1 REPLACE(URLXML,'ArchivosXML','Pdf') AS Pdf,ID INTO #pdf FROM {0} WHERE UUID Like '%-%' and URLXML LIke '%FACTURA%' and URLXML Like '%.xml' order by CERTSAT DESC", cols))
                    sqlstr.AppendLine(String.Format("SELECT TOP 1 REPLACE(s1.URLXML,'ArchivosXML','ArchivosXML') AS Xml,s1.ID INTO #xml FROM {0} s1 left join {0} s2 ON s2.id-1=s1.id WHERE s1.UUID Like '%-%' and s1.URLXML LIke '%FACTURA%' and s1.URLXML Like '%.xml' order by s1.CERTSAT DESC", cols))
                    sqlstr.AppendLine(String.Format(""))
                    sqlstr.AppendLine(String.Format(""))
                    sqlstr.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM {0} WHERE ISH <> '' and CERTSAT IS NOT NULL and ID = (SELECT a.ID FROM {0} A LEFT JOIN {0} B ON A.ID + 1 = B.ID WHERE B.ISH <> '' and B.CERTSAT IS NOT NULL) and ID in (SELECT TOP 2 ID FROM {0} WHERE ISH <> '' and CERTSAT IS NOT NULL ORDER BY ID desc))", cols))
                    sqlstr.AppendLine(String.Format("BEGIN"))
                    sqlstr.AppendLine(String.Format(""))
                    sqlstr.AppendLine(String.Format(""))
                    sqlstr.AppendLine(String.Format(""))
                    sqlstr.AppendLine(String.Format("UPDATE A SET A.URLPDF=B.Pdf from {0} A JOIN #pdf B ON A.ID = B.ID WHERE A.ID = (Select case when MAX(ID) > 1 THEN MAX(ID) WHEN MAX(ID) > 0 and (SELECT MAX(ID) FROM {0} WHERE ISH = '' and CERTSAT IS not NULL) < 2 THEN 2 WHEN MAX(ID) > 0 THEN 1 ELSE 0 End FROM {0} WHERE ISH <> '' and CERTSAT IS NOT NULL) ", cols))
                    sqlstr.AppendLine(String.Format("END"))
                    sqlstr.AppendLine(String.Format(""))
                    ' The CASE takes the highest ID among rows with non-empty ISH and non-null
                    ' CERTSAT. With max 5 the result is 5. With max 1 the result is 2 when the
                    ' highest empty-ISH certified ID is under 2, and 1 otherwise or when that
                    ' subquery is null. With no such rows, MAX is null, every WHEN fails, and the
                    ' result is 0.
                    sqlstr.AppendLine(String.Format("UPDATE A SET A.ISH = (Select case when MAX(ID) > 1 THEN MAX(ID) WHEN MAX(ID) > 0 and (SELECT MAX(ID) FROM {0} WHERE ISH = '' and CERTSAT IS not NULL) < 2 THEN 2 WHEN MAX(ID) > 0 THEN 1 ELSE 0 End FROM {0} WHERE ISH <> '' and CERTSAT IS NOT NULL) from {0} A", cols))
                    sqlstr.AppendLine(String.Format(""))

                    ' result is overwritten on each pass, so it reflects only the last series
                    ' batch. An empty series list returns False.
                    result = SqlHelper.ExecuteNonQuery(sqlstr.ToString, ConnectionString) <> 0
                Next

                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' For each series from GetSeriesComprobantes, updates the plain table and column built
        ''' from its BookId. With BookId 7 these are __STRUCTURE_EMISOR_FACTURAK3.3_PLAIN_7__ and
        ''' 7_CADENVIOMAIL. As in UpdateGeneraISHFieldFromTable, only the last series decides the
        ''' returned Boolean.
        ''' </summary>
        Public Function DeleteUnnecessaryFieldsFromTemplate() As Boolean
            Dim result As Boolean
            Dim SeriesComprobantes As List(Of CLS_SerieInfo) = Me.GetSeriesComprobantes()

            Try
                For Each SerieInfo As CLS_SerieInfo In SeriesComprobantes
                    Dim sqlstr As New StringBuilder

                    sqlstr.AppendLine(String.Format("DECLARE @CadENVIOMAIL varchar(254)"))
                    sqlstr.AppendLine(String.Format("UPDATE __STRUCTURE_EMISOR_FACTURAK3.3_PLAIN_{0}__ SET {0}_CADENVIOMAIL=NULL WHERE {0}_CADENVIOMAIL=@CadENVIOMAIL", SerieInfo.BookId))
                    sqlstr.AppendLine(String.Format(""))

                    result = SqlHelper.ExecuteNonQuery(sqlstr.ToString(), ConnectionString) <> 0
                Next

                Return result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Header-only objects for every series except OPERATIONTYPE 13, with no ranges loaded. No
        ''' rows gives an empty list.
        ''' </summary>
        Public Function GetSeriesComprobantes() As List(Of CLS_SerieInfo)
            Dim serieinfo As CLS_SerieInfo = Nothing
            Try
                Dim lstseries As New List(Of CLS_SerieInfo)
                Dim dt As DataTable = Me.GetSeriesComprobantesTables()
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            serieinfo = New CLS_SerieInfo()
                            serieinfo = Me.FillGeneralValues(serieinfo, dr)

                            lstseries.Add(serieinfo)
                        Next
                    End If
                End If

                Return lstseries
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same mapping over the joined, caller-filtered query. A series can appear more than once
        ''' when the join repeats it.
        ''' </summary>
        Public Function GetSeriesComprobantes(ByVal Filtro As String) As List(Of CLS_SerieInfo)
            Dim serieinfo As CLS_SerieInfo = Nothing
            Try
                Dim lstseries As New List(Of CLS_SerieInfo)
                Dim dt As DataTable = Me.GetSeriesComprobantesTables(Filtro)
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            serieinfo = New CLS_SerieInfo()
                            serieinfo = Me.FillGeneralValues(serieinfo, dr)

                            lstseries.Add(serieinfo)
                        Next
                    End If
                End If

                Return lstseries
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks a series up by its numeric ID, embedded unquoted. It returns Nothing when the ID
        ''' is absent, and otherwise loads the ranges and applies the range holding the header
        ''' NEXTFOLIO.
        ''' </summary>
        Public Function GetSerie(ByVal ID As Integer) As CLS_SerieInfo
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID = {1}", tableName, ID), ConnectionString)
                Dim serieInfo As CLS_SerieInfo = Nothing

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        Dim dataRowSerie As DataRow = dt.Rows(0)
                        serieInfo = Me.FillGeneralValues(serieInfo, dataRowSerie)
                        Me.FillDetailValues(serieInfo)

                        Me.SetLastFolioObtained(serieInfo, serieInfo.NextFolio)
                    End If
                End If

                Return serieInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Especifica manualmente cual sera el siguiente folio a consumir
        ''' </summary>
        ''' <param name="SerieInfo">Información de la serie que se va a actualizar</param>
        ''' <returns>Numero de registros afectados</returns>
        Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo) As Integer
            ' The increment runs as one UPDATE on the stored column, so it does not depend on the
            ' in-memory NextFolio, and that property is not changed. The result is 1 when the ID
            ' exists and 0 when it does not.
            Try
                Dim TableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Return SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET NEXTFOLIO = NEXTFOLIO+1 WHERE ID = {1}", TableName, SerieInfo.Id.ToString()), ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same increment inside the caller's transaction, so it commits or rolls back with the
        ''' folio read done through the same CLS_SqlCommandWithTransaction.
        ''' </summary>
        Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo, CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
            Try
                Dim TableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim sentence = String.Format("UPDATE {0} SET NEXTFOLIO = NEXTFOLIO+1 WHERE ID = {1}", TableName, SerieInfo.Id.ToString())
                Return CLS_SQLCommandWithTransaction.ExecuteNonQuery(sentence)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Especifica manualmente cual sera el siguiente folio a consumir
        ''' </summary>
        ''' <param name="SerieInfo">Información de la serie que se va a actualizar</param>
        ''' <param name="NextFolio">Valor que se va a fijar como el siguiente folio a usar</param>
        ''' <returns>Numero de registros afectados</returns>
        Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long) As Integer
            ' Format slot {2} is the folio and {1} is the ID. For example, ID 4 and folio 120 give
            ' UPDATE table SET NEXTFOLIO = 120 WHERE ID = 4. The database stores the value as
            ' given.
            Try
                Dim TableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Return SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET NEXTFOLIO = {2} WHERE ID = {1}", TableName, SerieInfo.Id.ToString(), NextFolio), ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Especifica manualmente cual sera el siguiente folio a consumir
        ''' </summary>
        ''' <param name="SerieInfo">Información de la serie que se va a actualizar</param>
        ''' <param name="NextFolio">Valor que se va a fijar como el siguiente folio a usar</param>
        ''' <returns>Numero de registros afectados</returns>
        Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long, ByVal CLS_SQLComandWithTransact As CLS_SqlCommandWithTransaction) As Integer
            ' Transactional twin of SetNextFolioTo, with the same argument order in the format
            ' string.
            Try
                Dim TableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                Dim sentence As String = String.Format("UPDATE {0} SET NEXTFOLIO = {2} WHERE ID = {1}", TableName, SerieInfo.Id.ToString(), NextFolio)
                Return CLS_SQLComandWithTransact.ExecuteNonQuery(sentence)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Shared, so it needs no instance connection. It runs the embedded Create_FIELKSAT_tables
        ''' script on the system connection string after replacing every ##path## with
        ''' completeLocalPath. An empty script skips execution and returns the Boolean default,
        ''' False. A failure is printed to the console and rethrown with the message.
        ''' </summary>
        Public Shared Function CreateFolioSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
            Dim sqlCreateTable As String
            Try
                sqlCreateTable = Replace(My.Resources.ScriptsNET.Create_FIELKSAT_tables, "##path##", completeLocalPath)
                If Not String.IsNullOrEmpty(sqlCreateTable) Then
                    SqlHelper.ExecuteNonQuery(sqlCreateTable, Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString, 999)
                    Return True
                End If
            Catch ex As Exception
                Dim errors As String = String.Format("Error al crear las tablas FIELKSAT_FOLIOSFACTURA y FIELKSAT_SERIES, intentando ejecutar el query: {0}", ex.Message)
                Console.WriteLine(errors)
                Throw New Exception(errors)
            End Try
        End Function

        Public Function GetFoliosSATbyRFC(ByVal emisorRFC As String) As DataTable
            Dim sqlSelect As String
            Dim FieldKSAT_FoliosFactura_TableName As String = DataLayer.TableNames.FIELKSAT_FOLIOSFACTURA_TableName
            Try
                ' The statement is built by concatenating Queries fragments around the
                ' FIELKSAT_FOLIOSFACTURA table name. The RFC is embedded as a quoted literal with
                ' its apostrophes doubled.
                sqlSelect = DataLayer.Queries.TableExistsFormat + FieldKSAT_FoliosFactura_TableName + DataLayer.Queries.SelectWhereFormat + "RFC_EMISOR = '" + Replace(emisorRFC, "'", "''") + "'"
                Return ExecuteDatatable(sqlSelect, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener los folios de factura de la tabla temporal, intentando ejecutar el query: {0}", ex.Message))
            End Try
        End Function

        Public Function GetFoliosListadoSAT() As DataTable
            Try
                ' Runs the fixed GetFoliosListadoSAT query through the base class, with no
                ' parameters.
                Return ExecuteDatatable(DataLayer.Queries.GetFoliosListadoSAT, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener los folios de factura a Datatable intentando ejecutar el query: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Funcion que restablece todos las tablas de series en sus valores de folios
        ''' </summary>
        ''' <remarks>Borra los detalles de las tablas de folios y vuelve a insertarlos desde las tablas de instalacion, tambien limpia los campos de tablas de control necesarios para que procs
        ''' tome nuevamente los controles de series y tambien reestablece la clave y cadena xml de los folios en la serie</remarks>
        Public Function RestartProject() As Integer
            ' The steps run in order, each as its own ExecuteNonQuery. Only the row count of the
            ' last statement executed is returned.
            Try
                Dim maestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim struc0_table As String = maestra.GetHeaderTableName(BookName)
                Dim sqlDelete As String
                Dim rowsAffected As Integer

                'Borramos los detalles antes de insertar, para evitar duplicados
                sqlDelete = String.Format(DataLayer.Queries.Remove_Folio_Details_Records, struc0_table)
                ' Detail records are removed first so that the inserts in the next loop do not
                ' duplicate rows.
                rowsAffected = ExecuteNonQuery(sqlDelete.ToString(), Nothing, Nothing)

                'obtenemos las series
                Dim bal As New BusinessLayer.CLS_SerieBAL()
                ' The series list comes through CLS_SerieBAL rather than this class's GetSeries.
                Dim listSeries As List(Of CLS_SerieInfo) = bal.GetSeries()

                'regeneramos la informacion
                Dim structure_table_header As String
                Dim structure_table_detail As String
                Dim sentenceInsertFolio As String
                Dim sql As StringBuilder
                For Each serie As CLS_SerieInfo In listSeries
                    'Restituimos los folios en la tabla series desde la tabla en el bookid de series
                    structure_table_header = maestra.GetHeaderTableName(serie.BookId).ToString().Trim()
                    structure_table_detail = maestra.GetDetailTableName(serie.BookId).ToString().Trim()
                    sentenceInsertFolio = String.Format(DataLayer.Queries.RestartProject_InsertDataInDetailsFoliosFromHeader, structure_table_header, structure_table_detail)
                    sql = New StringBuilder()
                    ' The delete and the insert are combined into one string, so they go to the
                    ' server as a single batch.
                    sql.AppendFormat(DataLayer.Queries.DeleteTableFormat, structure_table_header, structure_table_detail, DataLayer.Queries.AllRecordsFormat)
                    sql.AppendFormat(DataLayer.Queries.AppendSqlFormat, sentenceInsertFolio)
                    rowsAffected = ExecuteNonQuery(sql.ToString(), Nothing, Nothing)
                Next

                'Obtenemos las series utilizadas en comprobantes...
                Dim comprobantebal As New BusinessLayer.CLS_ComprobanteBAL()
                ' Each row gives a comprobante book's header table, detail table and serie value
                ' through the cheader, cdetail and cserie column names exposed by
                ' CLS_ComprobanteBAL.
                Dim dt As DataTable = comprobantebal.GetComprobantesTables()
                'restauramos la url del documento xml con sello y el cadena codificada de los comprobantes
                For Each dr As DataRow In dt.Rows
                    structure_table_header = dr(comprobantebal.cheader).ToString().Trim()
                    structure_table_detail = dr(comprobantebal.cdetail).ToString().Trim()
                    ' sentenceInsertFolio is reused here to hold the row's serie value, which
                    ' fills InsertFoliosFastFormat.
                    sentenceInsertFolio = dr(comprobantebal.cserie).ToString().Trim()
                    sql = New StringBuilder()
                    sql.AppendFormat(DataLayer.Queries.DeleteTableFormat, structure_table_header, structure_table_detail, DataLayer.Queries.AllRecordsFormat)
                    sql.AppendFormat(DataLayer.Queries.InsertFoliosFastFormat, sentenceInsertFolio)
                    rowsAffected = ExecuteNonQuery(sql.ToString(), Nothing, Nothing)
                Next

                ''Limpiamos la tabla detalle
                Dim comprobantes_table_header As String = maestra.GetHeaderTableName(CLS_ComprobanteInfo.BookName.ToString())
                dt = comprobantebal.GetComprobantesTables()
                'Eliminamos los campos de folios timbrados con problemas
                sql = New StringBuilder()
                sql.AppendFormat(DataLayer.Queries.DeleteTableFormat, comprobantes_table_header, DataLayer.Queries.AllRecordsFormat)
                sql.AppendFormat(DataLayer.Queries.AppendSqlFormat, CLS_ComprobanteInfo.BookName.ToString())
                rowsAffected = ExecuteNonQuery(sql.ToString(), Nothing, Nothing)

                'Eliminamos la tabla de equivalencias, en caso de que exista
                Dim sql_deleteEquivalencias As New StringBuilder()
                ' The equivalences table is checked on the system connection string and cleared
                ' only when it exists.
                If Global.LORVAVEX.EVRERA.DataAccess.SqlHelper.TableExists(DataLayer.TableNames.FIELKSAT_EQUIVPRODSERVCFD_TableName, Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
                    sql_deleteEquivalencias.AppendFormat(DataLayer.Queries.DeleteTableFormat, DataLayer.TableNames.FIELKSAT_EQUIVPRODSERVCFD_TableName, DataLayer.Queries.AllRecordsFormat)
                    rowsAffected = ExecuteNonQuery(sql_deleteEquivalencias.ToString(), Nothing, Nothing)
                End If

                Return rowsAffected
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetComprobantes() : {0}", ex.Message))
            End Try
        End Function

        Public Function SatFoliosTableExists() As Boolean
            Dim exists As Boolean
            Try
                ' The existence check uses the system connection string, not the instance
                ' ConnectionString. A failure is printed and rethrown with the message.
                exists = Global.LORVAVEX.EVRERA.DataAccess.SqlHelper.TableExists(DataLayer.TableNames.FIELKSAT_FOLIOSFACTURA_TableName, Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                Return exists
            Catch ex As Exception
                Dim ErrorString As String = String.Format("Error al verificar la existencia de la tabla: {0}", ex.Message)
                Console.WriteLine(ErrorString)
                Throw New Exception(ErrorString)
            End Try
        End Function

        Public Function VerifyIfExistSerialKey(ByVal SerialKey As String) As DataTable
            Try
                Dim tableName = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetDetailTableName(BookName)
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT 1 FROM {0}", tableName), ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio() : {0}", ex.Message))
            End Try
        End Function

        Public Function GetSimpleSeriesTemplateTable() As DataTable
            Try
                ' Reads from a literal table name rather than one resolved through CLS_MAESTRA. It
                ' returns each distinct non-empty SERIE with FOLIO above 0 and no FECHAENVIO.
                Dim sentenceSelect As New StringBuilder("SELECT DISTINCT SERIE FROM __STRUCTURE_EMISOR_FACTURAK3.3_ESTATUS__")
                sentenceSelect.AppendLine()
                sentenceSelect.AppendLine("WHERE FOLIO > 0 AND FECHAENVIO IS NULL AND LEN(SERIE)>0")
                Return SqlHelper.ExecuteDatatable(sentenceSelect.ToString(), ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio() : {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds a WHERE clause over series names. For example, rows A and B give WHERE SERIE IN
        ''' ([A],[B]). No rows, a null table or any exception all give an empty string.
        ''' </summary>
        Public Function GetSeriesNotasCreditoQueryPart() As String
            Dim maestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim SeriesTable As String = maestra.GetHeaderTableName(BookName)
            Dim ComprobanteTable As String = maestra.GetHeaderTableName("__STRUCTURE_EMISOR_FACTURAK3.3_SERIES_PAG_TO_COMPLETE__")
            Dim FirstSerie As String = String.Empty
            Dim QueryPart As String = ComprobanteTable
            Dim dt As DataTable
            Try
                ' The SELECT reads from QueryPart, the header table of the SERIES_PAG_TO_COMPLETE
                ' book. It takes at most two SERIE values with OPERATIONTYPE 13, because the {2}
                ' slot is 2.
                dt = SqlHelper.ExecuteDatatable(String.Format("SELECT TOP {2} SERIE FROM {0} WHERE OPERATIONTYPE = 13", QueryPart, SeriesTable, 2), ConnectionString)
                If dt Is Nothing Then Return String.Empty
                For Each dr As DataRow In dt.Rows
                    If String.IsNullOrEmpty(FirstSerie) Then
                        FirstSerie = String.Format("[{0}]", dr("SERIE").ToString())
                    Else
                        FirstSerie &= String.Format(",[{0}]", dr("SERIE").ToString())
                    End If
                Next
                If Not String.IsNullOrEmpty(FirstSerie) Then FirstSerie = String.Format("WHERE SERIE IN ({0})", FirstSerie)
                Return FirstSerie
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function


        ''' <summary>
        ''' Formats Queries.GetSeriesPAG with the header table of the series book as {0} and the
        ''' header table of the SERIES_PAG_TO_COMPLETE book as {1}, then runs it on
        ''' ConnectionString.
        ''' </summary>
        Public Function GetSeriesPAG() As DataTable
            Dim eBookDAO As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim structureHeader_BookName As String = eBookDAO.GetHeaderTableName(BookName)
            Dim structureDetails_BookName As String = eBookDAO.GetHeaderTableName("__STRUCTURE_EMISOR_FACTURAK3.3_SERIES_PAG_TO_COMPLETE__")
            Return SqlHelper.ExecuteDatatable(String.Format(DataLayer.Queries.GetSeriesPAG, structureHeader_BookName, structureDetails_BookName), ConnectionString)
        End Function


#End Region

    End Class
End Namespace
