' Opens the invoicing screens, either as MDI children of a given main form or, when none is
' passed, as modal dialogs, and runs a few invoice actions directly. Most launchers catch
' exceptions and show the message in a box. Others are gated by HasSeries, and the order form also
' by CheckCertificateValidity. The receipt preview and mail routines build a CLS_ComprobanteInfo
' key, load the full record through CLS_ComprobanteBAL.GetComprobante, and then hand it to
' CLS_FacturaPreview. The only shared state touched is MOD_General.gGeneralConfig, which
' ShowSeriesForm reloads.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms

Partial Module FormLauncher

    Public Sub OpenBookFromDatabase()
        Try
            ' A positive id opens the book. Zero or a negative id is treated as not found. For
            ' example, if GetId returns 7, the form is shown with BookId 7.
            Dim bookId As Integer = New CLS_Book().GetId("REP_CFDI")
            If bookId > 0 Then
                ' Using disposes the form after ShowDialog returns, because a form closed from a
                ' modal dialog is hidden and not disposed.
                Using bookForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                    bookForm.BookId = bookId
                    bookForm.WindowState = FormWindowState.Normal
                    bookForm.ShowDialog()
                End Using
            Else
                MessageBox.Show("No existe el libro destino", "Libro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            ' Any failure in the lookup or in creating the form is reported here and not passed to
            ' the caller.
            MessageBox.Show(String.Format("No fue posible cargar el libro, verifique si ya esta relacionado. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' With a main form, Show returns at once and the form lives on as an MDI child, so it is not
    ''' disposed here. Without one, ShowDialog blocks until the user closes it.
    ''' </summary>
    Public Sub ShowInvoiceList(ByVal mainForm As Form)
        Try
            Dim frm As New InvoiceListForm
            With frm
                If Not (mainForm Is Nothing) Then
                    ' Assigning MdiParent throws if mainForm is not an MDI container, and the
                    ' Catch below then reports it.
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la formaFC300010. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same MDI-or-modal pattern as ShowInvoiceList, for CreditNoteForm.
    ''' </summary>
    Public Sub ShowCreditNoteList(ByVal mainForm As Form)
        Try
            Dim frm As New CreditNoteForm
            With frm
                If Not (mainForm Is Nothing) Then
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma xFEC640110. {0}", ex.Message))
        End Try
    End Sub


    Public Sub ShowInvoiceDetail(ByVal mainForm As Form)
        Try
            Dim frm As New InvoiceDetailForm
            With frm
                If Not (mainForm Is Nothing) Then
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma FC670011. {0}", ex.Message))
        End Try
    End Sub

    Public Sub ShowRecibonetInvoice(ByVal mainForm As Form)
        Try
            Dim frm As New InvoiceDetailForm
            ' IsRecibonet is set before Show or ShowDialog, so the form already has it when it
            ' loads.
            frm.IsRecibonet = True
            With frm
                If Not (mainForm Is Nothing) Then
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma FC670011. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same MDI-or-modal pattern, for RemissionForm.
    ''' </summary>
    Public Sub ShowRemissionList(ByVal mainForm As Form)
        Try
            Dim frm As New RemissionForm
            With frm
                If Not (mainForm Is Nothing) Then
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma FC300010. {0}", ex.Message))
        End Try
    End Sub



    ''' <summary>
    ''' Behaves exactly like ShowInvoiceList.
    ''' </summary>
    Public Sub ShowInvoiceListDefault(ByVal mainForm As Form)
        Try
            Dim frm As New InvoiceListForm
            With frm
                If Not (mainForm Is Nothing) Then
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma FC300010. {0}", ex.Message))
        End Try
    End Sub

    Public Sub ConfirmAndDownloadCertificates()
        Dim MsgBoxResult = MessageBox.Show("¿Esta seguro de descargar los certificados desde el SAT?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Only a Yes answer downloads anything. No leaves the method with no further effect.
        If MsgBoxResult = DialogResult.Yes Then
            Dim splash As New DevExpress.XtraSplashScreen.SplashScreenManager
            ' The wait form stays up while the download runs synchronously on this thread.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(GetType(LORVAVEX.MINETRA.WinForms.WaitForm1))
            Dim success = New CLS_CertificadoBAL().DownloadCertificatesFromSAT()
            ' A False result shows no message. The wait form is still closed below.
            If success Then
                MessageBox.Show("Los certificados y claves se han instalado y registrado satisfactoriamente.")
            End If
            DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same MDI-or-modal pattern, for PaymentForm.
    ''' </summary>
    Public Sub ShowPaymentList(ByVal mainForm As Form)
        Try
            Dim frm As New PaymentForm
            With frm
                If Not (mainForm Is Nothing) Then
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma FC510011. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Takes a main form but does nothing with it.
    ''' </summary>
    Public Sub DoNothing(ByVal mainForm As Form)

    End Sub

    Public Sub ShowReportDialog()
        Try
            ' Always modal, since no parent form is accepted.
            Dim frm As New ReportForm
            frm.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma xFEC580010. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same MDI-or-modal pattern, for ProductForm.
    ''' </summary>
    Public Sub ShowProductList(ByVal mainForm As Form)
        Try
            Dim frm As New ProductForm
            With frm
                If Not (mainForm Is Nothing) Then
                    .MdiParent = mainForm
                    .Show()
                Else
                    .ShowDialog()
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("No fue posible cargar la forma xFEC680110. {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    '''  CHC_ENSA631010 - ShowInvoiceSelection
    ''' </summary>
    Public Function ShowInvoiceSelection(operation As String, series As String) As DialogResult
        ' Nothing here is DialogResult.None. It is returned unless the book form at the end is
        ' actually shown.
        Dim dr As DialogResult = Nothing
        Dim fcForm As InvoiceSelectionDialog = Nothing

        Try
            ' Stays 0 unless an OperationForm reports a prefactura id, and 0 skips the book form.
            Dim comprobanteId As Double = 0

            Using eBill As New InvoiceSelectionDialog
                fcForm = eBill

                With fcForm
                    .ViewSeries = series
                    .ViewOperation = operation
                    ' The selection dialog opens modally with the requested series and operation
                    ' preselected.
                    .ShowDialog()
                    If .DialogResult = DialogResult.OK Then
                        ' Continues only when the user confirmed and the dialog reports a positive
                        ' operation book.
                        If .OperationBook > 0 Then
                            ' The selected series decides the comprobante type through its
                            ' OperationType.
                            Dim serie = New CLS_SerieBAL().GetSerie(eBill.cboSerie.SelectedValue)
                            Dim tipoCpb = New CLS_TipoComprobanteBAL().GetTipoComprobante(serie.OperationType)

                            ' Only the Factura type opens OperationForm. Any other type leaves
                            ' comprobanteId at 0, so the method returns None.
                            If tipoCpb.TipoOperacion = TipoOperacion.Factura Then
                                Using cxcForm As New OperationForm
                                    ' OperationForm starts with OperationId 0 and the selected
                                    ' series.
                                    cxcForm.OperationId = 0
                                    cxcForm.SerieInfo = serie
                                    cxcForm.ShowDialog()

                                    ' Read after the dialog closes but before Using disposes the
                                    ' form.
                                    comprobanteId = cxcForm.IdPrefactura

                                End Using
                            End If

                            ' For example, if IdPrefactura is 152, the book form opens in
                            ' single-document mode on document 152 of the chosen book, and its
                            ' dialog result becomes the return value.
                            If comprobanteId > 0 Then
                                Using xForm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                                    xForm.BookId = eBill.OperationBook
                                    xForm.OnlyOneDocument = True
                                    xForm.DocumentNumber = comprobanteId
                                    dr = xForm.ShowDialog()
                                End Using
                            End If
                        End If
                    End If

                    fcForm = Nothing
                End With
            End Using
        Catch ex As Exception
            ' Errors go to the console only. The caller gets whatever dr held when the failure
            ' happened.
            System.Console.WriteLine(String.Format("No fue posible cargar la forma. {0}", ex.Message))
        End Try

        Return dr
    End Function

    ''' <summary>
    ''' Empty method with no effect.
    ''' </summary>
    Public Sub Placeholder()

    End Sub


    Public Sub ShowOrderForm(ByVal mainForm As Form, ByVal operation As String, ByVal series As String, Optional IdPedido As Integer = 0)
        ' AndAlso means HasSeries is not called when the certificate check for the current time
        ' fails. If either check fails, no form opens.
        If CheckCertificateValidity(Now) AndAlso HasSeries() Then
            Dim frm As New OrderForm
            ' The default of 0 leaves Pedido at the form's own value.
            If IdPedido <> 0 Then
                frm.Pedido = IdPedido
            End If
            ' ViewOperation and ViewSeries are set before the form is shown in both branches.
            If Not (mainForm Is Nothing) Then
                frm.MdiParent = mainForm
                frm.ViewOperation = operation
                frm.ViewSeries = series
                frm.Show()
            Else
                frm.ViewOperation = operation
                frm.ViewSeries = series
                frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub ShowHome(ByVal mainForm As Form)
        ' No Try here, so exceptions from HasSeries or HomeForm reach the caller.
        If HasSeries() Then
            Dim frm As New HomeForm
            If Not (mainForm Is Nothing) Then
                frm.MdiParent = mainForm
                frm.Show()
            Else
                frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub ShowDocumentForm(ByVal mainForm As Form, ByVal operation As String, ByVal series As String)
        ' Uses the same gating and setup order as ShowOrderForm, without the certificate check or
        ' an order id.
        If HasSeries() Then
            Dim frm As New DocumentForm
            If Not (mainForm Is Nothing) Then
                frm.MdiParent = mainForm
                frm.ViewOperation = operation
                frm.ViewSeries = series
                frm.Show()
            Else
                frm.ViewOperation = operation
                frm.ViewSeries = series
                frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub ShowCustomerForm(ByVal mainForm As Form)
        ' Not gated and not wrapped in Try.
        Dim frm As New CustomerForm
        If Not (mainForm Is Nothing) Then
            frm.MdiParent = mainForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If
    End Sub

    Public Sub DownloadCertificatesAndFolios()

        Try
            ' No confirmation and no wait form. Folios are downloaded only when the certificate
            ' download reports success.
            Dim success = New CLS_CertificadoBAL().DownloadCertificatesFromSAT()

            If success Then
                Dim facturakBAL As New CLS_SerieBAL
                facturakBAL.DownloadFoliosFromSAT()
            End If
        Catch ex As Exception
            ' A failure in either download lands here. A failed folio download after a successful
            ' certificate download is reported with this same message.
            MessageBox.Show(String.Format("Error al descargar los certificados del SAT. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Muestra la vista previa del comprobante; regresa 1 si se pudo visualizar y 0 en caso de error
    ''' </summary>
    Public Function PreviewReceipt(ByVal operationType As Integer,
                                        ByVal operationBook As Integer,
                                        ByVal folioSeries As String) As Integer
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim ComprobanteBAL As CLS_ComprobanteBAL

        Try
            ComprobanteBAL = New CLS_ComprobanteBAL
            ComprobanteInfo = New CLS_ComprobanteInfo
            With ComprobanteInfo
                ' Only these three fields form the key. GetComprobante returns the populated
                ' record, which replaces the key object.
                .Id = operationType
                .ComprobanteBookId = operationBook
                .FolioSeries = folioSeries
            End With
            ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
            CLS_FacturaPreview.ShowPreviewSelector(ComprobanteInfo, 0)

            ' Returns 1 only if both the lookup and the preview finished without throwing.
            Return 1
        Catch ex As Exception
            ' Any exception, from the lookup or from the preview, yields 0 without a message.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Envia el CFD(I) que esta intentando visualizar un usuario por correo ya no lo puede reimprimir, sirve principalmente para los usauarios que intentan visualizar la Metadata
    ''' </summary>
    ''' <param name="operationType">Tipo de comprobante</param>
    ''' <param name="operationBook">Book de operación: CE, CP, etc.</param>
    ''' <param name="folioSeries">Folio del Comprobante, incluidaz sus Series</param>
    ''' <remarks>CHC-ENDB100049</remarks>
    Public Function SendReceiptByMail(ByVal operationType As Integer,
                                        ByVal operationBook As Integer,
                                        ByVal folioSeries As String) As Integer
        ' Only this outer Try can produce 0, so the result reflects just the lookup. If the lookup
        ' works but mailing fails, the method still returns 1.
        Try
            Dim comprobanteBAL As New CLS_ComprobanteBAL
            Dim comprobanteInfo As New CLS_ComprobanteInfo

            comprobanteInfo.Id = operationType
            comprobanteInfo.ComprobanteBookId = operationBook
            comprobanteInfo.FolioSeries = folioSeries
            comprobanteInfo = comprobanteBAL.GetComprobante(comprobanteInfo)

            Try
                ' If the print rule cannot be read, no mail is sent and the error is ignored.
                Dim printRule = comprobanteBAL.GetComprobantePrintRule(comprobanteInfo)
                comprobanteBAL.SendByMail(comprobanteInfo, printRule)
            Catch
            End Try

            'Despues del envio, revisa si el CFD(I) se debe visualizar
            Try
                ' The preview is attempted even when the mail step failed, and its errors are
                ' ignored too.
                CLS_FacturaPreview.ShowPreviewSelector(comprobanteInfo, 0)
            Catch
            End Try

            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Sub ShowSeriesForm(ByVal mainForm As Form, fileName As String)
        ' The global general configuration is reloaded on every call, before the series check and
        ' before the form opens.
        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()

        If HasSeries() Then
            Dim frm As New SeriesForm
            If Not (mainForm Is Nothing) Then
                frm.MdiParent = mainForm
                ' The fileName argument is passed to the form as ViewSeries.
                frm.ViewSeries = fileName
                frm.Show()
            Else
                frm.ViewSeries = fileName
                frm.ShowDialog()
            End If
        End If
    End Sub


    Public Sub ShowInvoiceListMdi(ByVal mainForm As Form)
        ' Not gated and not wrapped in Try, unlike ShowInvoiceList.
        Dim frm As New InvoiceListForm
        If Not (mainForm Is Nothing) Then
            frm.MdiParent = mainForm
            frm.Show()
        Else
            frm.ShowDialog()
        End If
    End Sub

    Public Sub ShowClientForm(ByVal mainForm As Form)
        ' Uses the same HasSeries gate and MDI-or-modal pattern, for ClientForm.
        If HasSeries() Then
            Dim frm As New ClientForm
            If Not (mainForm Is Nothing) Then
                frm.MdiParent = mainForm
                frm.Show()
            Else
                frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub ShowClientSearchByRfc(ByVal mainForm As Form, ByVal provRFC As String)
        If HasSeries() Then
            Dim frm As New ClientSearchForm
            ' A null or empty RFC leaves RFCClient at the form's own value.
            If Not String.IsNullOrEmpty(provRFC) Then
                frm.RFCClient = provRFC
            End If
            If Not (mainForm Is Nothing) Then
                frm.MdiParent = mainForm
                frm.Show()
            Else
                frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub ShowClientSearchByRfcDialog(ByVal mainForm As Form, ByVal cliRFC As String)
        ' Behaves the same as ShowClientSearchByRfc: with a main form it opens as a non-modal MDI
        ' child.
        If HasSeries() Then
            Dim frm As New ClientSearchForm
            If Not String.IsNullOrEmpty(cliRFC) Then
                frm.RFCClient = cliRFC
            End If
            If Not (mainForm Is Nothing) Then
                frm.MdiParent = mainForm
                frm.Show()
            Else
                frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PrintInvoiceByFolio(ByVal folio As Integer, ByVal serie As String)
        Try
            Dim bookBAL As New CLS_Book
            ' The print book must exist before the series check or the folio lookup runs.
            If bookBAL.GetBook("REP_CFDI") Is Nothing Then
                MessageBox.Show("El libro de impresión de facturas no existe", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If HasSeries() Then
                    ' The same folio number can appear in several series, so the table may have
                    ' more than one row.
                    Dim dt As DataTable = New CLS_ComprobanteBAL().GetComprobantesEmitidos_ByFolioNumber(folio)
                    Dim printSource As DataRow = Nothing

                    ' A Nothing table ends the method silently.
                    If Not dt Is Nothing Then
                        If dt.Rows.Count > 0 Then
                            ' An empty serie takes the first row. For example, with folio 120 in
                            ' series A and B, row A is used if it comes first.
                            If serie = String.Empty Then
                                printSource = dt.Rows(0)
                            Else
                                ' Single quotes are doubled so the Select filter parses. For
                                ' example, serie A'B becomes SERIEFOLIO = 'A''B'.
                                Dim rows() As DataRow = dt.Select(String.Format("SERIEFOLIO = '{0}'", serie.Replace("'", "''")))
                                If rows IsNot Nothing AndAlso rows.Length > 0 Then
                                    printSource = rows(0)
                                End If
                            End If

                            If printSource IsNot Nothing Then
                                Dim inv As New CLS_Invoices
                                inv.PrintPreview(printSource)
                            Else
                                ' The message joins the series and folio with no separator, for
                                ' example B120.
                                MessageBox.Show(String.Format("El folio {0}{1} de cuentas por cobrar no existe", serie, folio), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            ' No emitted comprobante has this folio number in any series.
                            MessageBox.Show("El folio " & folio & " de cuentas por cobrar no existe", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any error from the book check, the lookup or the print preview is shown with its
            ' message alone.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Module
