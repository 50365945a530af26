' Builds and maintains the cancellation data shown by the invoice cancellation form across one or
' more configured projects. LoadCancelationConfig fills CancelConfig. GetCancelationTable then
' walks that list project by project, calling TryLoadProject to repoint the global connection
' settings before any business object is created, so each query reads from that project. Results
' from all projects are merged into one master table, which is linked to a detail table through a
' DataRelation. ProcessCancelationsByStatus completes pending-response cancellations with invoice
' data from the book that matches the requested version and saves them back, while the remaining
' helpers export the grid or resolve a project from an issuer RFC.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports DevExpress.XtraGrid.Columns

Partial Public NotInheritable Class InvoiceCancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Variables"
#End Region

#Region "Procedimientos"

#Region "Exportar"
    ''' <summary>
    ''' Handles the export button. The bEnableEvents flag blocks re-entry while an export runs. The
    ''' Finally block restores both the flag and the previous cursor, even when the method leaves
    ''' early through Exit Sub because the grid has no data.
    ''' </summary>
    Private Sub ExportGridToExcel(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents = False Then Exit Sub
        bEnableEvents = False
        Dim CursorPrevious = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Try
            If Me.GridControl1 Is Nothing OrElse Me.GridControl1.DataSource Is Nothing Then Exit Sub
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(Me.GridControl1)
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió un error al exportar a Excel. Error: {0}", ex.Message),
            "CancelaNET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = CursorPrevious
            bEnableEvents = True
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns the master cancellations table, whose DataSet also holds the detail table and their
    ''' relation, so a bound grid can expand each cancellation into its attempts. When _columnGroups
    ''' has entries, only projects whose RFC maps to a non-empty group are queried with that group.
    ''' Otherwise every project returns its pending cancellations, filtered by _cancellationType and
    ''' sorted according to compnaySortedByRFC. Any failure is rethrown as a new Exception that
    ''' carries only the original message.
    ''' </summary>
    Public Function GetCancelationTable(ByVal compnaySortedByRFC As Boolean) As DataTable
        Try

            Dim DsResult As New DataSet
            Dim CancelacionesResult As New DataTable
            Dim CancelacionesRelation As New DataTable

            ' Projects are visited in their CancelConfig order, and once the loop ends the global
            ' configuration stays on the last project that loaded successfully.
            For Each proj In CancelConfig.ProjectsConfig

                ' Order matters: the global connection settings are switched to this project
                ' before its business objects are created and queried. A failed switch to a
                ' project other than the one already loaded skips that project.
                If Not TryLoadProject(proj.ProjectId) AndAlso proj.ProjectId <> LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode Then Continue For

                Dim ObjBusFacCancel As New CLS_FacturasCancelacion_BAL

                Dim ResultangTbl As DataTable = Nothing

                ' With column groups present, a project whose RFC has no key, a Nothing value or
                ' an empty group leaves ResultangTbl as Nothing. That project is then skipped
                ' entirely and contributes neither rows nor details.
                If _columnGroups Is Nothing OrElse _columnGroups.Count <= 0 Then
                    ResultangTbl = ObjBusFacCancel.GetCancelacionesPendientes(_cancellationType, compnaySortedByRFC)
                Else

                    If _columnGroups.ContainsKey(proj.RFC) _
                        AndAlso _columnGroups(proj.RFC) IsNot Nothing _
                        AndAlso _columnGroups(proj.RFC).Count > 0 Then

                        ResultangTbl = ObjBusFacCancel.GetCancelaciones(_columnGroups(proj.RFC))
                    End If
                End If

                If ResultangTbl IsNot Nothing Then

                    ' The three display columns are added only when the query did not already
                    ' return them, so tables from different projects reach Merge with the same
                    ' extra columns.
                    If Not ResultangTbl.Columns.Contains(COL_ESTATUS) Then ResultangTbl.Columns.Add(COL_ESTATUS, GetType(String))
                    If Not ResultangTbl.Columns.Contains(COL_ESTATUS_EBOOK) Then ResultangTbl.Columns.Add(COL_ESTATUS_EBOOK, GetType(String))
                    If Not ResultangTbl.Columns.Contains(COL_VERIFICADO) Then ResultangTbl.Columns.Add(COL_VERIFICADO, GetType(Boolean))

                    ' Collects each distinct, non-null attempt id from this project's rows, and
                    ' the list feeds the detail query below.
                    Dim lstAttempsID As New List(Of Integer)

                    ' The production flag is read after the project switch, so each project's rows
                    ' are marked with that project's own setting.
                    Dim FacConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

                    ' Outside production, the SAT status column is shown and made the first
                    ' grouping level of the grid. This acts on the UI grid while the data is still
                    ' being built, and once set it stays set for later projects.
                    If Not FacConfig.CFDIEnProduccion Then
                        Me.GridView1.Columns(LORVAVEX.MINETRA.CoreFoundation.eBook.Reports.COL_ESTATUS_SAT).Visible = True
                        Me.GridView1.Columns(LORVAVEX.MINETRA.CoreFoundation.eBook.Reports.COL_ESTATUS_SAT).Group()
                        Me.GridView1.Columns(LORVAVEX.MINETRA.CoreFoundation.eBook.Reports.COL_ESTATUS_SAT).GroupIndex = 0
                    End If

                    For Each row As DataRow In ResultangTbl.Rows

                        If Not IsDBNull(row(COL_ID_CANCEL_ATTEMP)) AndAlso
                            Not lstAttempsID.Contains(row(COL_ID_CANCEL_ATTEMP)) Then
                            lstAttempsID.Add(row(COL_ID_CANCEL_ATTEMP))
                        End If

                        ' The numeric cancellation status in each row is cast to the enum and
                        ' turned into display text. A DBNull there would make the cast throw and
                        ' abort the whole load through the Catch below.
                        Dim _EstatusCancelacion As String = CLS_CancelacionCFDI.GetEstatusCancelacion(CType(row(COL_ESTATUS_CANCELACION), LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo.eEstatusCancelacion))

                        row(COL_ESTATUS) = _EstatusCancelacion
                        ' Only rows with a blank UUID get the not-applicable marker. Other rows
                        ' keep the value the column already had, which is DBNull when the column
                        ' was added above.
                        If String.IsNullOrWhiteSpace(row(COL_UUID).ToString) Then row(COL_ESTATUS_EBOOK) = strNA
                        ' The verified flag mirrors the production setting, so every row of a
                        ' non-production project shows as unverified.
                        row(COL_VERIFICADO) = FacConfig.CFDIEnProduccion
                    Next

                    ' The first Merge into the empty table adopts that project's schema. Later
                    ' merges append rows and add any columns a later table has that earlier ones
                    ' lacked.
                    CancelacionesResult.Merge(ResultangTbl)

                    ' Details are fetched for this project's attempt ids while its connection is
                    ' still active; an empty id list is passed through as well.
                    Dim CancelacionesDetailsTbl As DataTable = ObjBusFacCancel.GetCancelacionesDetails(lstAttempsID)

                    If CancelacionesDetailsTbl IsNot Nothing Then
                        CancelacionesRelation.Merge(CancelacionesDetailsTbl)
                    End If

                End If
            Next

            CancelacionesResult.TableName = "Cancelaciones"
            CancelacionesRelation.TableName = "RelCancelaciones"

            DsResult.Tables.Add(CancelacionesResult)
            DsResult.Tables.Add(CancelacionesRelation)

            ' The relation is created only when both key columns exist. This is not the case when
            ' no project returned rows, because the unmerged tables then have no columns.
            ' createConstraints is False, so detail rows whose parent is missing do not break the
            ' DataSet.
            If CancelacionesResult.Columns.Contains("ID") AndAlso CancelacionesRelation.Columns.Contains("fkIdParent") Then
                Dim relationGenCert As New DataRelation("Relation", CancelacionesResult.Columns("ID"), CancelacionesRelation.Columns("fkIdParent"), False)
                DsResult.Relations.Add(relationGenCert)
            End If

            Return DsResult.Tables("Cancelaciones")

        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrió un error al obtener las facturas a cancelar. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds a default configuration with a single entry for the local company RFC and the current
    ''' project, then takes whatever LoadOrSaveFromFile returns for CancelaNET.xml under
    ''' _configFilePath as the new CancelConfig.
    ''' </summary>
    Public Sub LoadCancelationConfig()

        Dim gCompanyInfo As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo

        If gCompanyInfo Is Nothing Then Throw New Exception("No se ha logrado obtener la compañía local validar la conexión.")

        CancelConfig = New CLS_CancelacionConfig_Info

        CancelConfig.ProjectsConfig = New List(Of CancelacionConfigProjectsConfig)

        CancelConfig.ProjectsConfig.Add(New CancelacionConfigProjectsConfig() With {.RFC = gCompanyInfo.Rfc, .ProjectId = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode})

        CancelConfig = CancelConfig.LoadOrSaveFromFile(String.Format("{0}\CancelaNET.xml", _configFilePath))

        ' A configuration with zero or one project is always reset to the local company and
        ' current project, so a single-entry file cannot point the form at another RFC or project
        ' id.
        If CancelConfig.ProjectsConfig.Count <= 1 Then
            CancelConfig.ProjectsConfig.Clear()
            CancelConfig.ProjectsConfig.Add(New CancelacionConfigProjectsConfig() With {.RFC = gCompanyInfo.Rfc, .ProjectId = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode})
        End If

        ' With more than one project, GeneralConfig.Attemps is forced to 0 regardless of the value
        ' read from the file.
        If CancelConfig.ProjectsConfig.Count > 1 Then CancelConfig.GeneralConfig.Attemps = 0
    End Sub

    ''' <summary>
    ''' Repoints the global configuration at projectId and returns True only when a project with a
    ''' positive Id is found. The local system lookup is tried first and the license service second.
    ''' Ids of 0 or less, a failed lookup, or any exception all return False, since every exception
    ''' is swallowed here.
    ''' </summary>
    Public Function TryLoadProject(ByVal projectId As Integer) As Boolean
        Try
            If projectId <= 0 Then Return False
            Dim LicServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            ' The result of this call is not used; execution continues to the lookups either way.
            LicServiceProxy.LicenseServiceActive()
            Dim ProjectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(projectId)
            If ProjectInfo Is Nothing Then ProjectInfo = LicServiceProxy.GetProject(projectId)
            If ProjectInfo IsNot Nothing AndAlso ProjectInfo.Id > 0 Then
                With LORVAVEX.EVRERA.GLOBAL.CONFIG
                    .ProjectName = ProjectInfo.ConfigurationName
                    .LicenseSerial = ProjectInfo.LicenseSerial
                    .LicenseObjectId = ProjectInfo.LicenseObjectId
                    ' Setting ProjectCode is what lets GetCancelationTable later tell whether a
                    ' project that failed to load is the one already active.
                    .ProjectCode = ProjectInfo.Id
                    ' Three connection strings are built from the project's server, user, password
                    ' and database fields and then copied into the CONN_STRING_* settings. SIST
                    ' takes the Estuder string, PASS takes the password string and BOOK takes the
                    ' eBook string.
                    .SystemConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                    .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.EstuderServer, ProjectInfo.EstuderUser, ProjectInfo.EstuderPassword, ProjectInfo.EstuderDatabase)
                    .PassConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.PasswordServer, ProjectInfo.PasswordUser, ProjectInfo.PasswordPassword, ProjectInfo.PasswordDatabase)
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                    Return True
                End With
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Selects the project configured for an issuer RFC, using the first entry whose RFC matches
    ''' exactly. When an entry is found, the load result is ignored, so a failed switch leaves the
    ''' previous project active. When none is found, the error message differs only by whether more
    ''' than one project is configured.
    ''' </summary>
    Private Sub ActivateProjectByRfc(ByVal RFCEmisor As String)

        Dim Cancelacion As CancelacionConfigProjectsConfig = CancelConfig.ProjectsConfig.Find(Function(p) p.RFC = RFCEmisor)

        If Cancelacion IsNot Nothing Then
            TryLoadProject(Cancelacion.ProjectId)
        ElseIf CancelConfig.ProjectsConfig.Count > 1 Then
            Throw New Exception($"El RFC: {RFCEmisor} no se encuentra registrado en CancelaNET en más de 1 proyecto.")
        Else
            Throw New Exception($"El RFC: {RFCEmisor} no se encuentra registrado en CancelaNET.")
        End If

    End Sub

    ''' <summary>
    ''' Attaches new invoice and Guardata helper instances to the cancellation object before it is
    ''' used. Only the object's properties are changed, so the caller keeps the same instance.
    ''' </summary>
    Private Sub InitializeCfdiServices(ByRef cancel As CLS_CancelacionCFDI)
        Dim objInvoice As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Invoices
        Dim objInterface2Guardata As New LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Interface2Guardata
        cancel.InvoiceFunctions = objInvoice
        cancel.Interface2Guardata = objInterface2Guardata
    End Sub

    ''' <summary>
    ''' Returns the project id of the first entry whose RFC matches exactly. The RFC is expected to
    ''' be registered, because the Find result is dereferenced directly.
    ''' </summary>
    Private Function GetProjectIdByRfc(ByVal RFCEmisor As String) As Integer
        Dim Cancelacion As CancelacionConfigProjectsConfig = CancelConfig.ProjectsConfig.Find(Function(p) p.RFC = RFCEmisor)
        Return Cancelacion.ProjectId
    End Function

    ''' <summary>
    ''' Completes cancellations that await a response and have no issuer data yet. Each one is
    ''' looked up by UUID in the source chosen by newVersion20 and, when found, filled in and saved.
    ''' A version matching none of the three cases, or a missing book, leaves every item untouched.
    ''' </summary>
    Public Sub ProcessCancelationsByStatus(ByVal newVersion20 As String)

        Try

            Dim ObjBusFacturaCancelacion As New CLS_FacturasCancelacion_BAL

            Dim lstCancelacionesPorPesponder As List(Of CLS_FacturasCancelacion_Info) = ObjBusFacturaCancelacion.GetCancelacionesPorResponderSinEmisor

            If lstCancelacionesPorPesponder Is Nothing OrElse lstCancelacionesPorPesponder.Count <= 0 Then Exit Sub

            Dim ObjBusComprobante As New CLS_ReceivedComprobanteBAL

            Dim ObjgComprobante As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo = Nothing

            ' The Guardata project connection is used by the gMaestra business object and by two
            ' of the book checks below, and it is passed explicitly to each lookup by UUID.
            Dim ConnStringProject As String = LORVAVEX.MINETRA.Satelites.Facturak.MOD_Funciones.GetProjectConnectionString(LORVAVEX.MINETRA.Satelites.Facturak.MOD_General.gGeneralConfig.IdGuardataProject)

            Dim ObjBusGuardata As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_gMaestraBAL

            ObjBusGuardata.ConnectionString = ConnStringProject

            Dim blIsSatBook As Boolean, blIsPayBook As Boolean, blIsEmitidosBook As Boolean

            Dim ObjBusBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book

            ' This check runs before ObjBusBook.ConnectionString is assigned, so it uses the
            ' object's initial connection. The gMaestra and SAT checks, by contrast, run against
            ' the Guardata project.
            blIsEmitidosBook = ObjBusBook.ChkifBookExists(V33.EMITIDOSBOOK)

            Dim graphEntObj As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo = Nothing

            ObjBusBook.ConnectionString = ConnStringProject

            blIsPayBook = ObjBusBook.ChkifBookExists("gMaestra")

            blIsSatBook = ObjBusBook.ChkifBookExists(V33.SATBOOK)

            For Each objCancelacion As CLS_FacturasCancelacion_Info In lstCancelacionesPorPesponder

                Select Case newVersion20.ToUpper

                    Case eFacturasCoreConfig.VersionId_32

                        If blIsSatBook Then

                            graphEntObj = New LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL().
                                                GetEntityObjectByUUID(objCancelacion.UUID, ConnStringProject)

                            If graphEntObj IsNot Nothing Then

                                ' Only the first letter of the type name is stored, upper-cased;
                                ' for example, a type named Ingreso becomes I. An empty name would
                                ' make Substring throw and stop the loop through the Catch.
                                ' SAT-book records carry no comprobante or operation ids, so those
                                ' four fields are reset to 0.
                                objCancelacion.TipoComprobante = graphEntObj.TipoComprobante.ToString().Substring(0, 1).ToUpper
                                objCancelacion.FechaEmision = graphEntObj.FechaFacturacion
                                objCancelacion.RFCEmisor = graphEntObj.RFCEmisor
                                objCancelacion.RFCReceptor = graphEntObj.RFCReceptor
                                objCancelacion.FolioNumber = graphEntObj.Folio
                                objCancelacion.FolioSerie = graphEntObj.Serie
                                objCancelacion.Total = graphEntObj.Total
                                objCancelacion.ComprobanteId = 0
                                objCancelacion.ComprobanteBookId = 0
                                objCancelacion.OperacionId = 0
                                objCancelacion.OperacionBookId = 0
                                objCancelacion.EmisorRazonSocial = graphEntObj.RazonSocialEmisor
                                objCancelacion.ReceptorRazonSocial = graphEntObj.RazonSocialReceptor

                                ObjBusFacturaCancelacion.Save(objCancelacion)

                            End If

                        End If

                    Case eFacturasCoreConfig.VersionId_33

                        If blIsPayBook Then

                            ' Uses the same field mapping as the 3.2 branch, but reads from the
                            ' gMaestra book through the Guardata business object.
                            Dim sat33EntObj = ObjBusGuardata.GetEntityObjectsByUUID(objCancelacion.UUID, ConnStringProject)

                            If sat33EntObj IsNot Nothing Then

                                objCancelacion.TipoComprobante = sat33EntObj.TipoComprobante.ToString().Substring(0, 1).ToUpper
                                objCancelacion.FechaEmision = sat33EntObj.FechaFacturacion
                                objCancelacion.RFCEmisor = sat33EntObj.RFCEmisor
                                objCancelacion.RFCReceptor = sat33EntObj.RFCReceptor
                                objCancelacion.FolioNumber = sat33EntObj.Folio
                                objCancelacion.FolioSerie = sat33EntObj.Serie
                                objCancelacion.Total = sat33EntObj.Total
                                objCancelacion.ComprobanteId = 0
                                objCancelacion.ComprobanteBookId = 0
                                objCancelacion.OperacionId = 0
                                objCancelacion.OperacionBookId = 0
                                objCancelacion.EmisorRazonSocial = sat33EntObj.RazonSocialEmisor
                                objCancelacion.ReceptorRazonSocial = sat33EntObj.RazonSocialReceptor

                                ObjBusFacturaCancelacion.Save(objCancelacion)

                            End If

                        End If

                    Case eFacturasCoreConfig.VersionId_Facturas

                        If blIsEmitidosBook Then

                            ' ObjgComprobante is reused across iterations and overwritten by each
                            ' lookup.
                            ObjgComprobante = ObjBusComprobante.GetComprobante(objCancelacion.UUID)

                            If ObjgComprobante IsNot Nothing Then

                                With objCancelacion
                                    ' Here the type comes from the operation type, and the first
                                    ' letter is kept as returned without upper-casing. Unlike the
                                    ' other branches, this one copies real comprobante and
                                    ' operation ids.
                                    .TipoComprobante = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().GetCFDTypeByOperType(ObjgComprobante.OperationType).ToString().Substring(0, 1)
                                    .FechaEmision = ObjgComprobante.InvoiceDate
                                    .RFCEmisor = ObjgComprobante.EmisorRFC
                                    .RFCReceptor = ObjgComprobante.ReceptorRfc
                                    .FolioNumber = ObjgComprobante.FolioNumber
                                    .FolioSerie = ObjgComprobante.FolioSeries
                                    .Total = ObjgComprobante.Total
                                    .ComprobanteId = ObjgComprobante.Id
                                    .ComprobanteBookId = ObjgComprobante.ComprobanteBookId
                                    .OperacionId = ObjgComprobante.OperationId
                                    .OperacionBookId = ObjgComprobante.OperationBookId
                                    .EmisorRazonSocial = ObjgComprobante.EmisorName
                                    .ReceptorRazonSocial = ObjgComprobante.ReceptorName
                                End With

                                ObjBusFacturaCancelacion.Save(objCancelacion)

                            End If

                        End If
                End Select
            Next

        Catch ex As Exception
            ' Items saved before a failure stay saved, since the loop stops at the first exception
            ' and nothing is rolled back.
            Throw New Exception(String.Format("Ocurrió un error al complementar las cancelaciones por responder, si se vuelve a presentar el error, comuníquese a soporte. Error: {0}", ex.Message))
        End Try

    End Sub

    Private Sub HandleUnusedEvent(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Delegates to the business layer and rethrows any failure with the original message appended.
    ''' </summary>
    Private Function GetLastVerification() As String
        Try
            Return New CLS_FacturasCancelacion_BAL().GetLastVerify()
        Catch ex As Exception
            Throw New Exception("Ocurrió un error al obtener la última verificación." + ex.Message)
        End Try
    End Function

#End Region

End Class
