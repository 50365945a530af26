' Dispatches menu commands: PerformOption matches the option key inherited from BaseMenuOptions
' against values from StringLookup.a and runs the matching handler. Handlers open modal forms, run
' reports and OLAP cubes, start an external helper executable, or run batch jobs over maestra
' records. Many handlers read positional arguments from ParameterList, and several first overwrite
' connection strings in [GLOBAL].CONFIG, so the form or report that follows reads from the
' database those arguments name. The pipe field is used only by CrearBuzon and the two
' pipe-writing helpers, and CrearBuzon always ends the whole process. Exceptions that handlers let
' escape reach PerformOption's Catch, which shows the message and stack trace.
Imports System.IO
Imports System.IO.Pipes
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>
''' Holds no per-option state of its own beyond the pipe. The option key and ParameterList come from
''' the base class, so each PerformOption call acts on whatever the base class has set at that
''' moment.
''' </summary>
Public NotInheritable Class PrincipalMenuOptions
    Inherits LORVAVEX.MINETRA.WinForms.Common.BaseMenuOptions

    Public IsActive As Boolean = False

    ''' <summary>
    ''' Set and connected only inside CrearBuzon. SendMessageToPipe writes to it without checking,
    ''' so it may only be called after CrearBuzon has connected it.
    ''' </summary>
    Private pipe As NamedPipeClientStream

    ''' <summary>
    ''' Passes dllPath straight to BaseMenuOptions. Nothing else is set up here, so the pipe stays
    ''' Nothing until CrearBuzon runs.
    ''' </summary>
    Public Sub New(ByVal dllPath As String)
        MyBase.New(dllPath)
    End Sub

    ''' <summary>
    ''' Runs exactly one handler per call: the first Case whose value equals the normalized key. Any
    ''' exception a handler lets escape is caught at the bottom and shown in a message box, so a
    ''' failing option never propagates to the caller.
    ''' </summary>
    Public Overrides Sub PerformOption()
        Try
            ' Trims the key and upper-cases it before comparison, so surrounding spaces and letter
            ' case in OptionKeys do not affect matching. The Case values are compared exactly as
            ' StringLookup.a returns them.
            Select Case MyBase.OptionKeys.Trim().ToUpper()
                Case StringLookup.a(1663634055)
                    IniciarImportacionProcess()
                Case StringLookup.a(1663634097)
                    ' Branches on the argument count. Zero arguments opens the import form with no
                    ' origin, one argument passes it as the origin, and two arguments also switch
                    ' the project first. Three or more arguments match no branch and nothing
                    ' opens.
                    If Me.ParameterList.Count = 0 Then
                        Me.ShowInvoiceImport(String.Empty)
                    ElseIf Me.ParameterList.Count = 1 Then
                        Me.ShowInvoiceImport(Me.ParameterList(0))
                    ElseIf Me.ParameterList.Count = 2 Then
                        ' Switches [GLOBAL].CONFIG to the project before the form is built, so the
                        ' form reads the project's database. Non-numeric text throws from CInt and
                        ' ends in the Catch below.
                        Me.SetProjectConnection(CInt(Me.ParameterList(1)))
                        Me.ShowInvoiceImport(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663634091)
                    ShowAutoImport()
                Case StringLookup.a(1663634085)
                    PerfilDefault()
                Case StringLookup.a(1663634143)
                    RunHelperProcess()
                Case StringLookup.a(1663634121)
                    ShowDetailDialog()
                Case StringLookup.a(1663634115)
                    ShowLaForm()
                Case StringLookup.a(1663634173)
                    ShowMaForm()
                Case StringLookup.a(1663634167)
                    FillMisConstantValues()
                Case StringLookup.a(1663634145)
                    ShowWbForm()
                Case StringLookup.a(1663634203)
                    ShowClientComponents()
                Case StringLookup.a(1663634197)
                    ShowSupplierComponents()
                Case StringLookup.a(1663634191)
                    ShowProductComponents()
                Case StringLookup.a(1663634233)
                    ShowProductSupplierComponents()
                Case StringLookup.a(1663634227)
                    ShowWorkerComponents()
                Case StringLookup.a(1663634221)
                    ShowProductWorkerComponents()
                Case StringLookup.a(1663634215)
                    FillMissingInformation()
                Case StringLookup.a(1663634257)
                    ShowSatelliteBrowser()
                Case StringLookup.a(1663634250)
                    UpdateReceipts()
                Case StringLookup.a(1663634244)
                    ShowVaForm()
                Case StringLookup.a(1663634302)
                    ShowXaForm()
                Case StringLookup.a(1663634280)
                    Importar()
                Case StringLookup.a(1663634331)
                    ShowEntryByLayout()
                Case StringLookup.a(1663634325)
                    ' An empty argument list passes String.Empty, which ShowHaForm treats as no
                    ' value.
                    If Me.ParameterList.Count = 0 Then
                        Me.ShowHaForm(String.Empty)
                    Else
                        Me.ShowHaForm(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663634318)
                    ShowObForm()
                Case StringLookup.a(1663634367)
                    ShowConnectionSettings()
                Case StringLookup.a(1663634338)
                    ' Starts the same helper executable as RunHelperProcess, with a different
                    ' argument format. The UI thread blocks in WaitForExit until the helper ends.
                    Dim loginProcess As New Process()
                    loginProcess.StartInfo.FileName = StringLookup.a(1663632997)
                    loginProcess.StartInfo.Arguments = String.Format(StringLookup.a(1663633043), [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password)
                    loginProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    loginProcess.Start()
                    loginProcess.WaitForExit()
                Case StringLookup.a(1663634396)
                    ' Reads the current user's permission flags, and index 4 gates this report.
                    ' When GetUserPermissionsOverGuardata returns Nothing, the option does nothing
                    ' and shows no message.
                    Dim rPermisos As LORVAVEX.EVRERA.Classes.CLS_PERMISOS = (New CLS_PermissionBAL()).GetUserPermissionsOverGuardata()
                    If rPermisos IsNot Nothing Then
                        If rPermisos(4) Then
                            Me.ShowReportByName(StringLookup.a(1663633065))
                        Else
                            MessageBox.Show(StringLookup.a(1663633096), StringLookup.a(1663633135), MessageBoxButtons.OK)
                        End If
                    End If
                Case StringLookup.a(1663634390)
                    ' Same index-4 permission gate and refusal message as the previous case, for a
                    ' different report name.
                    Dim rPermisos As LORVAVEX.EVRERA.Classes.CLS_PERMISOS = (New CLS_PermissionBAL()).GetUserPermissionsOverGuardata()
                    If rPermisos IsNot Nothing Then
                        If rPermisos(4) Then
                            Me.ShowReportByName(StringLookup.a(1663633180))
                        Else
                            MessageBox.Show(StringLookup.a(1663633096), StringLookup.a(1663633135), MessageBoxButtons.OK)
                        End If
                    End If
                Case StringLookup.a(1663634368)
                    ' Passes the untrimmed OptionKeys in its original case, not the normalized
                    ' copy used for matching, as the lookup key.
                    Me.ShowDataTableForm(MyBase.OptionKeys)
                Case StringLookup.a(1663634426)
                    ' Index 3 gates client payments. The same flag adds the client-payments origin
                    ' in ShowDashboard.
                    Dim rPermisos As LORVAVEX.EVRERA.Classes.CLS_PERMISOS = (New CLS_PermissionBAL()).GetUserPermissionsOverGuardata()
                    If rPermisos IsNot Nothing Then
                        If rPermisos(3) Then
                            ShowClientPayments()
                        Else
                            MessageBox.Show(StringLookup.a(1663633159), StringLookup.a(1663633135), MessageBoxButtons.OK)
                        End If
                    End If
                Case StringLookup.a(1663634420)
                    ' Index 2 gates supplier payments, matching the flag ShowDashboard checks
                    ' before it adds the supplier-payments origin.
                    Dim rPermisos As LORVAVEX.EVRERA.Classes.CLS_PERMISOS = (New CLS_PermissionBAL()).GetUserPermissionsOverGuardata()
                    If rPermisos IsNot Nothing Then
                        If rPermisos(2) Then
                            ShowSupplierPayments()
                        Else
                            MessageBox.Show(StringLookup.a(1663633246), StringLookup.a(1663633135), MessageBoxButtons.OK)
                        End If
                    End If
                Case StringLookup.a(1663634414)
                    ' Needs exactly two arguments: a numeric invoice id, then an origin string.
                    ' Any other count only shows a message.
                    If Me.ParameterList.Count = 2 Then
                        Dim invoiceId As Integer = CInt(Me.ParameterList(0))
                        Dim invoiceOrigin As String = Me.ParameterList(1)
                        Me.ShowInvoiceList(invoiceId, invoiceOrigin)
                    Else
                        MessageBox.Show(StringLookup.a(1663633268))
                    End If
                Case StringLookup.a(1663632402)
                    ' The second argument replaces both book and system connection strings in the
                    ' shared config before the list opens. The change persists after the dialog
                    ' closes and affects every later option in this process.
                    If Me.ParameterList.Count = 2 Then
                        Dim idList As String = Me.ParameterList(0)
                        Dim connectionString As String = Me.ParameterList(1)
                        [GLOBAL].CONFIG.CONN_STRING_BOOK = connectionString
                        [GLOBAL].CONFIG.SystemConnectionString = connectionString
                        Me.ShowMaestraList(idList)
                    Else
                        MessageBox.Show(StringLookup.a(1663633312))
                    End If
                Case StringLookup.a(1663632389)
                    ' Same two-argument contract and connection override as the previous case, but
                    ' the ids go to ShowMaestraReport.
                    If Me.ParameterList.Count = 2 Then
                        Dim idList As String = Me.ParameterList(0)
                        Dim connectionString As String = Me.ParameterList(1)
                        [GLOBAL].CONFIG.CONN_STRING_BOOK = connectionString
                        [GLOBAL].CONFIG.SystemConnectionString = connectionString
                        Me.ShowMaestraReport(idList)
                    Else
                        MessageBox.Show(StringLookup.a(1663631387))
                    End If
                Case StringLookup.a(1663632425)
                    ' The single argument is taken as a connection string for both book and system
                    ' databases. Then every invoice is listed with no filter.
                    If Me.ParameterList.Count = 1 Then
                        Dim connectionString As String = Me.ParameterList(0)
                        [GLOBAL].CONFIG.CONN_STRING_BOOK = connectionString
                        [GLOBAL].CONFIG.SystemConnectionString = connectionString
                        Me.ShowInvoiceListAll()
                    Else
                        MessageBox.Show(StringLookup.a(1663631447))
                    End If
                Case StringLookup.a(1663632475)
                    ' Extra arguments are ignored. Only the first, a UUID list, is used, and with
                    ' no arguments nothing happens.
                    If Me.ParameterList.Count > 0 Then
                        Me.ShowReportByUuid(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663632457)
                    If Me.ParameterList.Count > 0 Then
                        ShowXmlReport(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663632507)
                    If Me.ParameterList.Count > 0 Then
                        Me.ExportMaestraFilesToDirectory(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663632480)
                    If Me.ParameterList.Count > 0 Then
                        Me.ExportMaestraPdfToDirectory(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663632521)
                    ' Needs at least two arguments, and the second must convert with CInt. With
                    ' fewer than two, the option silently does nothing.
                    If Me.ParameterList.Count > 1 Then
                        Me.RunHelperProcessForCompany(Me.ParameterList(0), CInt(Me.ParameterList(1)))
                    End If
                Case StringLookup.a(1663632568)
                    If Me.ParameterList.Count > 0 Then
                        Me.RunHelperProcessWithArgument(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663632554)
                    If Me.ParameterList.Count > 0 Then
                        Me.RunHelperProcessWithArgumentAlternate(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663632604)
                    ShowBbForm()
                Case StringLookup.a(1663632598)
                    If Me.ParameterList.Count = 0 Then
                        Me.ShowBookExport(String.Empty)
                    Else
                        Me.ShowBookExport(Me.ParameterList(0))
                    End If
                Case StringLookup.a(1663632576)
                    ' With no argument an empty mode is passed, which makes ShowCbForm show a
                    ' message instead of the form.
                    Me.ShowCbForm(If(Me.ParameterList.Count > 0, Me.ParameterList(0), String.Empty))
                Case StringLookup.a(1663632634)
                    Me.ShowReportByName(StringLookup.a(1663631489))
                Case StringLookup.a(1663632628)
                    Me.ShowReportByName(StringLookup.a(1663631535))
                Case StringLookup.a(1663632622)
                    ' The optional first argument goes through CBool. Text that does not convert
                    ' throws and ends in PerformOption's Catch.
                    Dim exportForm As New BookExportForm2()
                    If Me.ParameterList.Count > 0 Then
                        exportForm.a(CBool(Me.ParameterList(0)))
                    End If
                    exportForm.ShowDialog()
                Case StringLookup.a(1663632667)
                    ShowDbForm()
                Case StringLookup.a(1663632661)
                    ShowGaForm()
                Case StringLookup.a(1663632655)
                    ShowConfiguration()
                Case StringLookup.a(1663632697)
                    ShowInvoiceImportWithParameters()
                Case StringLookup.a(1663632691)
                    ShowImportFailures()
                Case StringLookup.a(1663632685)
                    ShowFbForm()
                Case StringLookup.a(1663632679)
                    ShowEntryEdit()
                Case StringLookup.a(1663632720)
                    ShowVirtualImport()
                Case StringLookup.a(1663632717)
                    ' Picks the ShowMbForm overload by argument count. Only the first argument is
                    ' used, and it must convert with CInt.
                    If Me.ParameterList.Count > 0 Then
                        Me.ShowMbForm(CInt(Me.ParameterList(0)))
                    Else
                        Me.ShowMbForm()
                    End If
                Case StringLookup.a(1663632710)
                    Me.ShowReportByName(StringLookup.a(1663631564))
                Case StringLookup.a(1663632753)
                    Me.ShowReportByName(StringLookup.a(1663631587))
                Case StringLookup.a(1663632747)
                    ' Always opens MbForm with no project id, whatever ParameterList holds.
                    Me.ShowMbForm()
                Case StringLookup.a(1663632741)
                    Me.ShowReportByName(StringLookup.a(1663631675))
                Case StringLookup.a(1663632799)
                    Me.ShowReportByName(StringLookup.a(1663631696))
                Case StringLookup.a(1663632777)
                    Me.ShowReportByName(StringLookup.a(1663631732))
                Case StringLookup.a(1663632771)
                    Me.ShowReportByName(StringLookup.a(1663631754))
                Case StringLookup.a(1663632829)
                    ' Runs the OLAP cube found by the name from StringLookup.a. Nothing happens
                    ' when no cube has that name.
                    Me.ShowOlapCube(StringLookup.a(1663631788))
                Case StringLookup.a(1663632823)
                    Dim dateText As String = String.Empty
                    Dim noteText As String = String.Empty
                    ' Uses the first argument as the date and the last as the note. With a single
                    ' argument both are the same string: for {"x"}, dateText and noteText are both
                    ' "x".
                    If Me.ParameterList IsNot Nothing AndAlso Me.ParameterList.Count > 0 Then
                        dateText = Me.ParameterList(0)
                        noteText = Me.ParameterList.Last()
                        Me.ShowDatedNote(dateText, noteText)
                    Else
                        MsgBox(StringLookup.a(1663631814), MsgBoxStyle.OkOnly)
                    End If
                Case StringLookup.a(1663632856)
                    ShowDashboard()
                Case StringLookup.a(1663632850)
                    ' The date form is created and given the user's GroupId before the access
                    ' check, but it is shown only to users whose group and position both fall in
                    ' 2–5 and 3–5. For example, GroupId 3 with Puesto 4 passes, while GroupId 6 or
                    ' Puesto 2 gets the message.
                    Dim oUsuario As LORVAVEX.EVRERA.Classes.CLS_USUARIO = [GLOBAL].gUsuario
                    Dim dateForm As New DateSelectionForm()
                    dateForm.a(oUsuario.GroupId)
                    If oUsuario.GroupId >= 2 And oUsuario.GroupId <= 5 And (oUsuario.Puesto >= 3 And oUsuario.Puesto <= 5) Then
                        dateForm.ShowDialog()
                    Else
                        MessageBox.Show(StringLookup.a(1663631888), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                Case StringLookup.a(1663632844)
                    ShowMasterImport()
                Case StringLookup.a(1663632838)
                    Dim projectForm As New ProjectForm()
                    projectForm.ShowDialog()
                Case StringLookup.a(1663632880)
                    Dim exportOptions As New ExportOptionsForm()
                    ' Looks for a project marker in any argument to switch the connection.
                    ' Separately, the first argument equal to the value from
                    ' StringLookup.a(1663631963) sets the form's flag through a(True).
                    If Me.ParameterList IsNot Nothing AndAlso m_ParameterList.Count > 0 Then
                        Me.SetProjectConnectionFromParameters(Me.ParameterList)
                        If Me.ParameterList(0) = StringLookup.a(1663631963) Then
                            exportOptions.a(True)
                        End If
                    End If
                    exportOptions.ShowDialog()
                Case StringLookup.a(1663632874)
                    Dim configForm As New OConfigForm()
                    configForm.ShowDialog()
                Case StringLookup.a(1663632868)
                    Dim xForm As New XForm()
                    xForm.ShowDialog()
                Case StringLookup.a(1663632926)
                    Dim pForm As New PForm()
                    pForm.ShowDialog()
                Case StringLookup.a(1663632904)
                    Dim dataReport As New DataReportForm()
                    dataReport.ShowDialog()
                Case StringLookup.a(1663632901)
                    Dim rForm As New RForm()
                    rForm.ShowDialog()
                Case StringLookup.a(1663632959)
                    Dim nForm As New NForm()
                    nForm.ShowDialog()
                Case StringLookup.a(1663632937)
                    ' CrearBuzon ends the process through Environment.Exit, so no code after
                    ' PerformOption runs when this option is chosen.
                    Me.CrearBuzon()
                Case StringLookup.a(1663632935)
                    Me.RunHelperProcessAlternate()
                Case StringLookup.a(1663632973)
                    If Me.ParameterList.Count > 0 Then
                        Me.ShowFaForm(Me.ParameterList(0))
                    Else
                        Me.ShowFaForm(String.Empty)
                    End If
                Case StringLookup.a(1663632967)
                    Dim reportOptions As New ReportOptionsForm()
                    ' The first argument controls a(True) and the second controls b(True), each by
                    ' comparing against the same looked-up value. With two or more arguments,
                    ' SetProjectConnectionFromParameters is called in both blocks.
                    If Me.ParameterList IsNot Nothing AndAlso m_ParameterList.Count > 0 Then
                        Me.SetProjectConnectionFromParameters(Me.ParameterList)
                        If Me.ParameterList(0) = StringLookup.a(1663631963) Then
                            reportOptions.a(True)
                        End If
                    End If
                    If Me.ParameterList IsNot Nothing AndAlso m_ParameterList.Count > 1 Then
                        Me.SetProjectConnectionFromParameters(Me.ParameterList)
                        If Me.ParameterList(1) = StringLookup.a(1663631963) Then
                            reportOptions.b(True)
                        End If
                    End If
                    reportOptions.ShowDialog()
                Case StringLookup.a(1663633009)
                    Dim tbForm As New TbForm()
                    tbForm.ShowDialog()
                Case StringLookup.a(1663633003)
                    Dim ubForm As New UbForm()
                    ubForm.ShowDialog()
                ' An unrecognized key only shows an information message. It is not treated as an
                ' error.
                Case Else
                    MessageBox.Show(StringLookup.a(1663631955), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End Select
        Catch ex As Exception
            ' Handler exceptions end up here and are shown with their stack trace. Handlers that
            ' catch their own errors never reach this point.
            MessageBox.Show(StringLookup.a(1663631973) & ex.Message & StringLookup.a(1663633607) & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the book-structure assembly headless and reports through a named pipe to the process
    ''' that launched it. The exit code is 0 on success and 1 on any exception, and Environment.Exit
    ''' in Finally ends the process on both paths.
    ''' </summary>
    Private Sub CrearBuzon()
        Dim exitCode As Integer = 0
        Try
            ' Created with only a pipe name, so it targets the local machine with read and write
            ' access.
            Me.pipe = New NamedPipeClientStream(StringLookup.a(1663632004))
            Dim oGuardata As New CLS_Guardata()
            ' Connect with no timeout blocks until the pipe server is listening, so the process
            ' waits indefinitely if no server exists.
            pipe.Connect()
            ' The progress handler is attached only after Connect succeeds. A ProgressPercent
            ' event raised earlier would reach SendMessageToPipe while the pipe is not connected.
            AddHandler oGuardata.ProgressPercent, AddressOf Me.SendProgressToPipe
            oGuardata.ExecuteAssemblyBookStructure()
        Catch ex As Exception
            ' Set before any pipe write is attempted, so the process still exits with 1 even if
            ' sending the error text fails.
            exitCode = 1
            ' The error text is sent only when a connection was made. If Connect itself failed,
            ' the exception is swallowed and only the exit code reports it.
            If Me.pipe IsNot Nothing AndAlso Me.pipe.IsConnected Then
                Me.SendMessageToPipe(String.Format(StringLookup.a(1663632045), ex.Message))
            End If
        Finally
            ' Runs on every path, including after an exception, and terminates the whole process
            ' instead of returning to the caller.
            Environment.Exit(exitCode)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the looked-up prefix followed by the decimal percent, so 42 is sent as that prefix
    ''' plus "42".
    ''' </summary>
    Private Sub SendProgressToPipe(ByVal percent As Integer)
        Me.SendMessageToPipe(StringLookup.a(1663632095) & percent.ToString())
    End Sub

    ''' <summary>
    ''' Writes the message as ASCII bytes with no length prefix or terminator added. Characters
    ''' outside ASCII become '?', and the reader must split messages itself.
    ''' </summary>
    Private Sub SendMessageToPipe(ByVal msg As String)
        Dim buff() As Byte = Encoding.ASCII.GetBytes(msg)
        pipe.Write(buff, 0, buff.Length)
    End Sub

    ''' <summary>
    ''' Empty or Nothing dateText does nothing. Otherwise the date text is parsed and passed, with
    ''' the note unchanged, to a new i instance. Unparseable date text makes CDate throw to the
    ''' caller.
    ''' </summary>
    Public Sub ShowDatedNote(ByVal dateText As String, ByVal note As String)
        If Not String.IsNullOrEmpty(dateText) Then
            Dim dtValue As Date
            Dim currentDateFormat As String = LORVAVEX.EVRERA.BusinessLayer.CLS_DateTime.GetCurrentDateFormatsCustom()
            Dim noteText As String
            ' When dateText contains the looked-up marker, only the text before the first comma is
            ' parsed as the date.
            If dateText.Contains(StringLookup.a(1663632078)) Then
                Dim splitValues As String() = dateText.Split(","c)
                ' When the configured custom format differs from the looked-up value, the date is
                ' parsed, re-rendered in that format and parsed again. This normalizes it through
                ' the configured format before handing it on.
                If currentDateFormat <> StringLookup.a(1663632070) Then
                    dtValue = CDate(CDate(splitValues(0)).ToString(currentDateFormat))
                Else
                    dtValue = CDate(splitValues(0))
                End If
            Else
                If currentDateFormat <> StringLookup.a(1663632070) Then
                    dtValue = CDate(CDate(dateText).ToString(currentDateFormat))
                Else
                    dtValue = CDate(dateText)
                End If
            End If
            noteText = note

            Dim oNote As New i()
            oNote.a(dtValue, noteText)
        End If
    End Sub

    ''' <summary>
    ''' Builds the command argument from the startup path, the user's login and password, and
    ''' looked-up fragments, then runs it hidden. With Wait True and Timeout -1, Shell blocks until
    ''' the started program exits.
    ''' </summary>
    Private Sub Importar()
        Dim sPathDir As String = Application.StartupPath & StringLookup.a(1663632105) & [GLOBAL].gUsuario.Login & StringLookup.a(1663632159) & [GLOBAL].gUsuario.Password & StringLookup.a(1663632151)
        Shell(StringLookup.a(1663632184) & sPathDir, AppWinStyle.Hide, True, -1)
    End Sub

    Private Sub ShowMaForm()
        Me.ShowPreview(New MaForm())
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then runs ExecuteAssemblyBookStructure while a progress form bound to
    ''' the job's ProgressTable is visible. Answering No skips everything.
    ''' </summary>
    Private Function IniciarImportacionProcess() As Boolean
        Dim oGuardata As CLS_Guardata
        Dim bSuccess As Boolean = False
        Dim oFrmProgress As LORVAVEX.MINETRA.WinForms.xFrmProgress = Nothing

        Try
            If MessageBox.Show(StringLookup.a(1663632171), StringLookup.a(1663632356), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                oGuardata = New CLS_Guardata
                ' The progress form is shown modelessly before the long call so it stays on screen
                ' while the call runs on this thread.
                oFrmProgress = New LORVAVEX.MINETRA.WinForms.xFrmProgress(oGuardata.ProgressTable)
                oFrmProgress.Show()

                ' A positive return value triggers the information message. Zero or negative
                ' results end silently.
                If oGuardata.ExecuteAssemblyBookStructure() > 0 Then
                    MessageBox.Show(StringLookup.a(1663638549), StringLookup.a(1663633662), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            ' Disposes the progress form on success, on error and after a No answer. In the No
            ' case the variable is still Nothing and is skipped.
            If oFrmProgress IsNot Nothing Then
                oFrmProgress.Dispose()
            End If
        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' An empty origin leaves the form in its default state. Because VB treats Nothing as equal to
    ''' String.Empty, a Nothing origin is skipped too.
    ''' </summary>
    Private Sub ShowInvoiceImport(ByVal origin As String)
        Dim oFrm As New InvoiceImportForm()
        If origin <> String.Empty Then
            oFrm.a(origin)
        End If
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' The first argument goes through CBool into one overload of a, and the optional second goes
    ''' through CInt into another. Text that does not convert throws to PerformOption.
    ''' </summary>
    Private Sub ShowAutoImport()
        Dim oFrm As New AutoImportForm()
        If Me.ParameterList.Count > 0 Then
            oFrm.a(CBool(Me.ParameterList(0)))
        End If
        If Me.ParameterList.Count > 1 Then
            oFrm.a(CInt(Me.ParameterList(1)))
        End If
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Picks the entry form from the general config's LayoutToUse, and a missing config counts as
    ''' 0. For example, 1 opens HaForm, 2 opens EaForm, and 0, 3 or any other value opens CaForm.
    ''' </summary>
    Private Sub ShowEntryByLayout()
        Dim oConfig As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL()).GetGeneralConfig()
        Dim layoutToUse As Integer = 0
        If oConfig IsNot Nothing Then
            layoutToUse = oConfig.LayoutToUse
        End If
        Select Case layoutToUse
            Case 1
                If Me.ParameterList.Count = 0 Then
                    Me.ShowHaForm(String.Empty)
                Else
                    Me.ShowHaForm(Me.ParameterList(0))
                End If
            Case 2
                If Me.ParameterList.Count = 0 Then
                    Me.ShowEaForm(String.Empty)
                Else
                    Me.ShowEaForm(Me.ParameterList(0))
                End If
            Case Else
                If Me.ParameterList.Count = 0 Then
                    Me.ShowCaForm(String.Empty)
                Else
                    Me.ShowCaForm(Me.ParameterList(0))
                End If
        End Select
    End Sub

    Private Sub ShowCaForm(ByVal value As String)
        Dim oFrm As New CaForm()
        If value <> String.Empty Then
            oFrm.a(value)
        End If
        Me.ShowPreview(oFrm)
    End Sub

    Private Sub ShowFaForm(ByVal value As String)
        Dim oFrm As New FaForm()
        If value <> String.Empty Then
            oFrm.a(value)
        End If
        Me.ShowPreview(oFrm)
    End Sub

    Private Sub ShowEaForm(ByVal value As String)
        Dim oFrm As New EaForm()
        If value <> String.Empty Then
            oFrm.a(value)
        End If
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Unlike the sibling Show*Form methods, this one also skips whitespace-only values, so "   "
    ''' opens the form without calling a.
    ''' </summary>
    Private Sub ShowHaForm(ByVal value As String)
        Dim oFrm As New HaForm()
        If Not String.IsNullOrWhiteSpace(value) Then
            oFrm.a(value)
        End If
        Me.ShowPreview(oFrm)
    End Sub

    Private Sub ShowConnectionSettings()
        Dim oFrm As New ConnectionSettingsForm()
        Me.ShowPreview(oFrm)
    End Sub

    Private Sub ShowObForm()
        Dim oFrm As New ObForm()
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' The Using block disposes the form when the dialog closes or throws. A form passed in here
    ''' must not be used again afterwards.
    ''' </summary>
    Private Sub ShowPreview(ByVal aForm As Form)
        Using aForm
            aForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Opens the book editor for the book fetched by the looked-up name, positioned one below its
    ''' current folio. For example, ActualFolio 15 gives DocumentNumber 14.
    ''' </summary>
    Private Sub PerfilDefault()
        Dim obook As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        obook = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook(StringLookup.a(1663638588))

        Dim oForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
        ' If GetBook returned Nothing, obook.Id throws here, and Finally still disposes the form
        ' before the exception reaches PerformOption.
        Try
            oForm.BookId = obook.Id
            oForm.DocumentNumber = obook.ActualFolio - 1
            oForm.ShowDialog()
        Finally
            oForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Gets or creates bitacora subset 0 and opens it in the subset editor with layout editing
    ''' enabled. Processes are fetched only when the subset does not already carry them, so a
    ''' populated list is kept as is.
    ''' </summary>
    Private Sub FillMisConstantValues()
        Dim psubset As CLS_SubsetInfo = (New CLS_BitacoraBAL()).GetOrCreateBitacoraSubset(0)
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Same load-then-edit sequence as FillMisConstantValues, using the default subset created or
    ''' fetched by the eClient components BAL.
    ''' </summary>
    Private Sub ShowClientComponents()
        Dim psubset As CLS_SubsetInfo = (New CLS_AdditionalComponentsBAL.eClient()).GetOrCreateDefaultSubset()
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Same sequence, using the eSupplier components BAL's default subset.
    ''' </summary>
    Private Sub ShowSupplierComponents()
        Dim psubset As CLS_SubsetInfo = (New CLS_AdditionalComponentsBAL.eSupplier()).GetOrCreateDefaultSubset()
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Same sequence, using the eProduct components BAL's default subset.
    ''' </summary>
    Private Sub ShowProductComponents()
        Dim psubset As CLS_SubsetInfo = (New CLS_AdditionalComponentsBAL.eProduct()).GetOrCreateDefaultSubset()
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Same sequence, using the eProductSupplier components BAL's default subset.
    ''' </summary>
    Private Sub ShowProductSupplierComponents()
        Dim psubset As CLS_SubsetInfo = (New CLS_AdditionalComponentsBAL.eProductSupplier()).GetOrCreateDefaultSubset()
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Same sequence, using the eTrabajador components BAL's default subset.
    ''' </summary>
    Private Sub ShowWorkerComponents()
        Dim psubset As CLS_SubsetInfo = (New CLS_AdditionalComponentsBAL.eTrabajador()).GetOrCreateDefaultSubset()
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Same sequence, using the eProductTrabajador components BAL's default subset.
    ''' </summary>
    Private Sub ShowProductWorkerComponents()
        Dim psubset As CLS_SubsetInfo = (New CLS_AdditionalComponentsBAL.eProductTrabajador()).GetOrCreateDefaultSubset()
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Disposes the form in Finally whether the dialog closes normally or throws.
    ''' </summary>
    Private Sub ShowLaForm()
        Dim oFrm As New LaForm()
        Try
            oFrm.ShowDialog()
        Finally
            oFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts the helper executable named by StringLookup.a(1663632997), with the user's login and
    ''' password formatted into its arguments, in a hidden window. The UI thread blocks until it
    ''' exits. If the file cannot be started, Start throws to PerformOption.
    ''' </summary>
    Private Sub RunHelperProcess()
        Dim helperProcess As New Process()
        helperProcess.StartInfo.FileName = StringLookup.a(1663632997)
        helperProcess.StartInfo.Arguments = String.Format(StringLookup.a(1663638564), [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password)
        helperProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        helperProcess.Start()
        helperProcess.WaitForExit()
    End Sub

    ''' <summary>
    ''' Same executable and blocking wait as RunHelperProcess, with a different argument format.
    ''' </summary>
    Private Sub RunHelperProcessAlternate()
        Dim helperProcess As New Process()
        helperProcess.StartInfo.FileName = StringLookup.a(1663632997)
        helperProcess.StartInfo.Arguments = String.Format(StringLookup.a(1663638650), [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password)
        helperProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        helperProcess.Start()
        helperProcess.WaitForExit()
    End Sub

    Private Sub ShowDetailDialog()
        Me.ShowPreview(New DetailDialogForm())
    End Sub

    Private Sub ShowBookExport2()
        Dim oFrm As New BookExportForm2()
        oFrm.ShowDialog()
    End Sub

    Private Sub ShowConnectionImport()
        Dim oFrm As New ConnectionImportForm()
        oFrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Assigns the project id to D before ShowDialog, so the value is set before the form's load
    ''' runs.
    ''' </summary>
    Private Sub ShowMbForm(ByVal projectId As Integer)
        Dim oFrm As New MbForm()
        oFrm.D = projectId
        oFrm.ShowDialog()
    End Sub

    Private Sub ShowMbForm()
        Dim oFrm As New MbForm()
        oFrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Passes the invoice id and then the origin through two overloads of a before the dialog
    ''' opens. Errors are rethrown to PerformOption.
    ''' </summary>
    Private Sub ShowInvoiceList(ByVal invoiceId As Integer, ByVal origin As String)
        Try
            Dim oFrm As New InvoiceListForm()
            oFrm.a(invoiceId)
            oFrm.a(origin)
            oFrm.ShowDialog()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Splits the id list on '|', skips blank pieces, loads each record by id and shows them all in
    ''' one list. For "12||15|", records 12 and 15 are loaded. A non-blank piece that is not numeric
    ''' makes CInt throw.
    ''' </summary>
    Private Sub ShowMaestraList(ByVal idList As String)
        Dim index As Integer
        Dim ids As Array
        Dim maestraList As New List(Of CLS_gMaestraInfo)
        Dim oMaestra As CLS_gMaestraInfo
        Dim maestraBal As New CLS_gMaestraBAL()
        index = 0
        Try
            ids = idList.Split("|"c)
            For index = 0 To ids.Length - 1
                If ids(index).ToString().Trim() <> String.Empty Then
                    Dim maestraId As Integer = CInt(ids(index))
                    oMaestra = maestraBal.GetEntityObjects(maestraId)
                    maestraList.Add(oMaestra)
                End If
            Next
            Dim oFrm As New MaestraListForm(maestraList)
            oFrm.ShowDialog()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Prints one report over every id in the '|' list. The first id alone chooses the file
    ''' attachment and which of the two reports is used.
    ''' </summary>
    Private Sub ShowMaestraReport(ByVal idList As String)
        Dim ids As Array
        Dim oFileAttach As CLS_FileAttachInfo
        Dim maestraBal As CLS_gMaestraBAL
        Dim oMaestra As CLS_gMaestraInfo
        Dim firstId As Integer
        Try
            ids = idList.Split("|"c)
            If ids IsNot Nothing AndAlso ids.Length > 0 Then
                ' The first piece must be numeric, because it is converted without the blank check
                ' used in the loop below. An id list starting with '|' fails here.
                firstId = CInt(ids(0))
                maestraBal = New CLS_gMaestraBAL()
                oMaestra = maestraBal.GetEntityObjects(firstId)
                oFileAttach = (New CLS_FileAttach()).GetFileAttach(StringLookup.a(1663638669), oMaestra.AgrupacionId, False)

                Dim idText As String
                Dim index As Integer
                Dim oReport As CLS_ReportInfo
                Dim parameters As ArrayList
                Dim reportBal As New CLS_ReportBAL()
                ' String.Compare with no options is case-sensitive, so only an exact-case Origen
                ' match selects the first report.
                If String.Compare(oMaestra.Origen, StringLookup.a(1663638719)) = 0 Then
                    oReport = reportBal.GetReport(StringLookup.a(1663638695))
                Else
                    oReport = reportBal.GetReport(StringLookup.a(1663638742))
                End If

                parameters = New ArrayList()
                idText = String.Empty
                Dim oReportViewer As LORVAVEX.MINETRA.WinForms.eBook.CLS_Report
                For index = 0 To ids.Length - 1
                    If ids(index).ToString().Trim() <> String.Empty Then
                        Dim oItem As CLS_gMaestraInfo
                        Dim itemId As Integer = CInt(ids(index))
                        oItem = maestraBal.GetEntityObjects(itemId)
                        ' Builds the single report parameter by folding ids into the looked-up
                        ' format. For ids 12 and 15, idText is "12" and then that format applied
                        ' to "12" and "15".
                        If String.IsNullOrEmpty(idText) Then
                            idText = oItem.ID.ToString()
                        Else
                            idText = String.Format(StringLookup.a(1663638780), idText, oItem.ID.ToString())
                        End If
                    End If
                Next
                parameters.Add(idText)
                ' The viewer is given the system connection string current at this moment, which
                ' PerformOption has just overwritten with the caller's argument.
                oReportViewer = New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report() With {.connectionString = [GLOBAL].CONFIG.SystemConnectionString}
                ' The attachment id is passed only when a record exists with a positive id.
                ' Otherwise the three-argument PerformReport overload runs.
                If oFileAttach IsNot Nothing AndAlso oFileAttach.Id > 0 Then
                    oReportViewer.PerformReport(oReport.Id, parameters, 0, oFileAttach.Id)
                Else
                    oReportViewer.PerformReport(oReport.Id, parameters, 0)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ShowInvoiceListAll()
        Try
            Dim oFrm As New InvoiceListForm()
            oFrm.ShowDialog()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ShowWbForm()
        Me.ShowPreview(New WbForm())
    End Sub

    ''' <summary>
    ''' Asks for confirmation before running FillMissingInformation. Answering No leaves the data
    ''' untouched.
    ''' </summary>
    Private Sub FillMissingInformation()
        If MessageBox.Show(StringLookup.a(1663638762), StringLookup.a(1663633662), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
            Dim oComponents As New CLS_AdditionalComponentsBAL()
            oComponents.FillMissingInformation()
        End If
    End Sub

    ''' <summary>
    ''' Disposes the browser form in Finally on every path.
    ''' </summary>
    Private Sub ShowSatelliteBrowser()
        Dim oFrm As New SatelliteBrowserForm()
        Try
            oFrm.ShowDialog()
        Finally
            oFrm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the XML of every maestra record with the looked-up origin and refills its receipt
    ''' fields, choosing the Recibo12 or the other filler by a value in the XML's first matching
    ''' row. Any exception stops the loop, and records saved before it stay saved.
    ''' </summary>
    Private Sub UpdateReceipts()
        Dim maestraBal As CLS_gMaestraBAL
        Dim maestraList As List(Of CLS_gMaestraInfo)
        Try
            maestraBal = New CLS_gMaestraBAL()
            maestraList = maestraBal.GetEntityObjects(StringLookup.a(1663638719))
            If maestraList IsNot Nothing AndAlso maestraList.Count > 0 Then
                For Each oMaestra As CLS_gMaestraInfo In maestraList
                    Dim dsXml As DataSet
                    Dim xmlPath As String
                    Dim reciboBal As New CLS_ReciboBAL()
                    xmlPath = maestraBal.DownloadXml(oMaestra.XML)
                    dsXml = New DataSet()
                    dsXml.ReadXml(xmlPath)
                    ' All four checks must pass (the table exists, it has rows, it has the column)
                    ' before row 0 is read. If any fails, no filler runs.
                    If dsXml IsNot Nothing AndAlso dsXml.Tables.Contains(StringLookup.a(1663638948)) AndAlso dsXml.Tables(StringLookup.a(1663638948)).Rows.Count > 0 AndAlso dsXml.Tables(StringLookup.a(1663638948)).Columns.Contains(StringLookup.a(1663638995)) Then
                        If dsXml.Tables(StringLookup.a(1663638948)).Rows(0)(StringLookup.a(1663638995)).ToString() = StringLookup.a(1663638977) Then
                            reciboBal.FillgMaestraObjectWithRecibo12(oMaestra, xmlPath)
                        Else
                            reciboBal.FillgMaestraObjectWithRecibo(oMaestra, xmlPath)
                        End If
                    End If
                    ' Save runs for every record, including those whose XML failed the checks
                    ' above, which are saved without refilled fields.
                    maestraBal.Save(oMaestra, Nothing, Nothing)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub ShowVaForm()
        Me.ShowPreview(New VaForm())
    End Sub

    Private Sub ShowXaForm()
        Me.ShowPreview(New XaForm())
    End Sub

    Private Sub ShowReceiptDialog(ByVal receiptType As Integer)
        Dim allowed As Boolean
        Dim permissionBal As CLS_PermissionBAL
        Try
            permissionBal = New CLS_PermissionBAL()
            Dim rPermisos As LORVAVEX.EVRERA.Classes.CLS_PERMISOS = Nothing
            allowed = False
            Select Case receiptType
                Case 0
                    rPermisos = permissionBal.GetUserPermissionsOverGuardata()
                    allowed = rPermisos IsNot Nothing AndAlso rPermisos(4)
                Case 1
                    rPermisos = permissionBal.GetUserPermissionsOverAuditaNet()
                    allowed = rPermisos IsNot Nothing AndAlso rPermisos(2)
            End Select
            If allowed Then
                Dim oFrm As New ReceiptDialog()
                Try
                    oFrm.a(CType(receiptType, ReceiptDialog.dp))
                    oFrm.ShowDialog()
                Finally
                    oFrm.Dispose()
                End Try
            Else
                Throw New Exception(StringLookup.a(1663639035))
            End If
        Catch ex As Exception
            Throw New Exception(String.Format(StringLookup.a(1663639076), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the report by name and runs it with no parameters. A name that GetReport cannot
    ''' resolve makes oReport.Id throw, and the error is rethrown wrapped in a formatted message.
    ''' </summary>
    Public Sub ShowReportByName(ByVal reportName As String)
        Dim oReport As CLS_ReportInfo
        Try
            Dim reportBal As New CLS_ReportBAL()
            oReport = New CLS_ReportInfo()
            oReport = reportBal.GetReport(reportName)
            Dim oReportViewer As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report()
            oReportViewer.PerformReport(oReport.Id, Nothing, 0)
        Catch ex As Exception
            Throw New Exception(String.Format(StringLookup.a(1663639108), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the table produced by LoadXmlTable for the given key in AbForm, and always disposes
    ''' the form. The flag returned through writeFile is not used here. Errors are shown as a
    ''' warning rather than rethrown.
    ''' </summary>
    Public Sub ShowDataTableForm(ByVal key As String)
        Dim oFrm As AbForm
        Dim table As DataTable
        Dim writeFile As Boolean
        Try
            oFrm = New AbForm()
            Try
                writeFile = False
                table = PrincipalMenuOptions.LoadXmlTable(key, writeFile)
                oFrm.a(table)
                oFrm.ShowDialog()
            Finally
                oFrm.Dispose()
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites a file under the startup folder with the text from LocalizedResources.GetText02 on
    ''' every call, then reads it back as a DataSet and returns its first table. The ByRef flag
    ''' becomes True only when a row's UUID column equals UUID and its second column is non-blank.
    ''' </summary>
    Public Shared Function LoadXmlTable(ByVal UUID As String, ByRef escribirArchivoAddendas As Boolean) As DataTable
        Dim data As New DataTable
        escribirArchivoAddendas = False
        Dim filename As String = String.Empty
        Try
            filename = String.Format(StringLookup.a(1663639151), Application.StartupPath)
            ' Both branches leave the file holding exactly the resource text, so earlier content
            ' never survives.
            If Not (File.Exists(filename)) Then
                Dim sw As New StreamWriter(filename)
                sw.Write(LocalizedResources.GetText02())
                sw.Close()
            Else
                File.Delete(filename)
                Dim sw As New StreamWriter(filename)
                sw.Write(LocalizedResources.GetText02())
                sw.Close()
            End If

            Dim dataset As New DataSet
            dataset.ReadXml(filename)

            If dataset IsNot Nothing AndAlso dataset.Tables.Count > 0 Then
                data = dataset.Tables(0)

                For Each objDataRow As DataRow In data.Rows
                    ' The row value is trimmed but UUID is not, and Equals compares
                    ' case-sensitively. So " abc " in a row matches "abc", while "ABC" does not.
                    If UUID.Equals(objDataRow(StringLookup.a(1663639182)).ToString.Trim()) AndAlso Not String.IsNullOrEmpty(objDataRow(StringLookup.a(1663639230)).ToString.Trim) Then
                        escribirArchivoAddendas = True
                        Exit For
                    End If
                Next

                ' Both paths return data, so an empty first table and a populated one are returned
                ' alike.
                If data.Rows.Count > 0 Then
                    Return data
                End If
            Else
                ' This exception, and any other failure in the block, is absorbed by the empty
                ' Catch. The caller then receives whatever data holds: a new empty table if the
                ' failure came before the read.
                Throw New Exception(StringLookup.a(1663639200))
            End If
        Catch
        End Try
        Return data
    End Function

    ''' <summary>
    ''' Accepts one id only. Text containing the looked-up list marker gets a message instead. The
    ''' id is mapped to its UUID, that UUID's XML is attached to a new info object, and the form
    ''' shows it and is then disposed.
    ''' </summary>
    Private Sub ShowXmlReport(ByVal id As String)
        If Not id.Contains(StringLookup.a(1663632078)) Then
            Dim oFrm As New XmlReportForm()
            Try
                Dim oMaestra As New CLS_gMaestraInfo()
                Dim maestraBal As New CLS_gMaestraBAL()
                Dim uuidText As String = maestraBal.GetUUIDLByID(id)
                oMaestra.XML = maestraBal.GetGenericXML(uuidText)
                oFrm.SetMaestraInfo(oMaestra)
                oFrm.ShowDialog()
            Finally
                oFrm.Dispose()
            End Try
        Else
            MessageBox.Show(StringLookup.a(1663639276), StringLookup.a(1663639336), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

    ''' <summary>
    ''' Prints one report over a comma-separated UUID list, or over a single UUID when the list
    ''' marker is absent. The first UUID chooses the attachment and report. Errors are shown here
    ''' and not rethrown.
    ''' </summary>
    Private Sub ShowReportByUuid(ByVal uuidList As String)
        Dim uuids As String()
        Dim index As Integer
        Dim parts As String()
        Dim idText As String
        Dim position As Integer
        Dim oFileAttach As CLS_FileAttachInfo
        Dim oReport As CLS_ReportInfo
        Dim parameters As ArrayList
        Dim maestraBal As CLS_gMaestraBAL
        Dim oMaestra As CLS_gMaestraInfo
        Dim reportBal As CLS_ReportBAL
        Dim oReportViewer As LORVAVEX.MINETRA.WinForms.eBook.CLS_Report
        Dim oItem As CLS_gMaestraInfo
        Try
            If uuidList.Contains(StringLookup.a(1663632078)) Then
                parts = uuidList.Split(","c)
                uuids = New String(parts.Length - 1) {}
                For index = 0 To parts.Length - 1
                    uuids(index) = parts(index)
                Next
            Else
                uuids = New String() {uuidList}
            End If

            maestraBal = New CLS_gMaestraBAL()
            oMaestra = maestraBal.GetEntityObjectsByUUID(uuids(0))
            oFileAttach = (New CLS_FileAttach()).GetFileAttach(StringLookup.a(1663638669), oMaestra.AgrupacionId, False)
            reportBal = New CLS_ReportBAL()
            If String.Compare(oMaestra.Origen, StringLookup.a(1663638719)) = 0 Then
                oReport = reportBal.GetReport(StringLookup.a(1663638695))
            Else
                oReport = reportBal.GetReport(StringLookup.a(1663638742))
            End If

            parameters = New ArrayList()
            idText = String.Empty
            ' Every UUID, the first included, is loaded again to get its numeric ID, and the IDs
            ' are folded into the one report parameter just as in ShowMaestraReport.
            For position = 0 To uuids.Length - 1
                oItem = maestraBal.GetEntityObjectsByUUID(uuids(position))
                If String.IsNullOrEmpty(idText) Then
                    idText = oItem.ID.ToString()
                Else
                    idText = String.Format(StringLookup.a(1663638780), idText, oItem.ID.ToString())
                End If
            Next
            parameters.Add(idText)

            oReportViewer = New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report()
            If oFileAttach IsNot Nothing AndAlso oFileAttach.Id > 0 Then
                oReportViewer.PerformReport(oReport.Id, parameters, 0, oFileAttach.Id)
            Else
                oReportViewer.PerformReport(oReport.Id, parameters, 0)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & StringLookup.a(1663633607) & ex.StackTrace, StringLookup.a(1663633662), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the XML of each listed maestra record into a folder the user picks, and logs each
    ''' saved file to the bitacora with its serie and folio. Cancelling the dialog shows a message
    ''' and writes nothing.
    ''' </summary>
    Public Sub ExportMaestraFilesToDirectory(ByVal uuidList As String)
        Dim targetDir As String
        Dim saveDialog As SaveFileDialog
        Dim nameFormat As String
        Dim oMaestra As CLS_gMaestraInfo
        Dim index As Integer
        Dim uuids As String()
        Dim position As Integer
        Dim parts As String()
        Dim maestraBal As CLS_gMaestraBAL
        Try
            If MessageBox.Show(StringLookup.a(1663639335), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                nameFormat = String.Empty
                nameFormat = (New CLS_GeneralConfigBAL()).GetGeneralConfig().ExportNameFormat
                targetDir = String.Empty
                saveDialog = New SaveFileDialog()
                ' The save dialog only picks a folder: the typed file name is discarded, and each
                ' output name comes from GetMaestraOutputFileName with the configured
                ' ExportNameFormat.
                saveDialog.FileName = StringLookup.a(1663639412)
                If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    targetDir = Path.GetDirectoryName(saveDialog.FileName)
                    If uuidList.Contains(StringLookup.a(1663632078)) Then
                        parts = uuidList.Split(","c)
                        uuids = New String(parts.Length - 1) {}
                        For index = 0 To parts.Length - 1
                            uuids(index) = parts(index)
                        Next
                    Else
                        uuids = New String() {uuidList}
                    End If

                    Dim reportBal As New CLS_ReportBAL()
                    Dim pagosBal As New CLS_RecepcionPagosBAL()
                    For position = 0 To uuids.Length - 1
                        maestraBal = New CLS_gMaestraBAL()
                        oMaestra = maestraBal.GetEntityObjectsByUUID(uuids(position))
                        ' UUIDs with no matching record are skipped silently, and the final
                        ' message is still shown.
                        If oMaestra IsNot Nothing Then
                            oMaestra.XML = maestraBal.GetGenericXML(oMaestra.uuid)
                            Dim xmlDoc As New XmlDocument()
                            ' Loading into XmlDocument means malformed XML throws. That aborts the
                            ' remaining records, leaving the files already written in place.
                            xmlDoc.LoadXml(oMaestra.XML.Trim())
                            xmlDoc.Save(Path.Combine(targetDir, String.Format(StringLookup.a(1663639396), maestraBal.GetMaestraOutputFileName(oMaestra, nameFormat))))
                            CLS_BitacoraBAL.PushBitacora(StringLookup.a(1663639442), String.Format(StringLookup.a(1663639483), oMaestra.Serie, oMaestra.Folio), String.Empty, 0, StringLookup.a(1663639466), oMaestra.Origen, String.Empty)
                        End If
                    Next
                    MessageBox.Show(StringLookup.a(1663639516) & targetDir, StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    MessageBox.Show(StringLookup.a(1663637522), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & StringLookup.a(1663633607) & ex.StackTrace, StringLookup.a(1663633662), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Renders each listed maestra record to a PDF in a folder the user picks, using the same
    ''' origin-based report choice as ShowMaestraReport. Records whose report is missing or has a
    ''' non-positive id produce no file and no message.
    ''' </summary>
    Private Sub ExportMaestraPdfToDirectory(ByVal uuidList As String)
        Dim targetDir As String
        Dim saveDialog As SaveFileDialog
        Dim parts As String()
        Dim nameFormat As String
        Dim uuids As String()
        Dim index As Integer
        Dim position As Integer
        Dim oReport As CLS_ReportInfo
        Dim maestraBal As CLS_gMaestraBAL
        Dim oMaestra As CLS_gMaestraInfo
        Dim reportBal As CLS_ReportBAL
        Dim reportParameters As Hashtable
        Try
            If MessageBox.Show(StringLookup.a(1663637554), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                targetDir = String.Empty
                saveDialog = New SaveFileDialog()
                nameFormat = String.Empty
                nameFormat = (New CLS_GeneralConfigBAL()).GetGeneralConfig().ExportNameFormat
                saveDialog.FileName = StringLookup.a(1663639412)
                If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    targetDir = Path.GetDirectoryName(saveDialog.FileName)
                    If uuidList.Contains(StringLookup.a(1663632078)) Then
                        parts = uuidList.Split(","c)
                        uuids = New String(parts.Length - 1) {}
                        For index = 0 To parts.Length - 1
                            uuids(index) = parts(index)
                        Next
                    Else
                        uuids = New String() {uuidList}
                    End If

                    For position = 0 To uuids.Length - 1
                        maestraBal = New CLS_gMaestraBAL()
                        oMaestra = maestraBal.GetEntityObjectsByUUID(uuids(position))
                        ' Unknown UUIDs are skipped before any report lookup.
                        If oMaestra Is Nothing Then Continue For
                        reportBal = New CLS_ReportBAL()
                        If String.Compare(oMaestra.Origen, StringLookup.a(1663638719)) = 0 Then
                            oReport = reportBal.GetReport(StringLookup.a(1663638695))
                        Else
                            oReport = reportBal.GetReport(StringLookup.a(1663638742))
                        End If
                        Dim fileName As String = String.Format(StringLookup.a(1663637571), maestraBal.GetMaestraOutputFileName(oMaestra, nameFormat))
                        Dim filePath As String = Path.Combine(targetDir, fileName)
                        If oReport IsNot Nothing AndAlso oReport.Id > 0 Then
                            ' Resolves the RPT file under a looked-up subfolder of the startup
                            ' path. The record's ID is then passed as the single named report
                            ' parameter.
                            Dim rptPath As String = reportBal.GetRPTFilePath(Path.Combine(Application.StartupPath, StringLookup.a(1663637617)), oReport.Id)
                            reportParameters = New Hashtable()
                            reportParameters.Add(StringLookup.a(1663637611), oMaestra.ID.ToString())
                            Dim rptDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(rptPath, reportParameters, [GLOBAL].CONFIG.SystemConnectionString)
                            ' The report document is closed and disposed even when ExportToDisk
                            ' throws, and that exception then stops the loop and is shown by the
                            ' outer Catch.
                            Try
                                rptDoc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, filePath)
                            Finally
                                rptDoc.Close()
                                rptDoc.Dispose()
                            End Try
                        End If
                    Next
                    MessageBox.Show(StringLookup.a(1663637660) & targetDir, StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    MessageBox.Show(StringLookup.a(1663637664), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & StringLookup.a(1663633607) & ex.StackTrace, StringLookup.a(1663633662), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the generic payments subset for the client-payments origin key, the same key
    ''' ShowDashboard adds when permission index 3 is set.
    ''' </summary>
    Private Sub ShowClientPayments()
        Dim psubset As CLS_SubsetInfo = (New CLS_RecepcionPagosBAL()).GetOrCreateSubsetGenericPagosProveedoresClientes(0, StringLookup.a(1663637710))
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Opens the generic payments subset for the supplier-payments origin key, the same key
    ''' ShowDashboard adds when permission index 2 is set.
    ''' </summary>
    Private Sub ShowSupplierPayments()
        Dim psubset As CLS_SubsetInfo = (New CLS_RecepcionPagosBAL()).GetOrCreateSubsetGenericPagosProveedoresClientes(0, StringLookup.a(1663637744))
        Dim sbBal As New CLS_SubSet()
        If psubset.Processes Is Nothing Then
            psubset.Processes = sbBal.GetSubsetProcessList(psubset.Id)
        End If

        Dim oFrm As New LORVAVEX.MINETRA.WinForms.eBOOK.Forms.xEBC560013(psubset)
        oFrm.AllowEditLayout = True
        Me.ShowPreview(oFrm)
    End Sub

    Private Sub ShowBbForm()
        Dim oFrm As New BbForm()
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' Like ShowInvoiceImport, an empty or Nothing value leaves BookExportForm in its default
    ''' state.
    ''' </summary>
    Private Sub ShowBookExport(ByVal value As String)
        Dim oFrm As New BookExportForm()
        If value <> String.Empty Then
            oFrm.a(value)
        End If
        Me.ShowPreview(oFrm)
    End Sub

    ''' <summary>
    ''' An empty mode shows a message and no form. A mode equal to one of the two looked-up values
    ''' sets A, and any other non-empty mode opens the form with A left at its default.
    ''' </summary>
    Private Sub ShowCbForm(ByVal mode As String)
        If Not String.IsNullOrEmpty(mode) Then
            Dim oFrm As New CbForm()
            If mode = StringLookup.a(1663637729) Then
                oFrm.A = CbForm.ap.Standard
            End If
            If mode = StringLookup.a(1663631963) Then
                oFrm.A = CbForm.ap.Alternate
            End If
            Me.ShowPreview(oFrm)
        Else
            MessageBox.Show(StringLookup.a(1663637785), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

    ''' <summary>
    ''' Replaces [GLOBAL].CONFIG with the connection set of the given project, and copies its three
    ''' connection strings into the CONN_STRING fields. Ids of 0 or less do nothing, and an unknown
    ''' project shows a message and leaves the config unchanged.
    ''' </summary>
    Private Sub SetProjectConnection(ByVal projectId As Integer)
        If projectId > 0 AndAlso Not String.IsNullOrEmpty(CStr(projectId)) Then
            Dim projectBal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
            Dim oProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = projectBal.GetProjectFromSys(projectId)
            If oProject Is Nothing Then
                MessageBox.Show(String.Format(StringLookup.a(1663637806), projectId))
                Exit Sub
            End If
            [GLOBAL].CONFIG = projectBal.GetConnectionStringsObject(oProject)
            [GLOBAL].CONFIG.CONN_STRING_SIST = [GLOBAL].CONFIG.EstuderConnectionString
            [GLOBAL].CONFIG.CONN_STRING_PASS = [GLOBAL].CONFIG.PassConnectionString
            [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString
            [GLOBAL].CONFIG.CLAVE_SISTEMA = LocalizedResources.GetText06()
            ' A failed connection test only shows a message. The config stays switched to the
            ' project, so later code uses the unreachable database.
            If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) Then
                MessageBox.Show(String.Format(StringLookup.a(1663637905), projectId))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the first argument containing the looked-up marker and extracts the project id from it
    ''' with the looked-up regular expression. It then switches the config exactly as
    ''' SetProjectConnection does. No match, non-numeric text or an id of 0 or less leaves the
    ''' config untouched.
    ''' </summary>
    Private Sub SetProjectConnectionFromParameters(ByVal parameters As List(Of String))
        If parameters IsNot Nothing AndAlso parameters.Count > 0 Then
            Dim projectParameter As String = parameters.Find(Function(item As String) item.Contains(StringLookup.a(1663634069)))
            Dim projectIdText As String = String.Empty
            If Not String.IsNullOrEmpty(projectParameter) Then
                projectIdText = Regex.Match(projectParameter, StringLookup.a(1663637982)).Value
            End If
            ' Checked in order, so Convert.ToInt32 runs only on text that IsNumeric has accepted.
            If Not String.IsNullOrEmpty(projectIdText) AndAlso IsNumeric(projectIdText) AndAlso Convert.ToInt32(projectIdText) > 0 Then
                Dim projectBal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                Dim oProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = projectBal.GetProjectFromSys(CInt(projectIdText))
                If oProject Is Nothing Then
                    MessageBox.Show(String.Format(StringLookup.a(1663637806), projectIdText))
                    Exit Sub
                End If
                [GLOBAL].CONFIG = projectBal.GetConnectionStringsObject(oProject)
                [GLOBAL].CONFIG.CONN_STRING_SIST = [GLOBAL].CONFIG.EstuderConnectionString
                [GLOBAL].CONFIG.CONN_STRING_PASS = [GLOBAL].CONFIG.PassConnectionString
                [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString
                [GLOBAL].CONFIG.CLAVE_SISTEMA = LocalizedResources.GetText06()
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) Then
                    MessageBox.Show(String.Format(StringLookup.a(1663637905), projectIdText))
                End If
            End If
        End If
    End Sub

    Private Sub ShowDbForm()
        Try
            Dim oFrm As New DbForm()
            oFrm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.a(1663637960), ex.Message), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least one argument, and the flag is True only when the first converts to the
    ''' integer 1. So "1" gives True, "2" gives False, and "abc" throws inside the Try and is shown
    ''' as an error.
    ''' </summary>
    Private Sub ShowGaForm()
        Dim useFlag As Boolean
        Try
            If Me.ParameterList Is Nothing OrElse Me.ParameterList.Count <= 0 Then
                MessageBox.Show(StringLookup.a(1663637993), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
            useFlag = False
            If Me.ParameterList IsNot Nothing Then
                useFlag = CInt(Me.ParameterList(0)) = 1
            End If
            Dim oFrm As New GaForm()
            oFrm.a(useFlag)
            oFrm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.a(1663638059), ex.Message), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ShowConfiguration()
        Try
            Dim oFrm As New ConfigurationForm()
            oFrm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.a(1663638088), ex.Message), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Needs two or more arguments. For {"0","5"} the form gets a(True), then b(False) because 0
    ''' equals 0, then a(5). Non-numeric arguments throw and are shown in the warning box.
    ''' </summary>
    Private Sub ShowInvoiceImportWithParameters()
        Try
            If Me.ParameterList Is Nothing OrElse Me.ParameterList.Count <= 1 Then
                MessageBox.Show(StringLookup.a(1663638122), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
            Dim oFrm As New InvoiceImportForm()
            oFrm.a(True)
            oFrm.b(CInt(Me.ParameterList(0)) <> 0)
            oFrm.a(CInt(Me.ParameterList(1)))
            oFrm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.a(1663638059), ex.Message), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ShowImportFailures()
        Try
            Dim oFrm As New ImportFailureForm()
            oFrm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.a(1663638229), ex.Message), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ShowEntryEdit()
        Dim oFrm As New EntryEditForm()
        oFrm.a(0)
        oFrm.ShowDialog()
    End Sub

    Private Sub ShowVirtualImport()
        Dim oFrm As New VirtualImportForm()
        oFrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Finds cubes by name and runs the first one with a positive Id. A Nothing or empty result
    ''' does nothing.
    ''' </summary>
    Public Sub ShowOlapCube(ByVal cubeName As String)
        Dim oItem As CLS_OLAPCubeInfo
        Dim oReporteador As New LORVAVEX.MINETRA.WinForms.eBook.CLS_OLAPCube
        oItem = New CLS_OLAPCubeInfo
        oItem.Name = cubeName
        Dim oOLAPCubeBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube
        Dim lista As New List(Of CLS_OLAPCubeInfo)
        lista = oOLAPCubeBal.FindBy(oItem)
        If Not lista Is Nothing AndAlso lista.Count > 0 Then
            ' If no found cube has a positive Id, oItem is still the search object built above and
            ' its Id is what gets run.
            For Each oCube As CLS_OLAPCubeInfo In lista
                If oCube.Id > 0 Then
                    oItem = oCube
                    Exit For
                End If
            Next
            oReporteador.OlapCubeId = oItem.Id
            oReporteador.PerformOlapCube()
        End If
    End Sub

    ''' <summary>
    ''' Builds the dashboard's origin list from permission flags 2, 3 and 4, asks for a date and
    ''' passes its year, the origins and the user's initials to PerformDashboard. With no permitted
    ''' origin it shows a message and stops.
    ''' </summary>
    Public Sub ShowDashboard()
        Dim origins As String = String.Empty
        Dim rPermisos As LORVAVEX.EVRERA.Classes.CLS_PERMISOS = (New CLS_PermissionBAL()).GetUserPermissionsOverGuardata
        If Not rPermisos Is Nothing Then
            If rPermisos(2) Then
                ' The first permitted origin uses the plain key and later ones use the second
                ' looked-up variant. With flags 2 and 4 set, origins becomes the supplier key
                ' followed by the second variant for index 4.
                origins = origins & If(String.IsNullOrEmpty(origins), StringLookup.a(1663637744), StringLookup.a(1663638256))
            End If
            If rPermisos(3) Then
                origins = origins & If(String.IsNullOrEmpty(origins), StringLookup.a(1663637710), StringLookup.a(1663638240))
            End If
            If rPermisos(4) Then
                origins = origins & If(String.IsNullOrEmpty(origins), StringLookup.a(1663638719), StringLookup.a(1663638293))
            End If
        End If
        If String.IsNullOrEmpty(origins) Then
            MessageBox.Show(StringLookup.a(1663638332), StringLookup.a(1663638392), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim prompt2 As New DevExpress.XtraEditors.XtraInputBoxArgs(Nothing, Nothing, Nothing)
        prompt2.Caption = StringLookup.a(1663638378)
        prompt2.Prompt = StringLookup.a(1663638429)
        Dim deFechaVencimiento As New DevExpress.XtraEditors.DateEdit
        deFechaVencimiento.Properties.Mask.EditMask = StringLookup.a(1663638463)
        deFechaVencimiento.Properties.VistaCalendarViewStyle = DevExpress.XtraEditors.VistaCalendarViewStyle.YearsGroupView
        prompt2.Editor = deFechaVencimiento
        ' Returns Nothing when the user cancels, and then no dashboard is run.
        Dim oRes2 As Object = DevExpress.XtraEditors.XtraInputBox.Show(prompt2)
        Dim idList As New ArrayList
        If oRes2 IsNot Nothing Then
            ' Only the year of the chosen date is used. The order year, origins, initials is the
            ' positional order the list is built in for PerformDashboard.
            idList.Add(Convert.ToDateTime(oRes2).Year.ToString)
            idList.Add(origins)
            idList.Add([GLOBAL].gUsuario.Iniciales)
            Dim SubsetBAL As New CLS_DashboardBAL
            Dim obj As New LORVAVEX.MINETRA.WinForms.eBOOK.CLS_DashboardReal
            obj.PerformDashboard(SubsetBAL.GetId(StringLookup.a(1663638440)), idList)
        End If
    End Sub

    ''' <summary>
    ''' Same hidden, blocking helper launch as RunHelperProcess, with the company text and index
    ''' added after the login and password in the argument format.
    ''' </summary>
    Private Sub RunHelperProcessForCompany(ByVal company As String, ByVal index As Integer)
        Dim helperProcess As New Process()
        helperProcess.StartInfo.FileName = StringLookup.a(1663632997)
        helperProcess.StartInfo.Arguments = String.Format(StringLookup.a(1663638486), [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password, company, index)
        helperProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        helperProcess.Start()
        helperProcess.WaitForExit()
    End Sub

    Private Sub ShowMasterImport()
        Try
            Dim oFrm As New MasterImportForm()
            Try
                oFrm.ShowDialog()
            Finally
                oFrm.Dispose()
            End Try
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.a(1663636504), ex.Message), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ShowFbForm()
        Try
            Dim oFrm As New FbForm()
            oFrm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.a(1663638088), ex.Message), StringLookup.a(1663639520), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Same hidden, blocking helper launch, with one caller-supplied argument after the login and
    ''' password.
    ''' </summary>
    Private Sub RunHelperProcessWithArgument(ByVal argument As String)
        Dim helperProcess As New Process()
        helperProcess.StartInfo.FileName = StringLookup.a(1663632997)
        helperProcess.StartInfo.Arguments = String.Format(StringLookup.a(1663636537), [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password, argument)
        helperProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        helperProcess.Start()
        helperProcess.WaitForExit()
    End Sub

    ''' <summary>
    ''' Same as RunHelperProcessWithArgument, with a different argument format.
    ''' </summary>
    Private Sub RunHelperProcessWithArgumentAlternate(ByVal argument As String)
        Dim helperProcess As New Process()
        helperProcess.StartInfo.FileName = StringLookup.a(1663632997)
        helperProcess.StartInfo.Arguments = String.Format(StringLookup.a(1663636557), [GLOBAL].gUsuario.Login, [GLOBAL].gUsuario.Password, argument)
        helperProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        helperProcess.Start()
        helperProcess.WaitForExit()
    End Sub

End Class
