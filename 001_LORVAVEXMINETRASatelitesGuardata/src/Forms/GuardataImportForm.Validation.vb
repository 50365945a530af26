' Handles the ribbon actions of the import grid, which act on the checked CFDI records
' (CLS_gMaestraInfo rows): re-validating stored XML, checking each document's status with the SAT,
' clearing the póliza mark, building groups and handing one record to a SINF session. Most
' handlers read the checked rows through TempGridCheckMarksSelection, change each row object in
' place, persist through CLS_gMaestraBAL and clear the selection at the end. The shared
' bEnableEvents flag stops a handler from starting again while one is running, which matters
' because the loops call Application.DoEvents. The grid layout is saved under a key built from the
' form, the user's initials and the selected source, and is restored from that key when the source
' changes. User permissions and general configuration decide which buttons are enabled and which
' sources the origin label lists.
#Region " Imports "

Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccess
Imports DevExpress.XtraPrinting

#End Region

Namespace Forms
Partial Public Class GuardataImportForm

#Region " Variables "
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Re-validates each checked record from the XML held in the store. Records that are already
    ''' valid are only counted. Each other record gets its result message, its valid flag and
    ''' sign-adjusted amounts, and is then saved.
    ''' </summary>
    Private Sub ValidateBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarButtonItem.ItemClick
        ' The flag is cleared before any work starts, and the Finally block always restores it.
        ' Without this, a click that DoEvents processes during the loop would start a second run
        ' over the same selection.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not (TempGridCheckMarksSelection Is Nothing) Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim CompaniaBL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                        Dim Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBL.GetCompaniaInfo()
                        ' Any record work needs a configured company. The thrown message reaches
                        ' the user through the Catch block, and the Finally block still resets the
                        ' cursor and the wait form.
                        If Compania Is Nothing OrElse Compania.Id = 0 Then Throw New Exception("No tiene una empresa configurada.")

                        Dim FacturakServiceBAL As New CLS_FacturakServiceProxy
                        FacturakServiceBAL.ActiveService = FacturakServiceBAL.FacturakServiceActive
                        Dim gMaestraBAL As New CLS_gMaestraBAL
                        SplashScreenManager1.ShowWaitForm()
                        Dim Resultados As Integer = 0


                        ' Total holds the last index, so Total + 1 is the selection count. With 5
                        ' checked rows, the first pass shows "Validando 0 de 5".
                        Dim Total As Integer = Me.TempGridCheckMarksSelection.SelectedCount - 1


                        Me.ShowInfoBarButtonItem.PerformClick()


                        ' Each index is resolved through GetSelectedRow. A row that does not cast
                        ' to CLS_gMaestraInfo is skipped silently and does not add to Resultados.
                        For Indice As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                            Dim gMaestraInfoX As CLS_gMaestraInfo = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(Indice), CLS_gMaestraInfo)

                            SplashScreenManager1.SetWaitFormCaption(String.Format("Obteniendo respuesta del servidor..."))
                            SplashScreenManager1.SetWaitFormDescription(String.Format("Validando {0} de {1}", Resultados, Total + 1))


                            If Not (gMaestraInfoX Is Nothing) Then

                                Dim gMaestraBAL2 As New CLS_gMaestraBAL
                                ' The XML is read from the store by ID on every pass, so the check
                                ' works on the saved document and not on whatever the grid row
                                ' held.
                                gMaestraInfoX.XML = gMaestraBAL2.GetXML(gMaestraInfoX.ID)
                                ' A record that is already valid is counted and left unsaved, so
                                ' running the action again only touches the records that still
                                ' need work.
                                If gMaestraInfoX.IsValid Then
                                    Application.DoEvents()
                                    Resultados = Resultados + 1
                                    Continue For
                                End If
                                Dim dtResultOutput As New DataTable
                                Dim dr As DataRow = dtResultOutput.NewRow
                                dr("CFDXMLstring") = gMaestraInfoX.XML
                                ' The file name joins Serie and Folio with no separator. For
                                ' example, Serie "A" and Folio 123 give "A123.xml".
                                dr("FileName") = String.Format("{0}{1}.xml", gMaestraInfoX.Serie, gMaestraInfoX.Folio)

                                dtResultOutput.Rows.Add(dr)
                                ' The result message and the valid flag are read back from the
                                ' first row of the result table and copied onto the record before
                                ' it is saved.
                                gMaestraInfoX.Informacion = dtResultOutput.Rows(0)("ResultMessage").ToString.Trim
                                gMaestraInfoX.IsValid = CType(dtResultOutput.Rows(0)("IsValid"), Boolean)
                                ' These three lines set the signs of the amounts: Total and Iva
                                ' become non-negative and Subtotal becomes non-positive. For
                                ' example, Total -150 becomes 150, Subtotal 100 becomes -100 and
                                ' Iva -16 becomes 16. The same rule is applied again in
                                ' ValidarVsSATBarButtonItem_ItemClick.
                                gMaestraInfoX.Total = IIf(gMaestraInfoX.Total < 0, gMaestraInfoX.Total * -1, gMaestraInfoX.Total)
                                gMaestraInfoX.Subtotal = IIf(gMaestraInfoX.Subtotal > 0, gMaestraInfoX.Subtotal * -1, gMaestraInfoX.Subtotal)
                                gMaestraInfoX.Iva = IIf(gMaestraInfoX.Iva < 0, gMaestraInfoX.Iva * -1, gMaestraInfoX.Iva)

                                gMaestraBAL.Save(gMaestraInfoX, Nothing, Nothing)
                                Application.DoEvents()
                                Resultados = Resultados + 1

                            End If

                        Next

                        TempGridCheckMarksSelection.ClearSelection()
                    End If

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message + ControlChars.NewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears the "póliza generated" mark on the checked records. The in-memory flag is set first
    ''' and the IDs are collected, then the whole list goes to the business layer in one
    ''' DesmarcarPoliza call instead of one call per record.
    ''' </summary>
    Private Sub DesmarcarPolizaBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DesmarcarPolizaBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                Me.Cursor = Cursors.WaitCursor

                If Not (TempGridCheckMarksSelection Is Nothing) Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim ProcessList As List(Of String) = New List(Of String)
                        For Indice As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                            Dim gMaestraInfoX As CLS_gMaestraInfo = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(Indice), CLS_gMaestraInfo)
                            If Not (gMaestraInfoX Is Nothing) Then
                                gMaestraInfoX.PolizaGenerada = False
                                ProcessList.Add(gMaestraInfoX.ID)
                                Application.DoEvents()
                            End If
                        Next
                        ' This call runs only after the loop has finished. If the batch call
                        ' throws, the row objects already show PolizaGenerada = False, but the
                        ' selection is not cleared.
                        m_gMaestraBAL.DesmarcarPoliza(ProcessList)
                        TempGridCheckMarksSelection.ClearSelection()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("DesmarcarPolizaBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hands exactly one checked record to a SINF session, writing its ID, issuer RFC, UUID and
    ''' total as session variables keyed by SessionId. It then closes this form. This handler does
    ''' not check bEnableEvents.
    ''' </summary>
    Private Sub SeleccionarSINFBarButtonItem_ItemClick1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SeleccionarSINFBarButtonItem.ItemClick

        Try
            If Not (TempGridCheckMarksSelection Is Nothing) AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' Only one record can be passed to a session, so selecting two or more rows stops
                ' here with a message and writes nothing.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Solo se puede seleccionar un XML, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If SessionId > 0 Then

                    Dim m_gMaestraInfo As CLS_gMaestraInfo = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), CLS_gMaestraInfo)

                    If Not (m_gMaestraInfo Is Nothing) Then

                        ' The session variables are stored through the SINF connection string.
                        ' Values are written as strings, so ID and Total are converted with CStr.
                        Dim sessVars = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_SESS_VARS(CStr(SessionId))
                        sessVars.ConnectionString = stringConexionSINF
                        sessVars.putVar("ID_FIELD", CStr(m_gMaestraInfo.ID))
                        sessVars.putVar("RFCEmisor_FIELD", m_gMaestraInfo.RFCEmisor)
                        sessVars.putVar("UUID_FIELD", m_gMaestraInfo.uuid)
                        sessVars.putVar("TOTAL_FIELD", CStr(m_gMaestraInfo.Total))


                        ' Closing the form completes the handoff. If the selected row is not a
                        ' CLS_gMaestraInfo, nothing is written and the form stays open.
                        Me.Close()
                    End If
                Else
                    MessageBox.Show("SessionId es igual a 0, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                MessageBox.Show("No ha seleccionado ningún XML, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message + ControlChars.NewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Collects the checked rows and opens GroupCreationForm modally with the period chosen on this
    ''' form. The selection is cleared only after that dialog closes.
    ''' </summary>
    Private Sub CrearGruposBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles CrearGruposBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                If Not (TempGridCheckMarksSelection Is Nothing) AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim Selected As List(Of CLS_gMaestraInfo) = New List(Of CLS_gMaestraInfo)
                    For Indice As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                        Selected.Add(Me.TempGridCheckMarksSelection.GetSelectedRow(Indice))
                    Next

                    'RESULTADOS
                    If Selected.Count > 0 Then
                        Using f As New GroupCreationForm()
                            f.gMaestraList = Selected
                            ' The month combo is zero-based, as LoadActualDate sets it to
                            ' Now.Month - 1, so adding 1 gives the month number; for example,
                            ' index 2 gives month 3.
                            f.MesProceso = Me.MonthComboBoxEdit.SelectedIndex + 1
                            f.AnioProceso = Me.AnioSpinEdit.EditValue
                            f.ShowDialog()
                        End Using
                        TempGridCheckMarksSelection.ClearSelection()
                    End If
                Else
                    MessageBox.Show("Debe seleccionar al menos un Comprobante para hacer el Grupo.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message + ControlChars.NewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub GruposBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GruposBarButtonItem.ItemClick
        Using f As New VoucherGroupsForm()
            f.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Sets the period selectors to the current year and month. The month index is zero-based, so
    ''' March maps to index 2.
    ''' </summary>
    Private Sub LoadActualDate()
        Me.AnioSpinEdit.EditValue = Now.Year
        Me.MonthComboBoxEdit.SelectedIndex = Now.Month - 1
    End Sub

    ''' <summary>
    ''' Reloads the form by calling its load handler directly. The chosen year and month are
    ''' captured first and put back afterwards, so the search that follows runs for the period the
    ''' user had chosen and not the one the load sets.
    ''' </summary>
    Private Sub ReloadData()
        bEnableEvents = True
        Dim Mes As String = Me.MonthComboBoxEdit.SelectedItem
        Dim Anio As Integer = Me.AnioSpinEdit.EditValue
        xSYSALIX100011_Load(Me, New EventArgs)
        Me.AnioSpinEdit.EditValue = Anio
        Me.MonthComboBoxEdit.SelectedItem = Mes
        Me.SearchSimpleButton.PerformClick()
        bEnableEvents = False
    End Sub

    ''' <summary>
    ''' Sets up the grid for the chosen source. "Clientes" shows the receptor RFC and name columns
    ''' and hides the issuer ones. "Proveedores" does the opposite. "Recibos de Nómina" only
    ''' restores the saved layout. Any other value leaves OrigenSeleccionado unchanged and only
    ''' refits the columns.
    ''' </summary>
    Private Sub VerifyGridLayout(ByVal Origen As String)
        Dim xre As New WinForms.Common.Classes.CLS_xtraGridControl

        If String.Equals(Origen, "Recibos de Nómina".Trim) Then
            ' OrigenSeleccionado is updated before the restore, so ImportGrid1View_Layout saves
            ' later layout changes under this source's key.
            OrigenSeleccionado = "Recibos de Nómina".Trim
            xre.RestoreDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View)
        ElseIf String.Equals(Origen, "Clientes".Trim) Then
            OrigenSeleccionado = "Clientes".Trim
            xre.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View)
            RFCEmisorGridColumn.Visible = False
            RazonSocialEmisorGridColumn.Visible = False
            RFCReceptorGridColumn.Visible = True
            RazonSocialReceptorGridColumn.Visible = True
        ElseIf String.Equals(Origen, "Proveedores".Trim) Then
            OrigenSeleccionado = "Proveedores".Trim
            xre.RestoreDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View)
            RFCEmisorGridColumn.Visible = True
            RazonSocialEmisorGridColumn.Visible = True
            RFCReceptorGridColumn.Visible = False
            RazonSocialReceptorGridColumn.Visible = False
        End If
        ' Column widths are refitted after every branch, including after a layout restore, so
        ' columns whose visibility just changed are sized to their content.
        Me.ImportGrid1View.BestFitColumns()
    End Sub

    ''' <summary>
    ''' Builds the layout key from the form name, the user's initials and the source with its spaces
    ''' removed. For example, "Recibos de Nómina" becomes "RecibosdeNómina", so each user keeps a
    ''' separate layout per source.
    ''' </summary>
    Private Function GetNameLayout(ByVal Origen As String) As String
        Return String.Format("{0}{1}{2}", Me.Name, PROCNASA.GLOBAL.gUsuario.Iniciales, Origen.Replace(" ", ""))
    End Function

    ''' <summary>
    ''' Builds an XML file path under a Temp folder of the startup path, from "v", the form name,
    ''' the user's initials and the source without spaces. The "\\" in a VB string is two literal
    ''' backslashes.
    ''' </summary>
    Private Function GetPathFileLayout(ByVal Origen As String) As String
        Return String.Format("{0}{1}v{2}{3}{4}.xml", Application.StartupPath, "\\Temp\\", Me.Name, PROCNASA.GLOBAL.gUsuario.Iniciales, Origen.Replace(" ", ""))
    End Function

    ''' <summary>
    ''' Asks the SAT for the status of each checked document and updates its cancelled flag and
    ''' information text. A summary of the counts is shown at the end, and the Finally block
    ''' refreshes the grid through a search.
    ''' </summary>
    Private Sub ValidarVsSATBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidarVsSATBarButtonItem.ItemClick

        ' Validados counts documents the SAT reports as cancelled. Cancelados counts records
        ' already marked cancelled in the system before the query. NEncontrados counts answers
        ' that are neither "VIGENTE" nor "CANCELADO".
        Dim Validados As Integer = 0
        Dim Cancelados As Integer = 0
        Dim NEncontrados As Integer = 0

        SplashScreenManager1.ShowWaitForm()

        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then

                MessageBox.Show("No se ha seleccionado ninguna Factura para Validar En SAT.")

            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    For Indice As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                        SplashScreenManager1.SetWaitFormDescription(String.Format("Validando {0} de {1}", Indice + 1, Me.TempGridCheckMarksSelection.SelectedCount.ToString))
                        System.Windows.Forms.Application.DoEvents()
                        Dim ComprobanteBAL As New CLS_ComprobanteBAL
                        Dim gMaestraBAL As New CLS_gMaestraBAL
                        Dim gMaestraInfoX As CLS_gMaestraInfo = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(Indice), CLS_gMaestraInfo)

                        If Not (gMaestraInfoX Is Nothing) Then
                            ' This count is taken from the stored flag before the SAT answer can
                            ' change it. A record can therefore add to both Cancelados and
                            ' Validados.
                            If gMaestraInfoX.Cancelado = True Then
                                Cancelados = Cancelados + 1
                            End If

                            Dim EsValido As Boolean = True
                            Dim Confirmado As Boolean = False
                            Dim docXML As New Xml.XmlDocument
                            Dim ds As New DataSet
                            docXML.LoadXml(gMaestraBAL.GetXML(gMaestraInfoX.ID))

                            Dim ComprobanteOX As New CLS_ComprobanteInfo
                            ComprobanteOX.CFDXML = gMaestraBAL.GetXML(gMaestraInfoX.ID)

                            Dim IoXMLBAL As New CLS_IoXMLBAL
                            ' The addenda node is removed before the XML is loaded into a DataSet,
                            ' so the first table is expected to hold the comprobante's own
                            ' attributes, including "total".
                            IoXMLBAL.RemoveAddendaNode(ComprobanteOX)

                            Dim xSR As New System.IO.StringReader(ComprobanteOX.CFDXML)

                            ds.ReadXml(xSR)
                            Dim dt As New DataTable
                            dt = ds.Tables(0)

                            ' The amount sent to the SAT is the "total" taken from the XML, not
                            ' the Total field of the record, which may have had its sign changed.
                            Dim MontoT As Decimal = (dt.Rows(0).Item("total").ToString)

                            Dim Estatus As String = ComprobanteBAL.EstatusAnteSAT(gMaestraInfoX.RFCEmisor, gMaestraInfoX.RFCReceptor, MontoT, gMaestraInfoX.uuid)

                            'REVISA    estatus='Cancelado' para marcar Cancelado
                            If Estatus = "VIGENTE" Or Estatus = "CANCELADO" Then
                                Confirmado = True

                                If Estatus = "VIGENTE" Then
                                    EsValido = True
                                End If
                                If Estatus = "CANCELADO" Then
                                    EsValido = False
                                End If
                            End If

                            ' Both confirmed outcomes set IsValid to True. Only Cancelado and the
                            ' information text tell a cancelled document apart from a valid one.
                            If Confirmado = True Then

                                If EsValido = False Then
                                    Validados = Validados + 1
                                    gMaestraInfoX.Cancelado = True
                                    gMaestraInfoX.Informacion = "Cancelado"
                                    gMaestraInfoX.IsValid = True
                                Else
                                    gMaestraInfoX.Cancelado = False
                                    gMaestraInfoX.Informacion = "Documento Válido."
                                    gMaestraInfoX.IsValid = True

                                End If
                                Dim ActualizoFechaCambio As Integer = 0
                                gMaestraInfoX.Total = IIf(gMaestraInfoX.Total < 0, gMaestraInfoX.Total * -1, gMaestraInfoX.Total)
                                gMaestraInfoX.Subtotal = IIf(gMaestraInfoX.Subtotal > 0, gMaestraInfoX.Subtotal * -1, gMaestraInfoX.Subtotal)
                                gMaestraInfoX.Iva = IIf(gMaestraInfoX.Iva < 0, gMaestraInfoX.Iva * -1, gMaestraInfoX.Iva)
                                ' The non-zero result is taken here as a successful update and
                                ' only changes the wait-form text. A zero result is not reported.
                                ActualizoFechaCambio = gMaestraBAL.ActualizarFechaCambioEstatus(gMaestraInfoX)
                                If ActualizoFechaCambio <> 0 Then
                                    SplashScreenManager1.SetWaitFormDescription(String.Format("Guardando Estatus de Factura {0} de {1}", Indice + 1, Me.TempGridCheckMarksSelection.SelectedCount.ToString))
                                End If

                            Else
                                NEncontrados = NEncontrados + 1
                            End If

                        Else
                            SplashScreenManager1.SetWaitFormDescription(String.Format("No se encontró Factura {0} de {1}", Indice + 1, Me.TempGridCheckMarksSelection.SelectedCount.ToString))
                        End If
                    Next
                    Dim sMensaje As String
                    sMensaje = "El proceso de validación ha finalizado, se encontraron: " & vbNewLine
                    sMensaje = sMensaje & Validados.ToString & " comprobantes cancelados en SAT." & vbNewLine
                    sMensaje = sMensaje & Cancelados.ToString & " comprobantes cancelados en el Sistema." & vbNewLine
                    sMensaje = sMensaje & NEncontrados.ToString & " comprobantes NO encontrados en el SAT." & vbNewLine

                    sMensaje = sMensaje & "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " & vbNewLine
                    sMensaje = sMensaje & Validados.ToString & " comprobantes cancelados en SAT." & vbNewLine
                    sMensaje = sMensaje & Validados.ToString & " comprobantes cancelados en el Sistema."
                    SplashScreenManager1.SetWaitFormDescription("Validación Finalizada")
                    MessageBox.Show(sMensaje, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' The selection is cleared and the search is run again even when an error occurred, so
            ' the grid reloads from the database after every run.
            TempGridCheckMarksSelection.ClearSelection()
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
            Me.SearchBarButtonItem.PerformClick()


        End Try

    End Sub

    ''' <summary>
    ''' Reads the user's Guardata permissions as an indexed list. Index 0 enables Cancelar, index 1
    ''' enables the SAT check, and indexes 2 to 4 add a quoted source name to the origin label. The
    ''' list is expected to have at least five entries.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionBL As New CLS_PermissionBAL()
            Me.GuardataPermissions = PermissionBL.GetUserPermissionsOverGuardata()
            If Not (Me.GuardataPermissions Is Nothing) Then
                Me.CancelarBarButtonItem.Enabled = Me.GuardataPermissions(0)
                Me.ValidarVsSATBarButtonItem.Enabled = Me.GuardataPermissions(1)
                If Me.GuardataPermissions(2) = True Then
                    ' Names are appended with a leading comma only when the label already has
                    ' text. With permissions 2 and 4 on an empty label, the result is
                    ' "'Clientes','Recibos de Nómina'".
                    Me.OrigenLabelControl.Text &= If(Me.OrigenLabelControl.Text <> String.Empty, ",'Clientes'", "'Clientes'")
                End If
                If Me.GuardataPermissions(3) = True Then
                    Me.OrigenLabelControl.Text &= If(Me.OrigenLabelControl.Text <> String.Empty, ",'Proveedores'", "'Proveedores'")
                End If
                If Me.GuardataPermissions(4) = True Then
                    Me.OrigenLabelControl.Text &= If(Me.OrigenLabelControl.Text <> String.Empty, ",'Recibos de Nómina'", "'Recibos de Nómina'")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Disables the five view and download buttons when the general configuration has a non-zero
    ''' ImportSource. If the configuration is missing or ImportSource is zero, the buttons keep
    ''' their current state.
    ''' </summary>
    Private Sub ActDesButtons()
        Dim xConfig = New CLS_GeneralConfigBAL
        Dim oConfig As CLS_GeneralConfigInfo = xConfig.GetGeneralConfig()
        If IsNothing(oConfig) = False Then
            If IsDBNull(oConfig.ImportSource) = False And oConfig.ImportSource <> 0 Then

                Me.VerXMLBarButtonItem.Enabled = False
                Me.DownloadPDFBarButtonItem.Enabled = False
                Me.DownloadXMLBarButtonItem.Enabled = False
                Me.VerPdfBarButtonItem.Enabled = False
                Me.VerPrintFormatBarButtonItem.Enabled = False

            End If
        End If
    End Sub

    Private Sub ExportarZalbenobarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportarZalbenobarButtonItem.ItemClick

    End Sub

    ''' <summary>
    ''' Looks up a project by ID through the license service and returns its system connection
    ''' string. It returns an empty string when the project is not found, or when any step throws,
    ''' after showing the error.
    ''' </summary>
    Private Function BuscaConexionZalbeno(ByVal IDproy As Integer) As String
        Try

            Dim ProyectoBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim LicenciaServiceProxyX As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            LicenciaServiceProxyX.LicenseServiceActive()
            Dim xProyectoInfo As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            xProyectoInfo = LicenciaServiceProxyX.GetProject(IDproy)
            If Not xProyectoInfo Is Nothing Then
                Dim oConfig As New PROCNASA.BusinessLayer.CLS_Config99
                oConfig = ProyectoBAL.GetConnectionStringsObject(xProyectoInfo)
                Return oConfig.SystemConnectionString
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("BuscaConexionZalbeno: {0}", ex.Message))
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Follows the same lookup as BuscaConexionZalbeno but returns the DbSystem value of the
    ''' project's connection settings, with the same empty-string result on a missing project or an
    ''' error.
    ''' </summary>
    Private Function BuscaBaseDatosZalbeno(ByVal IDproy As Integer) As String
        Try

            Dim ProyectoBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim LicenciaServiceProxyX As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            LicenciaServiceProxyX.LicenseServiceActive()
            Dim xProyectoInfo As New CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            xProyectoInfo = LicenciaServiceProxyX.GetProject(IDproy)
            If Not xProyectoInfo Is Nothing Then
                Dim oConfig As New PROCNASA.BusinessLayer.CLS_Config99
                oConfig = ProyectoBAL.GetConnectionStringsObject(xProyectoInfo)
                Return oConfig.DbSystem
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("BuscaBaseDatosZalbeno: {0}", ex.Message))
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Creates a new business object on each call and passes the connection string straight
    ''' through. No exception is caught here.
    ''' </summary>
    Private Function VerificaConexionZalbeno(ByVal StringConexionZalbeno As String) As Boolean
        Dim ExportaBal As New CLS_ExportarZalbeno_BAL
        Return ExportaBal.VerificaConexionZalbeno(StringConexionZalbeno)
    End Function
    Private Function CompruebaBaseVaciaZalbeno(ByVal StringConexionZalbeno As String) As Boolean
        Dim ExportaBal As New CLS_ExportarZalbeno_BAL
        Return ExportaBal.CompruebaBaseVaciaZalbeno(StringConexionZalbeno)
    End Function

    Private Sub TrabajadoresZalbenobarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles TrabajadoresZalbenobarButtonItem.ItemClick

    End Sub
#Region "UI"

    ''' <summary>
    ''' Saves the grid layout on every Layout event under the key for the current
    ''' OrigenSeleccionado. These are the layouts that VerifyGridLayout restores when the user
    ''' returns to that source.
    ''' </summary>
    Private Sub ImportGrid1View_Layout(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportGrid1View.Layout
        Try
            Dim xre As New WinForms.Common.Classes.CLS_xtraGridControl
            xre.SaveDevexpressLayout(GetNameLayout(OrigenSeleccionado), Me.ImportGrid1View)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

#End Region

End Class
End Namespace
