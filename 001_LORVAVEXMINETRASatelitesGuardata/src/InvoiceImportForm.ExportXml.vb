' Part of the invoice import form that reads invoice rows from a SQL interface table and either
' writes each row's XML to a user-chosen folder or imports them in date-sized chunks. It also
' fills complement objects from a row's XML column. Both export routines take the destination from
' FolderPathEdit and query through a CLS_InterfazSql_BAL built from GetConnectionString,
' _serverConfig.TableName and _bindingFields. Each routine checks the folder before any data is
' read and shows progress on a wait form. Under IsSilentMode every message box is skipped, and
' where a choice is needed the routine ends as if Cancel had been picked.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.BusinessLayer

Partial Public NotInheritable Class InvoiceImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Destination folder text, read by both export routines; it must name an existing, writable
    ''' directory or the export stops before any query runs.
    ''' </summary>
    Friend WithEvents FolderPathEdit As DevExpress.XtraEditors.ButtonEdit

    ''' <summary>
    ''' Checks that company data exists; if it is missing, offers to open the book editor and then
    ''' closes and disposes this form whether the user agrees or not.
    ''' </summary>
    Private Sub EnsureCompanyInfo()
        Try
            Dim companyBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
            Dim companyInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo()
            ' A Nothing result means no company is configured, so the form cannot be used and is
            ' torn down below.
            If companyBal.GetCompaniaInfo() Is Nothing Then
                If MessageBox.Show(String.Format(StringLookup.GetString(1663669810), StringLookup.GetString(1663633607)), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = System.Windows.Forms.DialogResult.Yes Then
                    Dim book As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
                    ' The book is fetched by a looked-up key so the editor can be opened on that
                    ' book's Id.
                    book = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(StringLookup.GetString(1663638588))
                    Using bookForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014()
                        bookForm.BookId = book.Id
                        bookForm.ShowDialog()
                    End Using
                End If
                ' Close and then Dispose run inside the same If, so the form is released even
                ' after the editor dialog returns normally.
                MyBase.Close()
                MyBase.Dispose()
            End If
        Catch ex As Exception
            ' Errors are only reported to the user when not in silent mode; otherwise they are
            ' swallowed and the form stays open.
            If Not IsSilentMode() Then
                MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the passed addenda in place from the row's XML column and returns that same instance,
    ''' or returns Nothing when the XML fails to parse, holds no non-blank order value, or any step
    ''' throws.
    ''' </summary>
    Public Function ParseAddendaNumOrden(ByVal row As DataRow, ByVal addenda As CLS_AddendaNumOrden_Info) As CLS_AddendaNumOrden_Info
        Dim numOrden As String
        Dim xmlText As String
        Dim xmlDoc As XmlDocument
        Try
            numOrden = String.Empty
            xmlText = CStr(row(StringLookup.GetString(1663669913)))
            xmlDoc = New XmlDocument()
            Try
                xmlDoc.LoadXml(xmlText)
            Catch ex As Exception
                Return Nothing
            End Try
            ' A document that loads but has no root element skips the search, and the addenda is
            ' returned unchanged.
            If xmlDoc IsNot Nothing AndAlso xmlDoc.DocumentElement IsNot Nothing Then
                Dim orderNodes As XmlNodeList = xmlDoc.GetElementsByTagName(StringLookup.GetString(1663669907))
                ' Takes the first matching element whose text is not blank; for example, with
                ' texts "", "  " and "A12", numOrden ends as "A12" and later nodes are ignored.
                For Each orderNode As XmlNode In orderNodes
                    numOrden = orderNode.InnerText
                    If Not String.IsNullOrWhiteSpace(numOrden) Then
                        Exit For
                    End If
                Next
                If Not String.IsNullOrWhiteSpace(numOrden) Then
                    addenda.numOrden = numOrden
                    ' The UUID is copied from the row only once an order number was found, so a
                    ' returned addenda always carries both values.
                    addenda.UUID = CStr(row(StringLookup.GetString(1663639813)))
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return addenda
    End Function

    ''' <summary>
    ''' Reads the voucher complement and its detail lines from the row's XML column into the passed
    ''' object; returns Nothing on unparsable XML, on any conversion failure, or when no detail
    ''' lines were read.
    ''' </summary>
    Public Function ParseValesDeDespensa(ByVal row As DataRow, ByVal vales As CLS_ValesDeDespensa_Info) As CLS_ValesDeDespensa_Info
        Dim detalle As New List(Of CLS_ValesDeDespensaDET_Info)()
        Dim xmlText As String = CStr(row(StringLookup.GetString(1663669913)))
        Dim xmlDoc As New XmlDocument()
        Try
            xmlDoc.LoadXml(xmlText)
        Catch ex As Exception
            Return Nothing
        End Try
        Try
            Dim valesNodes As XmlNodeList = xmlDoc.GetElementsByTagName(StringLookup.GetString(1663669888))
            For Each valesNode As XmlNode In valesNodes
                ' Attribute names are lowercased before matching, so a key only matches if the
                ' looked-up string is itself lowercase; unrecognised attributes are ignored.
                For Each attribute As XmlAttribute In valesNode.Attributes
                    Select Case attribute.Name.ToLower()
                        Case StringLookup.GetString(1663669926)
                            vales.version = Convert.ToDouble(attribute.Value)
                        Case StringLookup.GetString(1663669972)
                            vales.tipoOperacion = attribute.Value
                        Case StringLookup.GetString(1663670008)
                            vales.registroPatronal = attribute.Value
                        Case StringLookup.GetString(1663669985)
                            vales.numeroDeCuenta = attribute.Value
                        Case StringLookup.GetString(1663666744)
                            vales.total = Convert.ToDouble(attribute.Value)
                            ' The UUID is set only when the total attribute is present; if several
                            ' complement elements exist, later ones overwrite earlier values.
                            vales.UUID = CStr(row(StringLookup.GetString(1663639813)))
                    End Select
                Next
            Next
            ' Only detail elements under the first container element are read; if no container
            ' exists, indexing (0) yields Nothing and the resulting exception is caught below,
            ' returning Nothing.
            Dim detailNodes As XmlNodeList = CType(xmlDoc.GetElementsByTagName(StringLookup.GetString(1663670036))(0), XmlElement).GetElementsByTagName(StringLookup.GetString(1663670068))
            For Each detailNode As XmlNode In detailNodes
                ' A new detail object is added for every detail element, even one whose attributes
                ' all went unmatched.
                Dim detail As New CLS_ValesDeDespensaDET_Info()
                For Each attribute As XmlAttribute In detailNode.Attributes
                    Select Case attribute.Name.ToLower()
                        Case StringLookup.GetString(1663670101)
                            detail.identificador = attribute.Value
                        Case StringLookup.GetString(1663670137)
                            detail.fecha = Convert.ToDateTime(attribute.Value)
                        Case StringLookup.GetString(1663636666)
                            detail.rfc = attribute.Value
                        Case StringLookup.GetString(1663670133)
                            detail.curp = attribute.Value
                        Case StringLookup.GetString(1663670126)
                            detail.nombre = attribute.Value
                        Case StringLookup.GetString(1663670173)
                            detail.numSeguridadSocial = attribute.Value
                        Case StringLookup.GetString(1663670148)
                            detail.importe = Convert.ToDouble(attribute.Value)
                    End Select
                Next
                detalle.Add(detail)
            Next
            ' Detalle is replaced only when at least one line was read, so an empty list never
            ' overwrites existing details.
            If detalle.Count > 0 Then
                vales.Detalle = detalle
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return If(vales IsNot Nothing AndAlso vales.Detalle.Count > 0, vales, Nothing)
    End Function

    ''' <summary>
    ''' Writes the XML of every row returned for the configured table into the chosen folder, one
    ''' file per row, after checking that the folder is set, exists and accepts a new file.
    ''' </summary>
    Private Sub ExportXmlFiles()
        Dim folderPath As String
        Dim testStream As FileStream
        Dim exportedCount As Integer
        Dim errorCount As Integer
        Dim waitForm As New SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), False, True)
        Dim invoices As DataTable = Nothing
        Try
            waitForm.ShowWaitForm()
            waitForm.SetWaitFormCaption(StringLookup.GetString(1663658659))
            waitForm.SetWaitFormDescription(StringLookup.GetString(1663670194))
            folderPath = FolderPathEdit.Text
            ' Each early exit closes the wait form first, so a message box is not hidden behind
            ' it.
            If String.IsNullOrWhiteSpace(folderPath) Then
                If waitForm.IsSplashFormVisible Then
                    waitForm.CloseWaitForm()
                End If
                If Not IsSilentMode() Then
                    MessageBox.Show(StringLookup.GetString(1663670218), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                Return
            End If
            If Not Directory.Exists(folderPath) Then
                If waitForm.IsSplashFormVisible Then
                    waitForm.CloseWaitForm()
                End If
                If Not IsSilentMode() Then
                    MessageBox.Show(StringLookup.GetString(1663668284), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                Return
            End If
            testStream = Nothing
            Try
                ' Write probe: creates a file with a one-byte buffer and DeleteOnClose, so closing
                ' it removes it; any failure here is treated as no write permission.
                testStream = File.Create(Path.Combine(folderPath, StringLookup.GetString(1663668341)), 1, FileOptions.DeleteOnClose)
                testStream.Close()
            Catch ex As Exception
                If waitForm.IsSplashFormVisible Then
                    waitForm.CloseWaitForm()
                End If
                If Not IsSilentMode() Then
                    MessageBox.Show(String.Format(StringLookup.GetString(1663668376), folderPath), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                Return
            Finally
                If testStream IsNot Nothing Then
                    testStream.Dispose()
                End If
            End Try
            ' The full result set is loaded into memory before the loop, and the row count shown
            ' in progress comes from it.
            invoices = (New CLS_InterfazSql_BAL() With {.ConnectionString = GetConnectionString()}).GetComprobantes(_serverConfig.TableName, _bindingFields, String.Empty)
            waitForm.SetWaitFormCaption(StringLookup.GetString(1663668389))
            waitForm.SetWaitFormDescription(String.Format(StringLookup.GetString(1663668419), exportedCount, invoices.Rows.Count, errorCount))
            For Each invoiceRow As DataRow In invoices.Rows
                Try
                    Dim answer As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Retry
                    While answer = System.Windows.Forms.DialogResult.Retry
                        ' Before each row, free space on the folder's drive root must exceed
                        ' 10485760 bytes (10 MiB); otherwise the user may retry or cancel.
                        Dim drive As New DriveInfo(Directory.GetDirectoryRoot(folderPath))
                        If drive.AvailableFreeSpace > 10485760L Then
                            Exit While
                        End If
                        If waitForm.IsSplashFormVisible Then
                            waitForm.CloseWaitForm()
                        End If
                        ' In silent mode the answer is Cancel, so a full drive ends the export
                        ' without writing further rows.
                        answer = If(IsSilentMode(), System.Windows.Forms.DialogResult.Cancel, MessageBox.Show(String.Format(StringLookup.GetString(1663668508), Directory.GetDirectoryRoot(folderPath)), StringLookup.GetString(1663639520), MessageBoxButtons.RetryCancel, MessageBoxIcon.Asterisk))
                        If answer <> System.Windows.Forms.DialogResult.Retry Then
                            ' This Return leaves the whole method; the outer Finally still closes
                            ' the wait form and disposes the table.
                            Return
                        End If
                        ' After a Retry the wait form is shown again, because it was closed before
                        ' the prompt.
                        waitForm.ShowWaitForm()
                        waitForm.SetWaitFormCaption(StringLookup.GetString(1663668389))
                        waitForm.SetWaitFormDescription(String.Empty)
                    End While
                Catch ex As Exception
                End Try
                Try
                    ' The text is encoded with the system default code page and decoded as UTF-8
                    ' before writing, so non-ASCII characters can come out differently from the
                    ' stored text.
                    Dim xmlBytes As Byte() = Encoding.Default.GetBytes(invoiceRow(StringLookup.GetString(1663669913)).ToString())
                    Dim xmlText As String = Encoding.UTF8.GetString(xmlBytes)
                    ' The file name comes from a format string filled with the current time, so
                    ' uniqueness between rows depends on that time format.
                    CLS_Xml.WriteXMLString(Path.Combine(folderPath, String.Format(StringLookup.GetString(1663639396), Now.ToString(StringLookup.GetString(1663668563)))), xmlText)
                Catch ex As Exception
                    errorCount += 1
                End Try
                ' exportedCount counts every processed row, including failed ones, so progress
                ' reads like "5 of 20, 1 error" when one of five processed rows failed to write.
                exportedCount += 1
                waitForm.SetWaitFormDescription(String.Format(StringLookup.GetString(1663668419), exportedCount, invoices.Rows.Count, errorCount))
                ' A 1 ms pause per row adds at least about 10 seconds for 10,000 rows.
                Thread.Sleep(1)
            Next
        Catch ex As Exception
            ' Any unexpected error is rethrown as a new exception whose message wraps the
            ' original, and the original stack is dropped.
            Throw New Exception(String.Format(StringLookup.GetString(1663668603), ex.Message))
        Finally
            If waitForm.IsSplashFormVisible Then
                waitForm.CloseWaitForm()
            End If
            If waitForm IsNot Nothing Then
                waitForm.Dispose()
            End If
            If invoices IsNot Nothing Then
                invoices.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Imports invoices from the table date range by date range in chunks whose day count comes
    ''' from batch.GetProjectCode, saving progress after each imported chunk so a later run resumes
    ''' from the next unimported day.
    ''' </summary>
    Private Sub ExportCfdiByDateRange()
        Dim batch As ImportBatch
        Dim startDate As DateTime
        Dim folderPath As String
        Dim interfazBal As CLS_InterfazSql_BAL
        Dim dateField As String
        Dim currentDirectory As String
        Dim batchItem As ImportBatch.ImportBatchItem
        Dim waitForm As New SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.WinForms.WaitForm1), False, True)
        Try
            Try
                waitForm.ShowWaitForm()
                waitForm.SetWaitFormCaption(StringLookup.GetString(1663658659))
                waitForm.SetWaitFormDescription(StringLookup.GetString(1663668635))
                folderPath = FolderPathEdit.Text
                ' The process working directory is checked for write access along with the
                ' destination folder, and the run stops if either check fails.
                currentDirectory = Environment.CurrentDirectory
                If String.IsNullOrWhiteSpace(folderPath) Then
                    If waitForm.IsSplashFormVisible Then
                        waitForm.CloseWaitForm()
                    End If
                    If Not IsSilentMode() Then
                        MessageBox.Show(StringLookup.GetString(1663670218), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                    Return
                End If
                If Not Directory.Exists(folderPath) Then
                    If waitForm.IsSplashFormVisible Then
                        waitForm.CloseWaitForm()
                    End If
                    If Not IsSilentMode() Then
                        MessageBox.Show(StringLookup.GetString(1663668284), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                    Return
                End If
                If Not CanWriteToDirectory(folderPath) Then
                    If waitForm.IsSplashFormVisible Then
                        waitForm.CloseWaitForm()
                    End If
                    If Not IsSilentMode() Then
                        MessageBox.Show(String.Format(StringLookup.GetString(1663668376), folderPath), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                    Return
                End If
                If Not CanWriteToDirectory(currentDirectory) Then
                    If waitForm.IsSplashFormVisible Then
                        waitForm.CloseWaitForm()
                    End If
                    If Not IsSilentMode() Then
                        MessageBox.Show(String.Format(StringLookup.GetString(1663668376), currentDirectory), StringLookup.GetString(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                    Return
                End If
                waitForm.SetWaitFormDescription(StringLookup.GetString(1663668666))
                interfazBal = New CLS_InterfazSql_BAL()
                interfazBal.ConnectionString = GetConnectionString()
                ' The date column name is resolved from the binding fields, and every date filter
                ' below is built on it.
                dateField = CStr(CLS_InterfazSql_BAL.FindBindingField(_bindingFields, StringLookup.GetString(1663668700)))
                batch = LoadImportBatch()
                startDate = DateTime.MinValue
                If batch.GetItems() IsNot Nothing Then
                    ' A saved item for the current project supplies the resume date; otherwise the
                    ' run starts from the earliest date in the table.
                    batchItem = batch.GetItems().Find(Function(item As ImportBatch.ImportBatchItem) item.GetItemId() = GetCurrentProjectId())
                    If batchItem IsNot Nothing Then
                        startDate = batchItem.GetItemDate()
                    Else
                        startDate = interfazBal.GetCfdFirstDate(_serverConfig.TableName, dateField)
                    End If
                Else
                    startDate = interfazBal.GetCfdFirstDate(_serverConfig.TableName, dateField)
                End If
                Dim endDate As DateTime = Now.Date
                Dim range As TimeSpan = endDate.Date - startDate.Date
                ' Example with a chunk size of 10: a start 25 days before today gives range 25,
                ' chunkCount = Ceiling(2.5) = 3 and remainderDays = 25 - 2*10 = 5. A start equal
                ' to today gives zero chunks.
                Dim chunkCount As Integer = CInt(Math.Ceiling(range.TotalDays / batch.GetProjectCode()))
                Dim remainderDays As Integer = CInt(range.TotalDays - Math.Floor(range.TotalDays / batch.GetProjectCode()) * batch.GetProjectCode())
                Dim batchKey As String = GenerateRandomString(5)
                ' The total covers startDate through yesterday, matching the days the chunks span,
                ' since today is excluded.
                Dim totalRegisters As Integer = interfazBal.GetTotalRegisters(_serverConfig.TableName, CLS_InterfazSql_BAL.GetFilterByDateRange(dateField, startDate.Date, endDate.Date.AddDays(-1)))
                Dim importedCount As Integer = 0
                For chunk As Integer = 1 To chunkCount
                    waitForm.SetWaitFormCaption(String.Format(StringLookup.GetString(1663668680), chunk, chunkCount, totalRegisters))
                    waitForm.SetWaitFormDescription(String.Format(StringLookup.GetString(1663668712), chunk))
                    ' Chunks are inclusive day spans: in the example, chunks 1 and 2 cover 10 days
                    ' each and chunk 3 covers the remaining 5; when the range divides evenly, the
                    ' last chunk uses the full size.
                    endDate = startDate.AddDays(If(chunk = chunkCount AndAlso remainderDays > 0, remainderDays, batch.GetProjectCode()) - 1)
                    Dim imported As Boolean = ImportInvoices(interfazBal, dateField, startDate, endDate, folderPath, chunk, batchKey, waitForm, importedCount)
                    ' startDate moves to the day after this chunk before the result is checked, so
                    ' it becomes the resume point that is saved.
                    startDate = endDate.AddDays(1)
                    If imported Then
                        If batch.GetItems() Is Nothing Then
                            batch.SetItems(New List(Of ImportBatch.ImportBatchItem)())
                        End If
                        ' The current project's item is created on first success and reused after
                        ' that, so the batch keeps one item per project id.
                        Dim projectItem As ImportBatch.ImportBatchItem = batch.GetItems().Find(Function(item As ImportBatch.ImportBatchItem) item.GetItemId() = GetCurrentProjectId())
                        If projectItem Is Nothing Then
                            Dim newItem As New ImportBatch.ImportBatchItem()
                            newItem.SetItemId(GetCurrentProjectId())
                            projectItem = newItem
                            batch.GetItems().Add(projectItem)
                        End If
                        projectItem.SetItemDate(startDate)
                        ' Saving after every imported chunk means an interruption loses only the
                        ' chunk in progress; a chunk that returns False is not saved as done.
                        SaveImportBatch(batch)
                    End If
                Next
                waitForm.SetWaitFormDescription(StringLookup.GetString(1663668758))
                Thread.Sleep(1000)
                Return
            Catch ex As Exception
                ' Errors are rethrown with only the message kept; the outer Finally still closes
                ' and disposes the wait form.
                Throw New Exception(ex.Message)
            End Try
        Finally
            If waitForm IsNot Nothing Then
                If waitForm.IsSplashFormVisible Then
                    waitForm.CloseWaitForm()
                End If
                waitForm.Dispose()
            End If
        End Try
    End Sub

End Class
