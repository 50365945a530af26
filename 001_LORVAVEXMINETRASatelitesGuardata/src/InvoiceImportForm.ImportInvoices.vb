' Pulls invoice rows from an external SQL table into XML files on disk, sorts those files into
' per-receiver folders, and keeps a small XML settings file for the import form.
' ValidateConfiguration sets _serverConfig, _bindingFields and the connection string, and
' ImportInvoices reads them, so validation has to succeed before any import. ImportInvoices writes
' every row into a working folder for one report and date range, then moves the files into folders
' named after the first part of their file names. ProcessProjects runs the import once per project
' entry, switching the global project configuration through ApplyProjectLicense and restoring the
' starting project code afterwards. LoadImportBatch and SaveImportBatch read and write an
' ImportBatch through a DataSet stored as XML in the current directory.
Imports System.IO
Imports System.Text
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Partial Public NotInheritable Class InvoiceImportForm
    Inherits eBookGeneralRibbonForm

#Region " Procedimientos "

    ''' <summary>
    ''' Returns True only after a config id is resolved, the configuration exists, matching binding
    ''' fields are found and the layout check passes. Each failed step shows a message box and
    ''' returns False. On success the form fields used by ImportInvoices are left populated.
    ''' </summary>
    Private Function ValidateConfiguration() As Boolean
        Dim cfgKey As String = StringLookup.GetString(1663668778)
        Dim key As String = StringLookup.GetString(1663668811)

        ' An id of zero or less counts as unset, so a lookup by the two keys is tried before
        ' asking the user.
        If GetConfigId() <= 0 Then
            SetConfigId(CLS_InterfazSql_BAL.FindFirstConfigIdByKey(cfgKey, key))
        End If

        ' GetConfigId is read again after the dialog closes, so the existence check below sees any
        ' id stored while ConfigurationForm was open.
        If GetConfigId() <= 0 AndAlso MessageBox.Show(StringLookup.GetString(1663668855), StringLookup.GetString(1663639520), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            Dim f As New ConfigurationForm
            f.ShowDialog()
            f.Dispose()
        End If

        Dim info As CLS_ExternalTable_Info
        If CLS_InterfazSql_BAL.ConfigExists(cfgKey, GetConfigId(), key) Then
            info = New CLS_ExternalTable_Info()
            ' The object returned by LoadOrSaveFromFile replaces the newly created instance, so
            ' info holds whatever that call produces for cfgKey.
            info = info.LoadOrSaveFromFile(cfgKey)
        Else
            MessageBox.Show(StringLookup.GetString(1663668929), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' Find returns Nothing when no entry matches both the id and the key.
        _serverConfig = info.ServerConfig.Find(Function(x) x.Id = GetConfigId() AndAlso x.Key = key)
        _bindingFields = info.BindingFields.Find(Function(y) y.ConfigId = GetConfigId() AndAlso y.ConfigKey = key)

        If _bindingFields Is Nothing Then
            MessageBox.Show(StringLookup.GetString(1663669072), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' The connection string is stored before the layout check so the business-layer instance
        ' below can be given it.
        SetConnectionString(SqlHelper.BuildSQLConnectionString(_serverConfig.Server, _serverConfig.UserName, _serverConfig.Password, _serverConfig.DataBaseName))

        Try
            Dim interfazSqlBAL As New CLS_InterfazSql_BAL() With
                {
                    .ConnectionString = GetConnectionString()
                }
            ' Any exception from the layout check is shown to the user and becomes a False result
            ' instead of propagating.
            interfazSqlBAL.LayoutCheckConfig(info, GetConfigId(), key)
        Catch x As Exception
            MessageBox.Show(x.Message, StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the run completes, otherwise throws an exception naming RepId and the date
    ''' range. processedRows is ByRef and only ever increases, so a caller importing several reports
    ''' gets a running total, while i counts only this call's rows.
    ''' </summary>
    Public Function ImportInvoices(ByVal balSQL As CLS_InterfazSql_BAL, ByVal tabName As String, ByVal dateFrom As DateTime, ByVal dateTo As DateTime, ByVal destination As String, ByVal RepId As Integer, ByVal rtName As String, ByVal sIgnore As SplashScreenManager, ByRef processedRows As Integer) As Boolean

        Dim dt As DataTable = Nothing
        ' The working folder name is built from rtName, RepId and both formatted dates, so each
        ' report and range gets its own folder under destination.
        Dim newDirectory As String = Path.Combine(destination, String.Format(StringLookup.GetString(1663669136), rtName, RepId, dateFrom.ToString(StringLookup.GetString(1663669604)), dateTo.ToString(StringLookup.GetString(1663669604))))
        Dim customerRFC As String
        Dim serie As String
        Try
            ' Reads _serverConfig and _bindingFields, so ValidateConfiguration must have filled
            ' them before this call.
            dt = balSQL.GetComprobantes(_serverConfig.TableName, _bindingFields, CLS_InterfazSql_BAL.GetFilterByDateRange(tabName, dateFrom, dateTo))

            If Not Directory.Exists(newDirectory) Then
                Directory.CreateDirectory(newDirectory)
            End If

            Dim i As Integer = 0
            For Each dr As DataRow In dt.Rows
                ' The column text is encoded with the system default code page and then decoded as
                ' UTF-8. ASCII text comes through unchanged, and for other characters the result
                ' depends on that code page.
                Dim content = Encoding.Default.GetBytes(dr(StringLookup.GetString(1663669913)).ToString)
                customerRFC = dr(StringLookup.GetString(1663639813)).ToString
                Dim xmlContent As String = Encoding.UTF8.GetString(content)
                ' This line runs outside the per-row Try, so a date column that CDate cannot
                ' convert aborts the whole import through the outer Catch.
                Dim file As String = Path.Combine(newDirectory, String.Format(StringLookup.GetString(1663669126), dr(StringLookup.GetString(1663640788)).ToString, CDate(dr(StringLookup.GetString(1663668700))).ToString(StringLookup.GetString(1663669604)), customerRFC))
                Try
                    ' Rows with a blank customerRFC produce no file and no failure record, yet
                    ' they are still counted below.
                    If Not String.IsNullOrWhiteSpace(customerRFC) Then
                        CLS_Xml.WriteXMLString(file, xmlContent)
                    End If
                Catch qq As Exception
                    'SE CAPTURA EL ERROR DE COMPROBANTES AL PARECER CORRUPTO Y SE GUARDA EN GIMPORTFAIL 
                    Dim BrokenBal As New CLS_gImportFail_BAL
                    Dim BrokenEntity As New CLS_gImportFail_Info
                    ' The same customerRFC value is used both for the Id lookup and as the UUID of
                    ' the failure record.
                    BrokenEntity.Id = BrokenBal.GetId(customerRFC, Nothing)
                    BrokenEntity.UUID = customerRFC
                    BrokenEntity.Serie = dr(StringLookup.GetString(1663639779)).ToString
                    BrokenEntity.Folio = dr(StringLookup.GetString(1663650629)).ToString
                    With BrokenEntity
                        serie = dr(StringLookup.GetString(1663635089)).ToString.Trim()
                        ' An empty serie is replaced by the upper-cased CustomField1, unless that
                        ' value equals the looked-up string.
                        If String.IsNullOrEmpty(serie) AndAlso Not _serverConfig.CustomField1.Trim().ToUpper() = StringLookup.GetString(1663669164) Then
                            serie = _serverConfig.CustomField1.Trim().ToUpper()
                        End If
                        ' The failure message combines the row's columns, the date, serie and the
                        ' exception text, and StringLimit caps it at 500.
                        .Mensaje = Funciones.StringLimit(String.Format(String.Format(StringLookup.GetString(1663669210), dr(StringLookup.GetString(1663640788)).ToString(), CDate(dr(StringLookup.GetString(1663668700))).ToString(StringLookup.GetString(1663669188)), serie, dr(StringLookup.GetString(1663635166)), String.Format(StringLookup.GetString(1663669230), qq.Message))), 500, StringLookup.GetString(1663675462))
                    End With
                    BrokenBal.Save(BrokenEntity)
                End Try
                ' Both counters advance for every row, including skipped and failed rows, so the
                ' progress text matches dt.Rows.Count at the end.
                i += 1
                processedRows += 1
                sIgnore.SetWaitFormDescription(String.Format(StringLookup.GetString(1663675504), i, dt.Rows.Count, processedRows))
            Next
            sIgnore.SetWaitFormDescription(String.Format(StringLookup.GetString(1663675541), RepId))
            ' Every matching file in the working folder and its subfolders is examined, not only
            ' those written in this call.
            Dim xmls As String() = Directory.GetFiles(newDirectory, StringLookup.GetString(1663636625), SearchOption.AllDirectories)
            For a As Integer = 0 To xmls.Length - 1
                Dim xml As String = xmls(a)
                Dim fn = Path.GetFileNameWithoutExtension(xml).Split("_"c)
                ' Only names with exactly three underscore-separated parts, whose first part
                ' passes IsRFCValid, are moved. For example, "A_B_C" goes to destination\A when A
                ' is valid, while "A_B" stays where it is.
                If fn.Length = 3 AndAlso CLS_RegEx.IsRFCValid(fn(0).ToString()) Then
                    Dim rfcFolder = fn(0).ToString()
                    Dim newRtPath = Path.Combine(destination, rfcFolder)
                    If Not Directory.Exists(newRtPath) Then
                        Directory.CreateDirectory(newRtPath)
                    End If
                    CLS_FileAccess.MoveToDirectory(xml, newRtPath)
                End If
            Next
            ' The working folder is removed only when no matching file remains, so files that were
            ' not moved keep it on disk.
            If Directory.GetFiles(newDirectory, StringLookup.GetString(1663636625), SearchOption.AllDirectories).Length <= 0 Then
                Directory.Delete(newDirectory, True)
            End If
            Return True
        Catch ex As Exception
            ' On any error the working folder is deleted together with the files not yet moved. A
            ' failure during that cleanup is swallowed so the wrapped error is still thrown,
            ' carrying only ex.Message.
            Try
                sIgnore.SetWaitFormDescription(String.Format(StringLookup.GetString(1663675570), RepId))
                Directory.Delete(newDirectory, True)
            Catch
            End Try
            Throw New Exception(String.Format(StringLookup.GetString(1663675592), RepId, String.Format(StringLookup.GetString(1663669645), dateFrom.ToString(StringLookup.GetString(1663669604)), dateTo.ToString(StringLookup.GetString(1663669604))), ex.Message))
        Finally
            ' Runs on success and failure alike, so the table is cleared and disposed even after
            ' an exception.
            If Not dt Is Nothing Then
                dt.Rows.Clear()
                dt.Columns.Clear()
                dt.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds size characters taken from a looked-up character set and returns an empty string when
    ''' size is zero or negative. The seed is the current millisecond, 0 to 999, so two calls within
    ''' the same millisecond return the same string.
    ''' </summary>
    Private Function GenerateRandomString(ByVal size As Integer) As String
        Dim result As String = String.Empty
        If size > 0 Then
            Dim chars As String = StringLookup.GetString(1663675675)
            Dim length As Integer = chars.Length - 1
            Dim random As New Random(Now.Millisecond)
            For a As Integer = 1 To size
                result += chars.Substring(random.Next(length), 1)
            Next
        End If
        Return result
    End Function

    Private Function CanWriteToDirectory(directoryPath As String) As Boolean
        Try
            ' Probes write access by creating a file with a one-byte buffer and DeleteOnClose, so
            ' it vanishes when closed. Any exception, such as a missing folder or denied access,
            ' yields False.
            Using fs As FileStream = File.Create(Path.Combine(directoryPath, StringLookup.GetString(1663668341)), 1, FileOptions.DeleteOnClose)
                fs.Close()
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When the settings file is missing, a default ImportBatch is written first so ReadXml has a
    ''' file to read. The project code keeps the constructor default of 10 unless the prefs table
    ''' has a row. Items stay Nothing unless the list table has rows.
    ''' </summary>
    Private Function LoadImportBatch() As ImportBatch
        Dim ds As DataSet = Nothing
        Try
            Dim settingsPath As String = Path.Combine(Environment.CurrentDirectory, StringLookup.GetString(1663675742))
            If Not File.Exists(settingsPath) Then SaveImportBatch(New ImportBatch)
            ds = New DataSet(StringLookup.GetString(1663675716))

            ds.ReadXml(settingsPath)
            Dim fs As New ImportBatch()

            If ds.Tables.Contains(StringLookup.GetString(1663675755)) AndAlso ds.Tables(StringLookup.GetString(1663675755)).Rows.Count > 0 Then
                ' Only the first row of the prefs table is read.
                fs.SetProjectCode(CType(ds.Tables(StringLookup.GetString(1663675755)).AsEnumerable().ElementAtOrDefault(0)(StringLookup.GetString(1663675750)), Integer))
            End If

            If ds.Tables.Contains(StringLookup.GetString(1663675798)) AndAlso ds.Tables(StringLookup.GetString(1663675798)).Rows.Count > 0 Then
                fs.SetItems(New List(Of ImportBatch.ImportBatchItem))
                For Each dr As DataRow In ds.Tables(StringLookup.GetString(1663675798)).Rows
                    Dim repIdSet As New ImportBatch.ImportBatchItem
                    ' A DBNull or non-numeric cell makes CType throw, and the Catch below rethrows
                    ' it wrapped with the original message.
                    repIdSet.SetItemId(CType(dr.Item(StringLookup.GetString(1663675837)), Integer))
                    repIdSet.SetItemDate(CType(dr.Item(StringLookup.GetString(1663675808)), Date))
                    fs.GetItems().Add(repIdSet)
                Next
            End If
            Return fs
        Catch ex As Exception
            Throw New Exception(String.Format(StringLookup.GetString(1663675856), ex.Message))
        Finally
            If Not ds Is Nothing Then
                ds.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes the same DataSet, table and column names that LoadImportBatch reads, so the two
    ''' methods must change together. Item dates are cut to midnight with .Date. Any exception is
    ''' absorbed in the Catch, so the caller returns normally.
    ''' </summary>
    Private Sub SaveImportBatch(ByVal ParamOptions As ImportBatch)
        Dim settingsPath As String
        Dim ds As DataSet = Nothing
        Dim dtUIPrefs As DataTable = Nothing
        Dim dtUIList As DataTable = Nothing
        Try
            ' crear ruta y archivos
            ds = New DataSet(StringLookup.GetString(1663675716))
            dtUIPrefs = New DataTable(StringLookup.GetString(1663675755))
            dtUIPrefs.Columns.Add(StringLookup.GetString(1663675750), GetType(Integer))
            dtUIPrefs.Rows.Add(ParamOptions.GetProjectCode())
            dtUIList = New DataTable(StringLookup.GetString(1663675798))
            dtUIList.Columns.Add(StringLookup.GetString(1663675837), GetType(Integer))
            dtUIList.Columns.Add(StringLookup.GetString(1663675808), GetType(DateTime))
            ' With Nothing items the list table is written empty, and LoadImportBatch then leaves
            ' Items as Nothing because it finds no rows.
            If Not ParamOptions.GetItems() Is Nothing Then
                For Each r As ImportBatch.ImportBatchItem In ParamOptions.GetItems()
                    dtUIList.Rows.Add(r.GetItemId(), r.GetItemDate().Date)
                Next
            End If
            settingsPath = Path.Combine(Environment.CurrentDirectory, StringLookup.GetString(1663675742))
            ds.Tables.Add(dtUIPrefs)
            ds.Tables.Add(dtUIList)
            ' WriteXml replaces any existing file at settingsPath.
            ds.WriteXml(settingsPath)

        Catch ex As Exception
            If Not dtUIPrefs Is Nothing Then
                dtUIPrefs.Dispose()
            End If
            If Not dtUIList Is Nothing Then
                dtUIList.Dispose()
            End If
            If Not ds Is Nothing Then
                ds.Dispose()
            End If
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Holds a project code, 10 after construction, and a list of item id and date pairs that stays
    ''' Nothing until SetItems is called.
    ''' </summary>
    Public NotInheritable Class ImportBatch
        Public NotInheritable Class ImportBatchItem
            Private _itemId As Integer
            Private _itemDate As DateTime
            Public Function GetItemId() As Integer
                Return _itemId
            End Function
            Public Sub SetItemId(ByVal value As Integer)
                _itemId = value
            End Sub
            Public Function GetItemDate() As DateTime
                Return _itemDate
            End Function
            Public Sub SetItemDate(ByVal value As DateTime)
                _itemDate = value
            End Sub
        End Class
        Private _projectCode As Integer
        Private _items As List(Of ImportBatchItem)
        Public Sub New()
            SetProjectCode(10)
        End Sub
        Public Function GetProjectCode() As Integer
            Return _projectCode
        End Function
        Public Sub SetProjectCode(ByVal value As Integer)
            _projectCode = value
        End Sub
        Public Function GetItems() As List(Of ImportBatchItem)
            Return _items
        End Function
        Public Sub SetItems(ByVal items As List(Of ImportBatchItem))
            _items = items
        End Sub
    End Class

    ''' <summary>
    ''' With entries, each entry whose ReceiverRFC passes IsRFCValid gets a subfolder under mRtRFC
    ''' and its own import run after switching to its ProfileId. Invalid entries are skipped.
    ''' Without entries, a single run imports straight into mRtRFC. Any exception is rethrown
    ''' wrapped with its message.
    ''' </summary>
    Public Sub ProcessProjects(ByVal mRtRFC As String, ByVal rtEmail As Boolean)
        Try
            If _projectEntries IsNot Nothing AndAlso _projectEntries.Count > 0 Then
                ' The starting project code is saved so it can be restored after the loop. CInt
                ' throws if ProjectCode is not numeric.
                Dim profile = CInt([GLOBAL].CONFIG.ProjectCode)
                For Each job As ConfigurationForm.BookRecord In _projectEntries
                    Dim rfcPath As String = String.Empty
                    If CLS_RegEx.IsRFCValid(job.ReceiverRFC) Then
                        rfcPath = Path.Combine(mRtRFC, job.ReceiverRFC)
                        If (Not Directory.Exists(rfcPath)) Then
                            Directory.CreateDirectory(rfcPath)
                        End If
                    End If
                    If (Not String.IsNullOrWhiteSpace(rfcPath)) Then
                        ApplyProjectLicense(job.ProfileId)
                        ' These run after ApplyProjectLicense, so any use they make of the global
                        ' configuration sees the entry's project.
                        EnsureCompanyInfo()
                        LoadProtectionInfoByRFC()
                        Text = String.Format(StringLookup.GetString(1663675846), job.ReceiverRFC, [GLOBAL].CONFIG.ProjectName)
                        RunImportProcess(rfcPath, rtEmail)
                    End If
                Next
                ' The license is re-applied only when the loop left a different project code
                ' active.
                If Not [GLOBAL].CONFIG.ProjectCode = profile Then
                    ApplyProjectLicense(profile)
                End If
            Else
                RunImportProcess(mRtRFC, rtEmail)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(StringLookup.GetString(1663675894), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Ids of zero or less return False at once. The project is looked up locally first and through
    ''' the license service only when that lookup returns Nothing. Any exception also ends in False.
    ''' </summary>
    Public Function ApplyProjectLicense(ByVal tempProjectId As Integer) As Boolean
        Try
            If Not tempProjectId > 0 Then Return False

            Dim oCHK As New Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
            oCHK.LicenseServiceActive()

            Dim project As CLS_ProjectInfo = (New Chk_Net.BusinessLayer.CLS_Project()).GetProjectFromSys(tempProjectId)
            If project Is Nothing Then
                project = oCHK.GetProject(tempProjectId)
            End If

            ' Only a project with a positive Id updates the global configuration; otherwise False
            ' is returned and the configuration is left as it was.
            If Not project Is Nothing AndAlso project.Id > 0 Then
                With [GLOBAL].CONFIG
                    .ProjectName = project.ConfigurationName
                    .LicenseSerial = project.LicenseSerial
                    .LicenseObjectId = project.LicenseObjectId
                    ' ProjectCode is stored as text, which ProcessProjects converts back with
                    ' CInt.
                    .ProjectCode = CStr(project.Id)
                    .SystemConnectionString = SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
                    .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(project.EstuderServer, project.EstuderUser, project.EstuderPassword, project.EstuderDatabase)
                    .PassConnectionString = SqlHelper.BuildSQLConnectionString(project.PasswordServer, project.PasswordUser, project.PasswordPassword, project.PasswordDatabase)
                    ' The CONN_STRING fields copy the three connection strings built above, so
                    ' both sets of names point to the same servers.
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                End With
                Return True
            End If

        Catch
        End Try
        Return False
    End Function
End Class
