' Edits the program's general configuration. On load, the stored config record is read into the
' form's controls; the save button writes every control back into that same record and stores it.
' If a different date type is chosen, the user is asked to confirm, and every gMaestra record is
' converted before the config is saved. Folder pickers, a name-format dialog and three linked tax
' check boxes supply the values that are saved.
Imports DevExpress.Skins
Imports LORVAVEX.MINETRA.WinForms

Namespace Forms
Public Class GeneralSettingsForm

    ''' <summary>
    ''' Set by LoadConfiguration and reused by the save handler, so unedited properties keep their
    ''' stored values. Its TipoFecha still holds the stored value when ChangegMaestra reads it,
    ''' because the new value is written only afterwards.
    ''' </summary>
    Private generalConfigInfo As Facturak.Entity.CLS_GeneralConfigInfo

    ''' <summary>
    ''' Any exception while filling the controls is shown with its stack trace and the form stays
    ''' open with whatever was filled so far.
    ''' </summary>
    Private Sub GeneralSettingsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.FormNameBarStaticItem.Caption = Me.Name
            Me.LoadConfiguration()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        ' Acts as a re-entry guard: while a save is running, further clicks are ignored, and the
        ' Finally block re-enables them even on error or early return.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Guardando informacion")
                Dim oBAL As New Core.BusinessLayer.CLS_GeneralConfigBAL
                ' When nothing was stored at load time, a fresh record is saved instead, so the
                ' save still works on an empty store.
                If generalConfigInfo Is Nothing Then generalConfigInfo = New Facturak.Entity.CLS_GeneralConfigInfo
                Dim bIsChangeFechaType As Boolean = False
                ' Reads the stored record again instead of the cached one to decide whether the
                ' date type changed. The prompt appears only when a stored value exists and
                ' differs from the combo's selection.
                Dim _confiCFgInfo As Facturak.Entity.CLS_GeneralConfigInfo = oBAL.GetGeneralConfig()
                If _confiCFgInfo IsNot Nothing Then
                    If Not String.IsNullOrEmpty(_confiCFgInfo.TipoFecha) Then
                        If Not String.Equals(_confiCFgInfo.TipoFecha, TipoFechaComboBoxEdit.SelectedItem.ToString) Then
                            Dim confirm As String = "Se ha modificado la forma en que se almacenan los comprobantes, esto afectará la forma en que serán mostrados durante su visualización. ¿Desea continuar?"
                            If MessageBox.Show(confirm, "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                bIsChangeFechaType = True
                            Else
                                ' Declining cancels the whole save, not just the date change.
                                ' Finally still runs, so the guard flag and status message are
                                ' restored.
                                Return
                            End If
                        End If
                    End If
                End If
                ' Must run before TipoFecha is overwritten below. ChangegMaestra compares the
                ' cached value with the combo, and after the overwrite they would match and
                ' nothing would be converted. An exception here skips oBAL.Save through the Catch.
                If bIsChangeFechaType Then ChangegMaestra()
                generalConfigInfo.ImportErrorPath = ImportErrorPathButtonEdit.Text
                generalConfigInfo.ImportProcesedPath = ImportProcesedPathButtonEdit.Text
                ' Three folders share one field as comma-separated text in a fixed order: emitted,
                ' received, receipts. For example, "C:\E,C:\R,C:\P" is split back at load into
                ' indexes 0, 1 and 2.
                generalConfigInfo.ImportXmlPath = ImportXmlPathButtonEdit.Text & "," & ImportXMLRecibidasTextEdit.Text & "," & ImportXMLRecibosTextEdit.Text
                generalConfigInfo.CtaIvaXCobrar = CtaIvaXCobrarTextEdit.Text
                generalConfigInfo.CtaIvaXPagar = CtaIvaXPagarTextEdit.Text
                generalConfigInfo.TipoFecha = CStr(TipoFechaComboBoxEdit.SelectedItem)
                generalConfigInfo.MostrarImpuestos = Check_Impuestos.Checked
                generalConfigInfo.MostrarImpuestosDet = Check_ImpuestosDetalles.Checked
                generalConfigInfo.MostrarImpuestosSum = Check_ImpuestosSum.Checked
                ' Stores the position in the combo, whose items are the OriginImportSource names
                ' in the order Enum.GetNames returns them.
                generalConfigInfo.ImportSource = ImportSourceComboBoxEdit.SelectedIndex
                generalConfigInfo.AutoImportClient = ClienteCheckEdit.Checked
                generalConfigInfo.AutoImportSupplier = ProveedorCheckEdit.Checked
                generalConfigInfo.AutoImportTrabajador = TrabajadorCheckEdit.Checked
                generalConfigInfo.AutoImportProducts = ProductoCheckEdit.Checked
                generalConfigInfo.AutoImportSupplierProducts = ProdProveedorCheckEdit.Checked
                generalConfigInfo.AutoImportTrabajadorProducts = ProdTrabajadorCheckEdit.Checked
                generalConfigInfo.ImportarZalbeno = Me.chkImportarZalbeno.Checked
                generalConfigInfo.IDProyZalbeno = Me.txtIDProyZalbeno.Text.Trim
                generalConfigInfo.ExportNameFormat = ExportCustomNameButtonEdit.Text.Trim
                generalConfigInfo.ValidarEstatusSAT = ChkEValidarEstatusSAT.Checked
                ' EditValue comes from the lookup's Id column, so 0, 1 or 2 is stored. With no
                ' selection the value falls back to 0, the "Default" row.
                generalConfigInfo.LayoutToUse = CInt(If(LayoutImportLookUpEdit.EditValue IsNot Nothing, LayoutImportLookUpEdit.EditValue, 0))

                oBAL.Save(generalConfigInfo)

                MessageBox.Show("Configuración actualizada.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Walks every record from CLS_gMaestraBAL.GetEntityObjects and passes each one, with the newly
    ''' selected date type, to CambiarTipoFecha. A wait form reports progress as "n de m", for
    ''' example "3 de 40". It does nothing when the config is missing, the selection is empty, or
    ''' the type is unchanged.
    ''' </summary>
    Private Sub ChangegMaestra()
        Try
            If Me.generalConfigInfo IsNot Nothing Then
                If Not String.IsNullOrEmpty(Me.TipoFechaComboBoxEdit.SelectedItem.ToString) Then
                    ' An empty stored type is normalised to "" so the comparison below treats
                    ' Nothing and empty alike.
                    If String.IsNullOrEmpty(Me.generalConfigInfo.TipoFecha) Then Me.generalConfigInfo.TipoFecha = ""
                    If Not String.Equals(Me.generalConfigInfo.TipoFecha, Me.TipoFechaComboBoxEdit.SelectedItem.ToString) Then
                        Dim gCLsMaestrainfo As New List(Of Facturak.Entity.CLS_gMaestraInfo)
                        Dim gCls_gMaestraBAL As New Core.BusinessLayer.CLS_gMaestraBAL
                        gCLsMaestrainfo = gCls_gMaestraBAL.GetEntityObjects
                        Dim IndexCLsMaestra As Integer = 0
                        ' The wait form is opened only if it is not already showing, so a second
                        ' ShowWaitForm call is avoided.
                        If Not SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.ShowWaitForm()
                        SplashScreenManager1.SetWaitFormCaption("Espere un momento por favor...")
                        SplashScreenManager1.SetWaitFormDescription("Actualizando información de comprobantes.")

                        For Each item As Facturak.Entity.CLS_gMaestraInfo In gCLsMaestrainfo
                            IndexCLsMaestra += 1
                            SplashScreenManager1.SetWaitFormDescription(String.Format("Actualizando información de comprobantes: {0} de {1}", IndexCLsMaestra, gCLsMaestrainfo.Count))
                            gCls_gMaestraBAL.CambiarTipoFecha(item, Me.TipoFechaComboBoxEdit.SelectedItem.ToString)
                        Next

                    End If
                End If
            End If
        Finally
            ' Runs on success and on failure: the wait form is closed, and any exception continues
            ' to the caller's Catch.
            XtraProgressControl1.Visible = False
            If SplashScreenManager1.IsSplashFormVisible Then Me.SplashScreenManager1.CloseWaitForm()
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves three ButtonEdits, distinguished by sender. If GetPath returns Nothing,
    ''' the If coalescing keeps the current text.
    ''' </summary>
    Private Sub ImportErrorPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportErrorPathButtonEdit.ButtonClick, ImportXmlPathButtonEdit.ButtonClick, ImportProcesedPathButtonEdit.ButtonClick
        Dim cButton As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
        cButton.Text = If(Me.GetPath, cButton.Text)
    End Sub

    ''' <summary>
    ''' Turning the master box off clears both sub-options. Turning it on selects the summary
    ''' option, which in turn clears the detail option through its own handler.
    ''' </summary>
    Private Sub Check_Impuestos_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Impuestos.CheckedChanged
        If Not Check_Impuestos.Checked Then
            Check_ImpuestosDetalles.Checked = False
            Check_ImpuestosSum.Checked = False
        Else
            Check_ImpuestosSum.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The summary and detail boxes exclude each other: checking one unchecks the other. Unchecking
    ''' either leaves the other as it is.
    ''' </summary>
    Private Sub Check_ImpuestosSum_CheckedChanged(sender As Object, e As EventArgs) Handles Check_ImpuestosSum.CheckedChanged
        If Check_ImpuestosSum.Checked Then Check_ImpuestosDetalles.Checked = False
    End Sub

    Private Sub Check_ImpuestosDetalles_CheckedChanged(sender As Object, e As EventArgs) Handles Check_ImpuestosDetalles.CheckedChanged
        If Check_ImpuestosDetalles.Checked Then Check_ImpuestosSum.Checked = False
    End Sub

    Private Sub ImportXMLRecibidasTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibidasTextEdit.ButtonClick
        Dim cButton As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
        cButton.Text = If(Me.GetPath, cButton.Text)
    End Sub

    Private Sub ImportXMLRecibosTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibosTextEdit.ButtonClick
        Dim cButton As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
        cButton.Text = If(Me.GetPath, cButton.Text)
    End Sub

    ''' <summary>
    ''' The column collection from the dataset's HeaderTable and the current text go to
    ''' NameFormatForm. After the dialog closes, its NameFormat replaces the text whatever button
    ''' closed it.
    ''' </summary>
    Private Sub ExportCustomNameButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ExportCustomNameButtonEdit.ButtonClick
        Try
            Dim _bl As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("gMaestra", "1<0")
            Dim _aCols As DataColumnCollection = Nothing
            If _bl IsNot Nothing Then _aCols = _bl.HeaderTable.Columns

            Using _form As New NameFormatForm
                _form.ColumnsCollection = _aCols
                _form.NameFormat = Me.ExportCustomNameButtonEdit.Text
                _form.ShowDialog()
                Me.ExportCustomNameButtonEdit.Text = _form.NameFormat
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportCustomNameButtonEdit_ButtonClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' If GetGeneralConfig returns Nothing, no control is filled, and the save later creates a new
    ''' record.
    ''' </summary>
    Private Sub LoadConfiguration()
        Dim _prosenasBal As New Core.BusinessLayer.CLS_GeneralConfigBAL
        Me.generalConfigInfo = _prosenasBal.GetGeneralConfig
        If Me.generalConfigInfo IsNot Nothing Then
            'acomodado directorio a 3 configuraciones separadas por coma
            Dim _emitidasDir As String = ""
            Dim _recibidasDir As String = ""
            Dim _recibosDir As String = ""
            Try
                ' Each piece is read in its own Try, so a value with fewer than three parts, or
                ' Nothing, leaves the missing directories as "" instead of stopping the load.
                _emitidasDir = Me.generalConfigInfo.ImportXmlPath.Split(","c)(0)
            Catch ex As Exception

            End Try
            Try
                _recibidasDir = Me.generalConfigInfo.ImportXmlPath.Split(","c)(1)
            Catch ex As Exception

            End Try
            Try
                _recibosDir = Me.generalConfigInfo.ImportXmlPath.Split(","c)(2)
            Catch ex As Exception

            End Try

            Try
                ' The items are added on each call, so the combo must be filled once before
                ' SelectedIndex is set below.
                Dim _aImportType() As String = [Enum].GetNames(GetType(Facturak.Entity.CLS_GeneralConfigInfo.OriginImportSource))
                If _aImportType IsNot Nothing Then
                    If _aImportType.Length > 0 Then
                        For Each item As String In _aImportType
                            Me.ImportSourceComboBoxEdit.Properties.Items.Add(item)
                        Next

                    End If
                End If
            Catch ex As Exception

            End Try

            With Me.generalConfigInfo
                Me.ImportErrorPathButtonEdit.Text = .ImportErrorPath
                Me.ImportProcesedPathButtonEdit.Text = .ImportProcesedPath

                Me.ImportXmlPathButtonEdit.Text = _emitidasDir
                Me.ImportXMLRecibidasTextEdit.Text = _recibidasDir
                Me.ImportXMLRecibosTextEdit.Text = _recibosDir
                Me.CtaIvaXPagarTextEdit.Text = .CtaIvaXPagar
                Me.CtaIvaXCobrarTextEdit.Text = .CtaIvaXCobrar
                Me.TipoFechaComboBoxEdit.SelectedItem = .TipoFecha
                ' The order matters because each assignment fires the linked handlers. For
                ' example, stored flags True, False, True: the master selects summary, summary is
                ' then cleared, and detail is set, so only detail ends checked.
                Me.Check_Impuestos.Checked = .MostrarImpuestos
                Me.Check_ImpuestosSum.Checked = .MostrarImpuestosSum
                Me.Check_ImpuestosDetalles.Checked = .MostrarImpuestosDet
                Me.ImportSourceComboBoxEdit.SelectedIndex = IIf(Not IsDBNull(.ImportSource), .ImportSource, 0)

                Me.ClienteCheckEdit.Checked = IIf(IsDBNull(.AutoImportClient), False, .AutoImportClient)
                Me.ProveedorCheckEdit.Checked = IIf(IsDBNull(.AutoImportSupplier), False, .AutoImportSupplier)
                Me.TrabajadorCheckEdit.Checked = IIf(IsDBNull(.AutoImportTrabajador), False, .AutoImportTrabajador)
                Me.ProductoCheckEdit.Checked = IIf(IsDBNull(.AutoImportProducts), False, .AutoImportProducts)
                Me.ProdProveedorCheckEdit.Checked = IIf(IsDBNull(.AutoImportSupplierProducts), False, .AutoImportSupplierProducts)
                Me.ProdTrabajadorCheckEdit.Checked = IIf(IsDBNull(.AutoImportTrabajadorProducts), False, .AutoImportTrabajadorProducts)

                Me.chkImportarZalbeno.Checked = IIf(IsDBNull(.ImportarZalbeno), False, .ImportarZalbeno)
                Me.txtIDProyZalbeno.Text = IIf(IsDBNull(.IDProyZalbeno), "", .IDProyZalbeno)
                Me.ExportCustomNameButtonEdit.Text = IIf(IsDBNull(.ExportNameFormat), "", .ExportNameFormat)
                Me.ChkEValidarEstatusSAT.Checked = IIf(IsDBNull(.ValidarEstatusSAT), False, .ValidarEstatusSAT)
                'Layout de importación
                Dim _tblSource As New DataTable
                _tblSource.Columns.Add("Id", GetType(Integer))
                _tblSource.Columns.Add("Nombre", GetType(String))
                _tblSource.Columns.Add("Descripción", GetType(String))

                ' The Id values 0 to 2 are what LayoutToUse receives on save.
                _tblSource.Rows.Add(0, "Default", "Layout estándar, incluye los campos básicos de un CFDI")
                _tblSource.Rows.Add(1, "Layout v2", "Layout basado en el estándar, incluye los campos: Descuento, TasaIva")
                _tblSource.Rows.Add(2, "Layout Inmobiliaria Norte", "Layout basado en el estándar, incluye 10 campos de observaciones y 10 campos extranumericos")

                Me.LayoutImportLookUpEdit.Properties.DataSource = _tblSource
                Me.LayoutImportLookUpEdit.Properties.ValueMember = "Id"
                Me.LayoutImportLookUpEdit.Properties.DisplayMember = "Nombre"
                Me.LayoutImportLookUpEdit.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
                ' With three rows, the dropdown shows every layout without scrolling.
                Me.LayoutImportLookUpEdit.Properties.DropDownRows = _tblSource.Rows.Count
                Me.LayoutImportLookUpEdit.Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.AutoComplete
                ' Index 1 is the Nombre column, so typing autocompletes on the layout name.
                Me.LayoutImportLookUpEdit.Properties.AutoSearchColumnIndex = 1

            End With
            ' A stored type that matches no item, or is empty, falls back to the first date type
            ' in the combo.
            If Me.TipoFechaComboBoxEdit.SelectedItem = Nothing Then Me.TipoFechaComboBoxEdit.SelectedIndex = 0

        End If

    End Sub

    ''' <summary>
    ''' Shows the folder dialog and returns the chosen path. Any exception from the dialog is
    ''' reported in a message box and also yields Nothing.
    ''' </summary>
    Private Function GetPath() As String
        Try
            If FolderBrowserDialog1.ShowDialog() <> DialogResult.OK Then Return Nothing
            ' Cancel or an empty path returns Nothing, and the callers then keep the field's
            ' existing text.
            If Not String.IsNullOrEmpty(Me.FolderBrowserDialog1.SelectedPath) Then Return FolderBrowserDialog1.SelectedPath
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return Nothing
    End Function
End Class
End Namespace
