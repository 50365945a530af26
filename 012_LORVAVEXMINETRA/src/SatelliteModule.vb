' Looks up an electronic voucher by its UUID in up to four satellite sources, then opens a preview
' of it or returns its XML or its cancellation acknowledgement. Every lookup builds the same
' ordered list of sources: the caller's source first, then, when TryAnother is set, the others in
' enum order. The search stops at the first source that yields a result. OpenSatelliteDocument
' switches the shared global CONFIG to each source's project through LoadProjectConfig before it
' queries, and CONFIG stays on the last project loaded. GetSatelliteXml and
' GetCancelledAcknowledgement do not call LoadProjectConfig; they give each business object a
' connection string from MOD_Funciones, and the Show methods display their result in a modal XML
' viewer. RunSingleInstance, DescribeRequest and GetDescription are small helpers that stand apart
' from the search.
Imports System.Threading
Imports LORVAVEX.MINETRA.Satelites.Facturak

Friend Module SatelliteModule

    ''' <summary>
    ''' The numeric values matter outside this module: DescribeRequest writes each kind as its
    ''' integer, and when TryAnother is set the fallback sources are appended in the order declared
    ''' here.
    ''' </summary>
    Public Enum SatelliteKind
        Guardata = 0
        AuditaNet = 1
        ValidaNet = 2
        Facturak = 3
    End Enum


    ''' <summary>
    ''' Runs formToRun as the application's message loop only if no other process holds the mutex
    ''' built from the project code, the process name and the form name; otherwise it only tells the
    ''' user that the form is already open.
    ''' </summary>
    Public Sub RunSingleInstance(ByVal formToRun As Form)
        Try
            Dim CurrentProcess As Process = Process.GetCurrentProcess()
            Dim myappname As String = CurrentProcess.ProcessName
            ' For example, project code 7, process "Satelite" and form "frmMain" give the mutex
            ' name "7-Satelite-frmMain", so the same form can run once per project code.
            Dim appname As String = String.Format("{0}-{1}-{2}", LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode.ToString(), myappname, formToRun.Name)
            Dim createdNew As Boolean = True
            ' The mutex is requested with initial ownership and stays held for the whole
            ' Application.Run call, because Using disposes it only after the loop ends; a second
            ' launch in the meantime gets createdNew = False.
            Using obj As New Mutex(True, appname, createdNew)
                If createdNew Then
                    Application.Run(formToRun)
                Else
                    MessageBox.Show(String.Format("No puede cargarse más de 1 instancia del formulario {0}.{1}", formToRun.Name, formToRun.Text), "eFacturas", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using
        Catch ex As Exception
            ' Any exception from building the name, creating the mutex or running the form ends up
            ' here; it is shown to the user and not rethrown.
            MessageBox.Show(String.Format("Un error evitó iniciar el proceso. Este es el detalle: {0}", ex.Message), "eFacturas", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' Loads a project's databases, license data and connection strings into the global CONFIG and
    ''' reports whether that worked; OpenSatelliteDocument calls it once for each source it tries.
    ''' </summary>
    Public Function LoadProjectConfig(ProjectCode As Integer) As Boolean
        Dim validProject As Boolean = False
        Try
            ' A code of zero or less returns False at once and leaves CONFIG untouched.
            If ProjectCode > 0 Then

                Dim license As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                ' The license service call comes before either project lookup; its result is not
                ' checked here.
                license.LicenseServiceActive()

                Dim ProjectManager As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                ' The project is read first through GetProjectFromSys, and only when that returns
                ' Nothing is it asked of the license service.
                Dim project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectManager.GetProjectFromSys(ProjectCode)
                If project Is Nothing Then project = license.GetProject(ProjectCode)

                ' A project found with an Id of zero or less counts as not found, so CONFIG is
                ' left as it was and the function returns False.
                If Not project Is Nothing AndAlso project.Id > 0 Then

                    With LORVAVEX.EVRERA.GLOBAL.CONFIG

                        .DbSystem = project.EbookDatabase
                        .DbEstuder = project.EstuderDatabase
                        .DbPass = project.PasswordDatabase


                        .ProjectName = project.ConfigurationName
                        .LicenseSerial = project.LicenseSerial
                        .LicenseObjectId = project.LicenseObjectId

                        ' The code is taken from the loaded project, not from the argument;
                        ' OpenSatelliteDocument compares it as text against the code it asked for.
                        .ProjectCode = project.Id

                        ' Each of the three connection strings is built from its own server, user,
                        ' password and database, so the three databases may live on different
                        ' servers.
                        .SystemConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase)
                        .EstuderConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(project.EstuderServer, project.EstuderUser, project.EstuderPassword, project.EstuderDatabase)
                        .PassConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(project.PasswordServer, project.PasswordUser, project.PasswordPassword, project.PasswordDatabase)

                        ' The pairing does not follow the names: CONN_STRING_SIST takes the
                        ' Estuder string and CONN_STRING_BOOK takes SystemConnectionString, which
                        ' is built from the eBook settings.
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString

                    End With

                    validProject = True
                End If

            End If
        Catch
        End Try

        ' The empty Catch turns any exception into False. If the exception is thrown partway
        ' through the With block, the CONFIG fields already assigned keep their new values.
        Return validProject
    End Function

    ''' <summary>
    ''' Returns True once one source has opened the document, either as an eBook report or as a
    ''' voucher preview. Errors from each source are collected and shown together at the end rather
    ''' than stopping the search.
    ''' </summary>
    Public Function OpenSatelliteDocument(ByVal validPROCNASAProjects As Dictionary(Of SatelliteKind, Integer), ByVal UUID As String, ByVal Serie_Id As Integer, ByVal OriginApp As SatelliteKind, ByVal TryAnother As Boolean) As Boolean
        Try
            ' A blank UUID skips the whole search and goes straight to the outer Catch, which
            ' shows the message and returns False.
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No es un Comprobante Válido")

            Dim TryList As New List(Of SatelliteKind)
            ' For example, OriginApp = ValidaNet with TryAnother = True gives the order ValidaNet,
            ' Guardata, AuditaNet, Facturak; with TryAnother = False only ValidaNet is tried. The
            ' Contains checks keep the caller's source from being added twice.
            TryList.Add(OriginApp)

            If TryAnother = True Then
                If Not TryList.Contains(SatelliteKind.Guardata) Then
                    TryList.Add(SatelliteKind.Guardata)
                End If

                If Not TryList.Contains(SatelliteKind.AuditaNet) Then
                    TryList.Add(SatelliteKind.AuditaNet)
                End If

                If Not TryList.Contains(SatelliteKind.ValidaNet) Then
                    TryList.Add(SatelliteKind.ValidaNet)
                End If

                If Not TryList.Contains(SatelliteKind.Facturak) Then
                    TryList.Add(SatelliteKind.Facturak)
                End If
            End If

            ' Read before the loop because every LoadProjectConfig call below replaces
            ' CONFIG.ProjectCode. Satellites missing from validPROCNASAProjects, or given a code of
            ' zero or less, fall back to the code that was current on entry. CONFIG stays on the
            ' last project loaded after this method returns.
            Dim _ProjectCode As Integer = CInt(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)
            ' This becomes True only when a source actually opened the document; the Return and
            ' the closing message both depend on it.
            Dim _ContinueShowingReports As Boolean = False
            Dim _ErrorMessages As String = String.Empty

            For Each IterOrigin As SatelliteKind In TryList
                Try
                    Select Case IterOrigin
                        Case SatelliteKind.Guardata
                            ' When loading fails and CONFIG holds another project, an error is
                            ' recorded for this satellite and the search moves on, so no query
                            ' runs against the project loaded before.
                            Dim SatelliteProject As Integer = If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.Guardata) AndAlso validPROCNASAProjects(SatelliteKind.Guardata) > 0, validPROCNASAProjects(SatelliteKind.Guardata), _ProjectCode)
                            ' For example, asking for project 5 while CONFIG already holds 5 goes
                            ' on with the settings in place even if loading fails, and the query
                            ' then uses CONFIG.SystemConnectionString.
                            If Not LoadProjectConfig(SatelliteProject) AndAlso CStr(SatelliteProject) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Throw New Exception("No fue posible cargar el proyecto")
                            ' A source is queried only when GetSatelliteAlert returns Nothing for
                            ' its name; otherwise the source is passed over without recording an
                            ' error.
                            If MOD_Funciones.GetSatelliteAlert(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, "Satelital Guardata") Is Nothing Then
                                ' A Guardata record counts as found only when it has a non-blank
                                ' XML; without one, the loop moves on to the next source.
                                Dim gMaestra As Entity.CLS_gMaestraInfo = New Business.CLS_gMaestraBAL().GetEntityObjectsByUUID(UUID)
                                If Not gMaestra Is Nothing AndAlso Not String.IsNullOrWhiteSpace(gMaestra.XML) Then
                                    Dim oReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
                                    Dim eBookReport As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

                                    ' The comparison is case-sensitive and trims only the stored
                                    ' value; an Origen of Nothing throws here, and the catch below
                                    ' records it as this source's error.
                                    If String.Equals(gMaestra.Origen.Trim(), "EBOOK") Then
                                        eBookReport = oReportBAL.GetReport("Reporte Satelital Guardata eBook")
                                    Else
                                        eBookReport = oReportBAL.GetReport("Reporte Satelital Guardata(Reporte_F_GUD_eFacturas_Batches)")
                                    End If
                                    ' A missing report moves on to the next source without adding
                                    ' an error. If no source succeeds, the closing message then
                                    ' reports the missing report.
                                    If eBookReport Is Nothing Then Continue For

                                    ' The report receives a list with one item, the record's ID as
                                    ' text.
                                    Dim Ar = New ArrayList()
                                    Dim s As String = String.Empty
                                    If [String].IsNullOrEmpty(s) Then
                                        s = gMaestra.ID.ToString()
                                    Else
                                        s = [String].Format("{0},{1}", s, gMaestra.ID)
                                    End If
                                    Ar.Add(s)

                                    Dim ORePo = New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report()
                                    ORePo.PerformReport(eBookReport.Id, Ar, 0)
                                    _ContinueShowingReports = True
                                    ' Leaving the loop here is what keeps later sources from
                                    ' opening a second preview for the same UUID.
                                    Exit For

                                End If
                            End If

                        Case SatelliteKind.AuditaNet

                            ' The project is chosen as for Guardata: the dictionary entry when it
                            ' is positive, otherwise the code read on entry. Loading failures are
                            ' treated the same way.
                            Dim SatelliteProject As Integer = If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.AuditaNet) AndAlso validPROCNASAProjects(SatelliteKind.AuditaNet) > 0, validPROCNASAProjects(SatelliteKind.AuditaNet), _ProjectCode)
                            If Not LoadProjectConfig(SatelliteProject) AndAlso CStr(SatelliteProject) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Throw New Exception("No fue posible cargar el proyecto")
                            If MOD_Funciones.GetSatelliteAlert(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, "Satelital AuditaNET") Is Nothing Then
                                Dim AuditaBAL As New LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL()
                                ' The data layer object is assigned before the query, which takes
                                ' the connection string from the CONFIG just loaded.
                                AuditaBAL.gMaestraDAL = New LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL()
                                Dim gMaestra As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo = AuditaBAL.GetEntityObjectByUUID(UUID, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                                ' Unlike Guardata, AuditaNet accepts any record that is found,
                                ' even one whose XML is blank.
                                If Not gMaestra Is Nothing Then

                                    Dim oReportBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
                                    Dim eBookReport As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo

                                    If String.Equals(gMaestra.Origen.Trim(), "EBOOK") Then
                                        eBookReport = oReportBAL.GetReport("Reporte Satelital AuditaNET eBook")
                                    Else
                                        eBookReport = oReportBAL.GetReport("Reporte Satelital AuditaNET(Reporte_F_AUD_eFacturas_Batches)")
                                    End If
                                    If eBookReport Is Nothing Then Continue For

                                    Dim Ar = New ArrayList()
                                    Dim s As String = String.Empty
                                    If [String].IsNullOrEmpty(s) Then
                                        s = gMaestra.ID.ToString()
                                    Else
                                        s = [String].Format("{0},{1}", s, gMaestra.ID)
                                    End If
                                    Ar.Add(s)

                                    Dim ORePo = New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report()
                                    ORePo.PerformReport(eBookReport.Id, Ar, 0)

                                    _ContinueShowingReports = True
                                    Exit For

                                End If
                            End If

                        Case SatelliteKind.ValidaNet

                            Dim SatelliteProject As Integer = If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.ValidaNet) AndAlso validPROCNASAProjects(SatelliteKind.ValidaNet) > 0, validPROCNASAProjects(SatelliteKind.ValidaNet), _ProjectCode)
                            If Not LoadProjectConfig(SatelliteProject) AndAlso CStr(SatelliteProject) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Throw New Exception("No fue posible cargar el proyecto")
                            If MOD_Funciones.GetSatelliteAlert(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, "Satelital ValidaNET") Is Nothing Then
                                Dim ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL()
                                Dim oComprobante As CLS_ComprobanteInfo = Nothing

                                ' ValidaNet searches only the book named "eFacturas Recibidos",
                                ' and Serie_Id is ignored. When that book is missing (an Id of
                                ' zero or less), oComprobante stays Nothing and the loop moves on.
                                Dim BookId As Integer = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBookId("eFacturas Recibidos")
                                If BookId > 0 Then
                                    Dim ReceivedComprobanteBAL = New BusinessLayer.CLS_ReceivedComprobanteBAL()
                                    oComprobante = ComprobanteBAL.GetComprobante2(UUID, BookId)
                                End If

                                ' A voucher found with a blank CFDXML counts as not found for
                                ' ValidaNet.
                                If Not oComprobante Is Nothing AndAlso Not String.IsNullOrWhiteSpace(oComprobante.CFDXML) Then

                                    If Not oComprobante Is Nothing Then
                                        ' The folio series is overwritten only on the object
                                        ' handed to the preview.
                                        oComprobante.FolioSeries = "Prefactura"
                                        ' Version "3.3" always goes to the CBB preview. Any other
                                        ' version gets the PDF preview when a "#PDF" file is
                                        ' attached to the voucher's operation, and the preview
                                        ' selector when none is.
                                        If oComprobante.Version <> "3.3" Then

                                            If String.IsNullOrWhiteSpace((New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL().GetFileName(oComprobante.OperationBookId, "#Comprobante", oComprobante.OperationId, "#PDF").Trim())) Then
                                                eFacturasWinForms.CLS_FacturaPreview.ShowPreviewSelector(oComprobante, 0)
                                            Else
                                                eFacturasWinForms.CLS_FacturaPreview.ShowPreviewPDF(CType(oComprobante, CLS_ComprobanteInfo), False)
                                            End If
                                        Else
                                            eFacturasWinForms.CLS_FacturaPreview.ShowPreviewCBB(CType(oComprobante, CLS_ComprobanteInfo))
                                        End If

                                    End If

                                    _ContinueShowingReports = True
                                    Exit For

                                End If
                            End If

                        Case SatelliteKind.Facturak
                            Dim SatelliteProject As Integer = If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.Facturak) AndAlso validPROCNASAProjects(SatelliteKind.Facturak) > 0, validPROCNASAProjects(SatelliteKind.Facturak), _ProjectCode)
                            If Not LoadProjectConfig(SatelliteProject) AndAlso CStr(SatelliteProject) <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Throw New Exception("No fue posible cargar el proyecto")
                            If MOD_Funciones.GetSatelliteAlert(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, "Satelital Facturak") Is Nothing Then
                                Dim ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL()
                                Dim oComprobante As CLS_ComprobanteInfo = Nothing
                                ' A positive Serie_Id narrows the search to that series; zero or
                                ' less searches by UUID alone.
                                If Serie_Id > 0 Then
                                    oComprobante = ComprobanteBAL.GetComprobante2(UUID, Serie_Id)
                                Else
                                    oComprobante = ComprobanteBAL.GetComprobanteByUUID(UUID)
                                End If
                                ' Facturak accepts a voucher without checking its XML, then
                                ' chooses the preview by version and attachment as in ValidaNet.
                                If Not oComprobante Is Nothing Then

                                    If oComprobante.Version <> "3.3" Then

                                        If String.IsNullOrWhiteSpace((New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL().GetFileName(oComprobante.OperationBookId, "#Comprobante", oComprobante.OperationId, "#PDF").Trim())) Then
                                            eFacturasWinForms.CLS_FacturaPreview.ShowPreviewSelector(oComprobante, 0)
                                        Else
                                            eFacturasWinForms.CLS_FacturaPreview.ShowPreviewPDF(CType(oComprobante, CLS_ComprobanteInfo), False)
                                        End If
                                    Else
                                        eFacturasWinForms.CLS_FacturaPreview.ShowPreviewCBB(CType(oComprobante, CLS_ComprobanteInfo))
                                    End If
                                    _ContinueShowingReports = True
                                    Exit For

                                End If
                            End If

                    End Select
                Catch ex As Exception
                    ' Each failing source adds "Error del origen <kind>:", a line break and its
                    ' message, with no separator between one source's entry and the next; the
                    ' search then continues with the next source.
                    Console.WriteLine(String.Format("eFacturas Error al mostrar la preview del mundo {0}: {1}", IterOrigin, ex.Message))
                    _ErrorMessages += String.Format("{0} del origen {1}:" & vbCrLf & "{2}", "Error", IterOrigin, ex.Message)
                End Try
            Next

            ' Any recorded error is shown even when a later source opened the document, and in
            ' that case the function still returns True. The missing-report message appears only
            ' when nothing failed and nothing opened.
            If Not String.IsNullOrWhiteSpace(_ErrorMessages) Then
                MessageBox.Show(_ErrorMessages, "eFacturas", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf _ContinueShowingReports = False Then
                MessageBox.Show("No existe el Report asignado para Generar el Documento", "eFacturas", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Return _ContinueShowingReports
        Catch ex As Exception
            ' This Catch is reached by a blank UUID or by anything thrown outside the per-source
            ' Try.
            MessageBox.Show(String.Format("Error al abrir el comprobante: {0}", ex.Message), "eFacturas", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns the XML of the first source in the try order that yields a non-blank one. Unlike
    ''' OpenSatelliteDocument, an exception from any source is not caught: it stops the search and
    ''' reaches the caller.
    ''' </summary>
    Public Function GetSatelliteXml(validPROCNASAProjects As Dictionary(Of SatelliteKind, Integer), ByVal UUID As String, ByVal Serie_Id As Integer, ByVal OriginApp As SatelliteKind, ByVal TryAnother As Boolean) As String
        If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No es un Comprobante Válido")

        Dim TryList As New List(Of SatelliteKind)
        TryList.Add(OriginApp)

        If TryAnother = True Then
            If Not TryList.Contains(SatelliteKind.Guardata) Then
                TryList.Add(SatelliteKind.Guardata)
            End If

            If Not TryList.Contains(SatelliteKind.AuditaNet) Then
                TryList.Add(SatelliteKind.AuditaNet)
            End If

            If Not TryList.Contains(SatelliteKind.ValidaNet) Then
                TryList.Add(SatelliteKind.ValidaNet)
            End If

            If Not TryList.Contains(SatelliteKind.Facturak) Then
                TryList.Add(SatelliteKind.Facturak)
            End If
        End If

        ' A source with a dictionary entry uses that code even when it is zero or less, because no
        ' positive check is made here; a source without an entry uses the code read here.
        Dim _ProjectCode As Integer = CInt(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)
        Dim _MyXML As String = String.Empty

        For Each IterOrigin As SatelliteKind In TryList

            Select Case IterOrigin
                Case SatelliteKind.Guardata

                    ' Each source gets a connection string for its project, and CONFIG is not
                    ' switched through LoadProjectConfig.
                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.Guardata), validPROCNASAProjects(SatelliteKind.Guardata), _ProjectCode))
                    ' Continue For skips the check after the Select, but _MyXML is still blank at
                    ' that point, so the search simply goes on.
                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital Guardata") Is Nothing Then Continue For

                    Dim gMaestraBAL As New Business.CLS_gMaestraBAL()
                    gMaestraBAL.ConnectionString = ProjectCode
                    _MyXML = gMaestraBAL.GetXML(UUID)

                Case SatelliteKind.AuditaNet

                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.AuditaNet), validPROCNASAProjects(SatelliteKind.AuditaNet), _ProjectCode))
                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital AuditaNET") Is Nothing Then Continue For

                    Dim AuditaBAL As New LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL()
                    ' The connection string goes to the BAL's data layer object, not to the BAL
                    ' itself.
                    AuditaBAL.gMaestraDAL.ConnectionString = ProjectCode
                    _MyXML = AuditaBAL.GetXML(UUID)

                Case SatelliteKind.ValidaNet

                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.ValidaNet), validPROCNASAProjects(SatelliteKind.ValidaNet), _ProjectCode))
                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital ValidaNET") Is Nothing Then Continue For

                    Dim ReceivedComprobanteBAL As New BusinessLayer.CLS_ReceivedComprobanteBAL()
                    ReceivedComprobanteBAL.ConnectionString = ProjectCode
                    _MyXML = ReceivedComprobanteBAL.GetXml(UUID)

                Case SatelliteKind.Facturak
                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.Facturak), validPROCNASAProjects(SatelliteKind.Facturak), _ProjectCode))

                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital Facturak") Is Nothing Then Continue For

                    Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL()
                    ComprobanteBAL.ConnectionString = ProjectCode
                    ' Serie_Id is passed through unchanged, including zero.
                    _MyXML = ComprobanteBAL.GetXml(UUID, Serie_Id)

            End Select

            ' The first non-blank XML ends the search, so later sources are never queried.
            If Not String.IsNullOrWhiteSpace(_MyXML) Then Exit For
        Next

        ' This is raised when every source tried was skipped or returned blank XML.
        If String.IsNullOrWhiteSpace(_MyXML) Then Throw New Exception("No fue posible generar el archivo XML")

        Return _MyXML
    End Function


    ''' <summary>
    ''' Shows the found XML in a modal viewer centred on its parent and returns True. Any failure,
    ''' including a blank UUID, is rethrown with a prefix instead of being shown here.
    ''' </summary>
    Public Function ShowSatelliteXml(ByVal validPROCNASAProjects As Dictionary(Of SatelliteKind, Integer), ByVal UUID As String, ByVal Serie_Id As Integer, ByVal OriginApp As SatelliteKind, ByVal TryAnother As Boolean) As Boolean
        Try
            Dim MyXML As String = GetSatelliteXml(validPROCNASAProjects, UUID, Serie_Id, OriginApp, TryAnother)

            ' The viewer only needs the XML, so a voucher object is built with just CFDXML set.
            Dim oSeleccion As Form = New eFacturasWinForms.InvoiceXmlViewerForm(New CLS_ComprobanteInfo() With {.CFDXML = MyXML})
            oSeleccion.StartPosition = FormStartPosition.CenterParent
            oSeleccion.ShowDialog()
            oSeleccion.Dispose()

            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de ver el comprobante: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Follows the same source order, project choice, alert skipping and stop rule as
    ''' GetSatelliteXml, but asks each source for its cancellation acknowledgement. It raises the
    ''' same "No fue posible generar el archivo XML" error when every source comes back blank.
    ''' </summary>
    Public Function GetCancelledAcknowledgement(validPROCNASAProjects As Dictionary(Of SatelliteKind, Integer), ByVal UUID As String, ByVal Serie_Id As Integer, ByVal OriginApp As SatelliteKind, ByVal TryAnother As Boolean) As String
        If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No es un Comprobante Válido")

        Dim TryList As New List(Of SatelliteKind)
        TryList.Add(OriginApp)

        If TryAnother = True Then
            If Not TryList.Contains(SatelliteKind.Guardata) Then
                TryList.Add(SatelliteKind.Guardata)
            End If

            If Not TryList.Contains(SatelliteKind.AuditaNet) Then
                TryList.Add(SatelliteKind.AuditaNet)
            End If

            If Not TryList.Contains(SatelliteKind.ValidaNet) Then
                TryList.Add(SatelliteKind.ValidaNet)
            End If

            If Not TryList.Contains(SatelliteKind.Facturak) Then
                TryList.Add(SatelliteKind.Facturak)
            End If
        End If

        Dim _ProjectCode As Integer = CInt(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)
        Dim _MyXML As String = String.Empty

        For Each IterOrigin As SatelliteKind In TryList

            Select Case IterOrigin
                Case SatelliteKind.Guardata

                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.Guardata), validPROCNASAProjects(SatelliteKind.Guardata), _ProjectCode))
                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital Guardata") Is Nothing Then Continue For

                    Dim gMaestraBAL As New Business.CLS_gMaestraBAL()
                    gMaestraBAL.ConnectionString = ProjectCode
                    _MyXML = gMaestraBAL.GetAcuseCancelado(UUID)

                Case SatelliteKind.AuditaNet

                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.AuditaNet), validPROCNASAProjects(SatelliteKind.AuditaNet), _ProjectCode))
                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital AuditaNET") Is Nothing Then Continue For

                    Dim AuditaBAL As New LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL()
                    AuditaBAL.gMaestraDAL.ConnectionString = ProjectCode
                    _MyXML = AuditaBAL.GetAcuseCancelado(UUID)

                Case SatelliteKind.ValidaNet

                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.ValidaNet), validPROCNASAProjects(SatelliteKind.ValidaNet), _ProjectCode))
                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital ValidaNET") Is Nothing Then Continue For

                    Dim ReceivedComprobanteBAL As New BusinessLayer.CLS_ReceivedComprobanteBAL()
                    ReceivedComprobanteBAL.ConnectionString = ProjectCode
                    _MyXML = ReceivedComprobanteBAL.GetXmlAcuseCancelado(UUID)

                Case SatelliteKind.Facturak
                    Dim ProjectCode As String = MOD_Funciones.GetProjectConnectionString(If(validPROCNASAProjects IsNot Nothing AndAlso validPROCNASAProjects.ContainsKey(SatelliteKind.Facturak), validPROCNASAProjects(SatelliteKind.Facturak), _ProjectCode))
                    If Not MOD_Funciones.GetSatelliteAlert(ProjectCode, "Satelital Facturak") Is Nothing Then Continue For

                    Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL()
                    ComprobanteBAL.ConnectionString = ProjectCode
                    _MyXML = ComprobanteBAL.GetXmlAcuseCancelado(UUID, Serie_Id)

            End Select

            If Not String.IsNullOrWhiteSpace(_MyXML) Then Exit For
        Next

        If String.IsNullOrWhiteSpace(_MyXML) Then Throw New Exception("No fue posible generar el archivo XML")

        Return _MyXML
    End Function

    ''' <summary>
    ''' Shows the acknowledgement found by GetCancelledAcknowledgement in the same modal viewer; a
    ''' failure is rethrown with the prefix "Error al ver el xml".
    ''' </summary>
    Public Function ShowCancelledAcknowledgement(validPROCNASAProjects As Dictionary(Of SatelliteKind, Integer), ByVal UUID As String, ByVal Serie_Id As Integer, ByVal OriginApp As SatelliteKind, ByVal TryAnother As Boolean) As Boolean
        Try
            Dim MyXML As String = GetCancelledAcknowledgement(validPROCNASAProjects, UUID, Serie_Id, OriginApp, TryAnother)
            Dim oSeleccion As Form = New eFacturasWinForms.InvoiceXmlViewerForm(New CLS_ComprobanteInfo() With {.CFDXML = MyXML})
            oSeleccion.StartPosition = FormStartPosition.CenterParent
            oSeleccion.ShowDialog()
            oSeleccion.Dispose()
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("Error al ver el xml: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Joins the request's arguments into one line of five single-quoted values. For example,
    ''' {Guardata: 12, Facturak: 40}, "ABC", 0, ValidaNet, True gives '0,12' + CrLf +
    ''' '3,40','ABC','0','2','True'.
    ''' </summary>
    Public Function DescribeRequest(ByVal validPROCNASAProjects As Dictionary(Of SatelliteKind, Integer), ByVal UUID As String, ByVal Serie_Id As Integer, ByVal OriginApp As SatelliteKind, ByVal TryAnother As Boolean) As String
        Try
            Dim strValidPROCNASAProjects As String = String.Empty
            If validPROCNASAProjects IsNot Nothing Then
                ' Pairs are written in the dictionary's enumeration order; a Nothing dictionary
                ' leaves the first value empty.
                For Each validPROCNASAProject As KeyValuePair(Of SatelliteKind, Integer) In validPROCNASAProjects
                    ' The line break is added only before the second and later pairs, so there is
                    ' none at the end.
                    If Not String.IsNullOrWhiteSpace(strValidPROCNASAProjects) Then
                        strValidPROCNASAProjects += vbCrLf
                    End If

                    strValidPROCNASAProjects += String.Format("{0},{1}", CInt(validPROCNASAProject.Key), validPROCNASAProject.Value)

                Next
            End If
            ' The origin is written as its integer and TryAnother as "True" or "False".
            Return String.Format("'{0}','{1}','{2}','{3}','{4}'", strValidPROCNASAProjects, UUID, Serie_Id, CInt(OriginApp), TryAnother)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de ver el comprobante: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The columns of the cancellation requests' grid that the response window reads (the fields of
    ''' the FacturasCancelacion book), each with its column name as its description.
    ''' </summary>
    Public Enum CampoGenericoComprobantesporCancelarCampos
        <System.ComponentModel.Description(Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.FieldNames.RFCEmisor)> RFCEmisor
        <System.ComponentModel.Description(Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.FieldNames.UUID)> UUID
        <System.ComponentModel.Description(Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.FieldNames.FolioNumber)> Folio
        <System.ComponentModel.Description(Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.FieldNames.EmailEmisor)> EmailEmisor
    End Enum

    ''' <summary>The same columns of the received vouchers' requests.</summary>
    Public Enum CampoGenericoComprobantesporRecibirCampos
        <System.ComponentModel.Description(Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info.FieldNames.RFCEmisor)> RFCEmisor
    End Enum

    ''' <summary>The grid's column name of a field: its description.</summary>
    Public Function CampoGenericoComprobantesporCancelarPropiedades(ByVal Campo As CampoGenericoComprobantesporCancelarCampos, ByVal Descripcion As String) As String
        Return Descripcion
    End Function

    ''' <summary>The text of an enumeration value's Description attribute, or its name when it has none.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDescription(ByVal Value As [Enum]) As String
        ' GetField returns Nothing when the value has no single member name. For example, CType(9,
        ' SatelliteKind).ToString() gives "9", and the function returns "9".
        Dim Field As Reflection.FieldInfo = Value.GetType().GetField(Value.ToString())
        Dim Attribute As System.ComponentModel.DescriptionAttribute = If(Field Is Nothing, Nothing, CType(System.Attribute.GetCustomAttribute(Field, GetType(System.ComponentModel.DescriptionAttribute)), System.ComponentModel.DescriptionAttribute))
        Return If(Attribute Is Nothing, Value.ToString(), Attribute.Description)
    End Function

End Module
