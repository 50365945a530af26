' Opens the program's Windows Forms screens and runs confirmation-driven checks on book
' structures. Most launchers follow one rule: when a parent form is given, the new form becomes
' its MDI child and opens non-modally; otherwise it opens as a modal dialog. Some launchers first
' require HasSeries or a non-empty series list, and several set properties on the form before
' showing it. The Verify methods get a CLS_BookStructure from a business-layer class and pass it
' to CLS_Book.VerifyBookStruct. They report confirmation, refusal or failure through message
' boxes, catching the exceptions raised inside them.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
Imports DevExpress.XtraEditors
Imports LORVAVEX.EVRERA.Forms.Generic
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Addendas
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.Utilerias
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoComprobanteBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo

Partial Module FormLauncher

    Public Sub ShowReciboNet(ByVal parentForm As Form)

        ' Returns without creating any form when HasSeries is False, so the receipt screen never
        ' opens without series.
        If Not HasSeries() Then Exit Sub
        Dim frm As New xFEC550010
        ' Set before Show or ShowDialog, so the form's Load handlers already see the receipt mode.
        frm.IsReciboNET = True

        ' Setting MdiParent requires parentForm to be an MDI container, or WinForms throws
        ' ArgumentException. Show returns at once, while the Else branch blocks in ShowDialog
        ' until the user closes the form.
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Opens the same form as ShowReciboNet, preset to one operation and series.
    ''' </summary>
    Public Sub ShowOperationSeries(ByVal parentForm As Form, ByVal value As String, ByVal serie As String)

        If Not HasSeries() Then Exit Sub
        Dim frm As New xFEC550010
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            ' Both branches assign ViewOperation and ViewSeries before showing, so the values are
            ' in place before the form's Load event fires.
            frm.ViewOperation = value
            frm.ViewSeries = serie
            frm.Show()
        Else
            frm.ViewOperation = value
            frm.ViewSeries = serie
            frm.ShowDialog()
        End If

    End Sub

    Public Sub NoOp(ByVal parentForm As Form)


    End Sub

    ''' <summary>
    ''' Gated by HasSeries like the other series-dependent launchers.
    ''' </summary>
    Public Sub ShowFec560010(ByVal parentForm As Form)

        If Not HasSeries() Then Exit Sub
        IsCfdVersionAllowed()
        Dim frm As eFacturasWinForms.xFEC560010
        frm = New eFacturasWinForms.xFEC560010
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    Public Sub ShowStandardForm(ByVal parentForm As Form)

        Dim frm As New InterfaceForm
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If
    End Sub

    Public Sub ShowSecondaryForm(ByVal parentForm As Form)

        Dim frm As New SecondForm
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Asks the user to pick an invoice direction in a modal combo selector, then hands the choice
    ''' to ShowImportDirection with autoProcess False.
    ''' </summary>
    Public Sub SelectDirectionAndImport(ByVal parentForm As Form)

        Dim selector As New xFrmSimpleComboSelector
        selector.Text = ""
        selector.InstructionsLabelControl.Text = ""
        selector.LabelControl.Text = ""
        ' The items are the enum values themselves, so SelectedItem can be cast straight back to
        ' eCFDDirection below.
        selector.ComboBoxEdit.Properties.Items.Add(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
        selector.ComboBoxEdit.Properties.Items.Add(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas)
        ' Cancelling the selector, or closing it without OK, opens nothing.
        If selector.ShowDialog() = DialogResult.OK Then
            ' SelectedIndex is -1 when OK is pressed with no item chosen; that case also opens
            ' nothing.
            If selector.ComboBoxEdit.SelectedIndex >= 0 Then
                ShowImportDirection(parentForm, CType(selector.ComboBoxEdit.SelectedItem, CLS_ComprobanteInfo.eCFDDirection), False)
            End If
        End If
        selector = Nothing

    End Sub

    ''' <summary>
    ''' Opens the import form with the direction fixed by the caller.
    ''' </summary>
    Public Sub ShowImportDirection(ByVal parentForm As Form, ByVal direction As CLS_ComprobanteInfo.eCFDDirection, ByVal autoProcess As Boolean)

        Dim frm As New xFEC610014
        frm.CFDDirection = direction
        ' The direction combo is made read-only so the user cannot change the preset direction,
        ' and the red ribbon category marks this preset mode.
        frm.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
        frm.RibbonPageGeneral.Category.Color = Drawing.Color.Red
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Branch variant of ShowImportDirection: uses xFEC610015 and also passes AutoProcess and the
    ''' branch number to the form before it is shown.
    ''' </summary>
    Public Sub ShowImportDirectionForBranch(ByVal parentForm As Form, ByVal direction As CLS_ComprobanteInfo.eCFDDirection, ByVal autoProcess As Boolean, ByVal sucursal As Integer)

        Dim frm As New xFEC610015
        frm.CFDDirection = direction
        frm.AutoProcess = autoProcess
        frm.Sucursal = sucursal
        frm.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
        frm.RibbonPageGeneral.Category.Color = Drawing.Color.Red
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    Public Sub ShowCustomsImport(ByVal parentForm As Form, ByVal titulo As String)

        Dim frm As New xCUS010010
        ' Automatic mode depends on an exact string match, including case and accents. For
        ' example, the title "Autoexportar Automáticamente" gives AutoProcess True, while
        ' "autoexportar automaticamente" gives False.
        frm.AutoProcess = IIf(titulo = "Autoexportar Automáticamente", True, False)
        ' Only in automatic mode is the combo locked and the ribbon category turned red; in manual
        ' mode both keep the form's defaults.
        If frm.AutoProcess Then frm.ImportDirectionComboBoxEdit.Properties.ReadOnly = True
        If frm.AutoProcess Then frm.RibbonPageGeneral.Category.Color = Drawing.Color.Red

        ' The direction is always received invoices here, whatever the title.
        frm.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Opens the import form in automatic mode for received invoices, with the caller's path and
    ''' FTP switch. Unlike ShowImportDirection, it leaves the direction combo editable and the
    ''' ribbon color unchanged.
    ''' </summary>
    Public Sub ShowFtpUpload(ByVal parentForm As Form, ByVal OpcionBool As Boolean, ByVal Path As String)

        Dim frm As New xFEC610014
        frm.AutoProcess = True
        frm.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
        frm.Path = Path
        frm.ActivarFTP = OpcionBool
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    Public Sub ShowSeriesForm(ByVal parentForm As Form)
        ' The list is loaded only to test whether any series exist; it is not passed to the form.
        Dim lista As List(Of CLS_SerieInfo) = New BusinessLayer.CLS_SerieBAL().GetSeries
        ' A Nothing or empty list shows a permission message box instead of opening the form.
        If Not lista Is Nothing AndAlso lista.Count > 0 Then
            Dim frm = New eFacturasWinForms.Forms.xFEC840011
            If Not parentForm Is Nothing Then
                frm.MdiParent = parentForm
                frm.Show()
            Else
                frm.ShowDialog()
            End If
        Else
            MessageBox.Show("No tiene permiso para ingresar a la forma, verifique la configuración de sus Usuarios con relación a Series.")
        End If
    End Sub

    ''' <summary>
    ''' Same series gate as ShowSeriesForm. The form can also be pre-filled with an RFC and an order
    ''' folio.
    ''' </summary>
    Public Sub ShowSeriesByRfcAndFolio(ByVal parentForm As Form, ByVal rfc As String, ByVal pedido As String)
        Dim lista As List(Of CLS_SerieInfo) = New BusinessLayer.CLS_SerieBAL().GetSeries
        If Not lista Is Nothing AndAlso lista.Count > 0 Then
            Dim frm = New eFacturasWinForms.Forms.xFEC840111
            ' An empty or Nothing rfc leaves the form's RFC at its default.
            If Not String.IsNullOrEmpty(rfc) Then frm.RFC = rfc
            ' Convert.ToInt32 parses the folio text: "42" gives 42. A non-numeric value such as
            ' "A12" raises FormatException, and no Try in this method catches it.
            If Not String.IsNullOrEmpty(pedido) Then frm.FolioPedido = Convert.ToInt32(pedido)
            If Not parentForm Is Nothing Then
                frm.MdiParent = parentForm
                frm.Show()
            Else
                frm.ShowDialog()
            End If
        Else
            MessageBox.Show("No tiene permiso para ingresar a la forma, verifique la configuración de sus Usuarios con relación a Series.")
        End If
    End Sub

    Public Sub ShowAuxiliaryForm(ByVal parentForm As Form)

        Dim frm As New ClientImportForm
        If Not parentForm Is Nothing Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    Public Sub ShowFec710010(ByVal parentForm As Form)

        Dim frm As New xFEC710010
        If Not (parentForm Is Nothing) Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    Public Sub ShowFec101010(ByVal parentForm As Form)

        Dim frm As New xFEC101010
        If Not (parentForm Is Nothing) Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    Public Sub ShowUtilityForm(ByVal parentForm As Form)

        Dim frm As New UtilityForm
        If Not (parentForm Is Nothing) Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' This launcher alone wraps construction and showing in Try, so a failure while creating or
    ''' opening xFEP110010 is shown to the user rather than propagated.
    ''' </summary>
    Public Sub ShowFepForm(ByVal parentForm As Form)

        Try
            Dim frm As New xFEP110010
            If Not (parentForm Is Nothing) Then
                frm.MdiParent = parentForm
                frm.Show()
            Else
                frm.ShowDialog()
            End If
        Catch ex As Exception
            ' The X0004 resource string is used as a format pattern, with the exception message as
            ' argument {0}.
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X0004"), ex.Message))
        End Try
    End Sub

    Public Sub ShowExtraForm(ByVal parentForm As Form)

        Dim frm As New ExtraForm
        If Not (parentForm Is Nothing) Then
            frm.MdiParent = parentForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If

    End Sub


    ''' <summary>
    ''' Runs VerifyBookStruct once for each row picked from the series and voucher-type tables. Each
    ''' row's book structure comes from CLS_OperacionBAL, keyed by the row's voucher type id.
    ''' </summary>
    Public Sub VerifySeriesBookStructures(ByVal parentForm As Form)

        Try


            Dim TablaSeries As DataTable = New BusinessLayer.CLS_SerieBAL().GetSeriesTable()
            Dim TablaTiposComprobante As DataTable = New CLS_TipoComprobanteBAL().GetTiposComprobanteTable()
            ' RowSelector.PickRows combines the two tables. A Nothing or empty result skips the
            ' loop and the summary message, so the user sees nothing.
            Dim Tabla As DataTable = RowSelector.PickRows(TablaSeries, TablaTiposComprobante)

            If Not Tabla Is Nothing Then
                If Tabla.Rows.Count > 0 Then
                    Dim Input As Integer
                    Dim [Structure] As CLS_BookStructure
                    For Each FilaSerie As DataRow In Tabla.Rows
                        ' Item returns Object, and the assignment converts it to Integer
                        ' implicitly. A DBNull or non-numeric value throws, which ends the loop at
                        ' that row; the Catch below reports it, and rows before it have already
                        ' been verified.
                        Input = FilaSerie.Item(CLS_SerieInfo.IDTIPOCOMPROBANTE)
                        [Structure] = New CLS_OperacionBAL().GetConfigurationIvaEnDetalle(Input)
                        Dim isSinError As Boolean
                        ' A new CLS_Book is created for every row. The isSinError flag is declared
                        ' inside the loop and is not read after the call.
                        Dim BookALerter As CLS_Book = New CLS_Book
                        BookALerter.VerifyBookStruct([Structure], isSinError)
                    Next
                    ' Shown once, after all rows finish, and only when at least one row was
                    ' picked.
                    MessageBox.Show("Se Verifico el IVA por defecto a todos las operaciones. La siguientes fueron actualizadas: Tipo de Comprobante - Cliente = 16% y Proveedor = 16%. El cual se refleja en el Details", "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X0004"), ex.Message))
        End Try



    End Sub
    ''' <summary>
    ''' The first of several addenda verifiers that share one flow: confirm with a Yes/No prompt,
    ''' build the addenda's book structure from the configured connection string name, verify it,
    ''' then report the outcome.
    ''' </summary>
    Public Sub VerifyDalvolioAddenda(ByVal parentForm As Form)

        Try


            ' Any answer other than Yes, including closing the prompt, goes to the X1500 message
            ' and changes nothing.
            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1556"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                ' The structure is built by the addenda's business-layer class from the connection
                ' string name, not from a connection string.
                Dim [Structure] As CLS_BookStructure = CLS_AddendaDalvolioBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                ' The success message is shown whenever VerifyBookStruct returns without throwing.
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1834"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            ' Errors from GetBookStructure, VerifyBookStruct or the message lookup land here,
            ' formatted into the X1835 pattern with ex.Message.
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X1835"), ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Same flow as the verifier above, using prompt X2186, success X2179 and error pattern X2187.
    ''' </summary>
    Public Sub VerifyJalvaviaAddenda(ByVal parentForm As Form)

        Try


            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X2186"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim [Structure] As CLS_BookStructure = CLS_AddendaJalvaviaBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X2179"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X2187"), ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Same confirm, build, verify and report flow, but without a parent form parameter. It uses
    ''' keys X2189, X2188 and X2190.
    ''' </summary>
    Public Sub VerifyOxxoAddenda()

        Try


            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X2189"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim [Structure] As CLS_BookStructure = CLS_AddendaOxxoBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X2188"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X2190"), ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Same parameterless flow, with prompt X1908, success X1935 and error pattern X1936; a refusal
    ''' again shows X1500.
    ''' </summary>
    Public Sub VerifyComexAddenda()

        Try


            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1908"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim [Structure] As CLS_BookStructure = CLS_AddendaComexBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1935"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X1936"), ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Same parameterless flow, with prompt X2963, success X2962 and error pattern X2964.
    ''' </summary>
    Public Sub VerifyVolkswagenAddenda()

        Try


            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X2963"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim [Structure] As CLS_BookStructure = CLS_AddendaVolkswagenBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X2962"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X2964"), ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Same parameterless flow, with prompt X3148, success X3145 and error pattern X3149.
    ''' </summary>
    Public Sub VerifySupernetoAddenda()

        Try


            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X3148"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim [Structure] As CLS_BookStructure = CLS_AddendaSupernetoBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X3145"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X3149"), ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Same parameterless flow, with prompt X4303, success X4300 and error pattern X4310.
    ''' </summary>
    Public Sub VerifyArcelorMittalAddenda()

        Try


            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X4303"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim [Structure] As CLS_BookStructure = CLS_AddendaArcelorMittalBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X4300"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X4310"), ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Same parameterless flow, with prompt X4399, success X4396 and error pattern X4395. All of
    ''' these share the refusal message X1500.
    ''' </summary>
    Public Sub VerifyQualitasAddenda()

        Try


            If MessageBox.Show(ResourceFinder.MessagesResource.GetString("X4399"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim [Structure] As CLS_BookStructure = CLS_AddendaQualitasBAL.GetBookStructure(BookConfigProvider.ConnectionStringName())
                Dim isSinError As Boolean = False
                Dim BookALerter As New CLS_Book
                BookALerter.VerifyBookStruct([Structure], isSinError)
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X4396"), "Actualización de IVA Detalles", MessageBoxButtons.OK, MessageBoxIcon.Information)


            Else
                MessageBox.Show(ResourceFinder.MessagesResource.GetString("X1500"))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceFinder.MessagesResource.GetString("X4395"), ex.Message))
        End Try


    End Sub

End Module
