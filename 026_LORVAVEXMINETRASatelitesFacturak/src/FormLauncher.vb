' Opens the application's windows, either at startup or from a host form. Each routine builds one
' form and, when startup arguments are supplied, may pass the form the value of the "b"
' command-line switch as UrlDocumentation. Book routines get a book id from CLS_Book.GetId using a
' resource key. Some of them also pin the BookForm to one document found by a business-layer
' lookup, then show the form modally inside Using, so it is disposed once closed. Form routines
' take an optional parent: with one, the form becomes a modeless MDI child; without one, it is
' shown modally and disposed at once.
Imports LORVAVEX
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms
Imports LORVAVEX.MINETRA.WinForms.Common.Forms
Imports LORVAVEX.MINETRA.WinForms.eBook

Partial Module FormLauncher

    Private _pipeClient As System.IO.Pipes.NamedPipeClientStream

#Region "Libro Foráneo"
#Region "eBC110014 - Libro Foráneo"
    ''' <summary>
    ''' Inicializa el libro de la Forma de Compañia
    ''' </summary>
    Public Sub LaunchBookViewer(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)

        Try
            ' The company record is read first. Its Id, when positive, becomes the document the
            ' book form is told to open.
            Dim objCompania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo
            '2010-05-08
            Dim idLibro As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book()).GetId(My.Resources.Common.IDLIBRO_FORANEO)
            ' idDocument keeps its default of 0 when there is no company record or its Id is not
            ' positive, and 0 leaves DocumentNumber unassigned below.
            Dim idDocument As Integer
            If (objCompania IsNot Nothing AndAlso objCompania.Id > 0) Then
                idDocument = objCompania.Id
            End If
            ' A non-positive book id is handled as the not-found case: the Else branch shows the
            ' error message and no form is built.
            If idLibro > 0 Then
                Using frm As New BookForm()
                    frm.BookId = idLibro
                    If idDocument > 0 Then
                        frm.DocumentNumber = idDocument
                    End If
                    If (e IsNot Nothing) Then
                        ' ArgumentRequest reads the "b" switch from the startup command line. An
                        ' empty or missing value leaves UrlDocumentation at whatever the form
                        ' itself holds.
                        Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
                        If Not String.IsNullOrEmpty(ValorArgumento) Then
                            frm.UrlDocumentation = ValorArgumento
                        End If
                    End If
                    'campo adicionado 2020-04-17
                    frm.WindowState = FormWindowState.Normal

                    frm.OnlyOneDocument = True
                    ' ShowDialog blocks until the user closes the book, so the Using block
                    ' disposes the form only after that.
                    frm.ShowDialog()
                End Using

            Else
                MessageBox.Show(My.Resources.Common.NO_EXISTE_EL_LIBRO_FORANEO, My.Resources.Common.EBOOK, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' The exception text is appended to the resource text with Concat.
            ' OpenConcentratorBook instead passes it as a format argument.
            MessageBox.Show(String.Concat(My.Resources.Common.PRODCLI_INICIALIZA, ex.Message))
        End Try


    End Sub


#End Region
#End Region

#Region "Libro Almacén"
#Region "eBC110014 - Libro Almacén"
    ''' <summary>
    ''' Inicializa el libro del almacén.
    ''' </summary>
    Public Sub LaunchWarehouseViewer(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            ' Same flow as LaunchBookViewer. Here the document comes from the warehouse record,
            ' and the book key and messages come from the Facturak resources.
            Dim objAlmacen As Satelites.Facturak.CLS_AlmacenInfo = New Satelites.Facturak.CLS_AlmacenaBAL().GetAlmacenInfo
            '2011-01-14
            Dim idBook As Integer = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId(My.Resources.Facturak.IDLIBRO_ALMACEN)
            Dim idDocument As Integer
            If (objAlmacen IsNot Nothing AndAlso objAlmacen.Id > 0) Then
                idDocument = objAlmacen.Id
            End If
            ' As in the company book, a non-positive id skips the form and shows the not-found
            ' message.
            If idBook > 0 Then
                Using frm As New BookForm()
                    frm.BookId = idBook
                    If idDocument > 0 Then
                        frm.DocumentNumber = idDocument
                    End If
                    If (e IsNot Nothing) Then
                        Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
                        If Not String.IsNullOrEmpty(ValorArgumento) Then
                            frm.UrlDocumentation = ValorArgumento
                        End If
                    End If
                    'campo adicionado 2020-04-17
                    frm.WindowState = FormWindowState.Normal

                    frm.OnlyOneDocument = True
                    frm.ShowDialog()
                End Using

            Else
                MessageBox.Show(My.Resources.Facturak.NO_EXISTE_EL_LIBRO_ALMACEN, My.Resources.Common.EBOOK, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Concat(My.Resources.Facturak.PRODCLI_INICIALIZA, ex.Message))
        End Try


    End Sub


#End Region
#End Region

    Public Sub NoOpFormHandler(ByVal f As Form)
    End Sub

#Region "Validación ante el SAT"
    ''' <summary>
    ''' Valida ante el SAT el comprobante indicado en la línea de comandos.
    ''' </summary>
    Public Sub ValidateInvoiceSat(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        ' e must not be Nothing, because the With block reads its CommandLine directly.
        Dim objInvoices As New CLS_Invoices()
        With e
            ' The fourth command-line token (index 3) is what gets validated. With fewer than four
            ' tokens the indexer throws, and with no Try here the exception reaches the caller.
            Dim blnValido As Boolean = objInvoices.ValidarContraElSAT(.CommandLine(3))
        End With
    End Sub
#End Region

#Region "Libro de Conceptos de Configuración"
#Region "eBC110014 - Concentrador for Configuración"
    ''' <summary>
    ''' Inicializa el libro concentrador de configuración.
    ''' </summary>
    Public Sub OpenConcentratorBook()
        Try
            Dim ib_StructVerified As Boolean
            Dim objBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
            ' The book structure is verified first, against the structure CLS_ConcentradorBAL
            ' builds from the configuration BookConfigProvider returns. ib_StructVerified is
            ' passed as the second argument of that call.
            objBook.VerifyBookStruct(Satelites.Facturak.BusinessLayer.Interfaces.CLS_ConcentradorBAL.GetBookStructure(BookConfigProvider.GetBookConfig()), ib_StructVerified)
            '2015-07-16
            Dim idLibro As Integer = objBook.GetId(My.Resources.Facturak.IDLIBRO_FACTURAS)
            ' The configuration record's Id, when positive, is the document number given to the
            ' form. With no record or a non-positive Id, none is set.
            Dim objConcentrador As Satelites.Facturak.EntityObjects.Interfaces.CLS_ConcentradorInfo = New Satelites.Facturak.BusinessLayer.Interfaces.CLS_ConcentradorBAL().LoadGeneralConfiguracion()
            Dim idDocumento As Integer
            If (objConcentrador IsNot Nothing AndAlso objConcentrador.Id > 0) Then
                idDocumento = objConcentrador.Id
            End If
            If idLibro > 0 Then
                Using frm As New BookForm()
                    frm.BookId = idLibro
                    If idDocumento > 0 Then
                        frm.DocumentNumber = idDocumento
                    End If
                    frm.OnlyOneDocument = True
                    'campo adicionado 2020-04-17
                    frm.WindowState = FormWindowState.Normal

                    frm.ShowDialog()
                End Using

            Else
                MessageBox.Show(My.Resources.Common.NO_EXISTE_EL_LIBRO_CONFIGURACION, My.Resources.Common.EBOOK, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' String.Format treats the resource text as a format string, so ex.Message shows only
            ' where that text has a {0} placeholder.
            MessageBox.Show(String.Format(My.Resources.Common.PRODCLI_INICIALIZA, ex.Message))
        End Try
    End Sub
#End Region
#End Region

#Region "Libros por Identificador"
    ''' <summary>
    ''' Inicializa un libro y lo despliega si existe.
    ''' </summary>
    Public Sub OpenBookById()
        Try
            Dim idLibro As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId("")
            If idLibro > 0 Then
                ' Unlike the routines above, no DocumentNumber or OnlyOneDocument is set here, so
                ' the book opens without a preselected document.
                Using frm As New BookForm()
                    frm.BookId = idLibro
                    frm.WindowState = FormWindowState.Normal
                    frm.ShowDialog()
                End Using
            Else
                ' The not-found case reuses the configuration book's resource message.
                MessageBox.Show(My.Resources.Common.NO_EXISTE_EL_LIBRO_CONFIGURACION, My.Resources.Common.EBOOK, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Common.PRODCLI_INICIALIZA, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Inicializa un libro y lo despliega si existe.
    ''' </summary>
    Public Sub OpenBookFromCatalog()
        ' Same flow as OpenBookById; only the message texts shown on failure differ.
        Try
            Dim idLibro As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId("")
            If idLibro > 0 Then
                Using frm As New BookForm()
                    frm.BookId = idLibro
                    frm.WindowState = FormWindowState.Normal
                    frm.ShowDialog()
                End Using
            Else
                MessageBox.Show("", My.Resources.Common.EBOOK, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Inicializa un libro y lo despliega si existe.
    ''' </summary>
    Public Sub OpenBookFromArchive()
        ' Same flow as OpenBookById and OpenBookFromCatalog; only the message texts differ.
        Try
            Dim idLibro As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId("")
            If idLibro > 0 Then
                Using frm As New BookForm()
                    frm.BookId = idLibro
                    frm.WindowState = FormWindowState.Normal
                    frm.ShowDialog()
                End Using
            Else
                MessageBox.Show("", My.Resources.Common.EBOOK, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("", ex.Message))
        End Try
    End Sub
#End Region

#Region "Libro de Facturas"
#Region "eBC110014 - Facturas"

    Public Sub LaunchBookAndVerifyMailTemplates(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            '2015-07-16
            Dim idLibro As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(My.Resources.Facturak.IDLIBRO_FACTURAS)
            ' No check on idLibro comes before this point. The form is built and shown with
            ' whatever value GetId returned.
            Using frm As New BookForm()
                frm.BookId = idLibro
                If (e IsNot Nothing) Then
                    Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
                    If Not String.IsNullOrEmpty(ValorArgumento) Then
                        frm.UrlDocumentation = ValorArgumento
                    End If
                End If
                'campo adicionado 2020-04-17
                frm.WindowState = FormWindowState.Normal

                frm.ShowDialog()

                ' The mail template check runs only after ShowDialog returns, once the user has
                ' closed the invoices book. It is still inside the Try, so an exception from it
                ' shows in the message box below.
                Satelites.Facturak.BusinessLayer.CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Concat(My.Resources.Facturak.PRODCLI_INICIALIZA, ex.Message))
        End Try

    End Sub
#End Region
#End Region

#Region "Libro de Hechos Jurídicos"
    ''' <summary>
    ''' Same as LaunchBookAndVerifyMailTemplates, but for the IDLIBRO_HECHOS_JURIDICOS book and with
    ''' no template step. Again, no id check precedes showing the form.
    ''' </summary>
    Public Sub LaunchBookWindow(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            '2015-07-16
            Dim idLibro As Integer = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(My.Resources.Facturak.IDLIBRO_HECHOS_JURIDICOS)
            Using frm As New BookForm()
                frm.BookId = idLibro
                If (e IsNot Nothing) Then
                    Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
                    If Not String.IsNullOrEmpty(ValorArgumento) Then
                        frm.UrlDocumentation = ValorArgumento
                    End If
                End If
                'campo adicionado 2020-04-17
                frm.WindowState = FormWindowState.Normal

                frm.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Concat(My.Resources.Facturak.PRODCLI_INICIALIZA, ex.Message))
        End Try

    End Sub
#End Region

#Region "Cierre de Caja del Punto de Venta"
    ''' <summary>
    ''' Despliega el Formulario para la selección de un Día y en el cual se desplegarán 
    ''' el cierre de caja del Día referido.
    ''' </summary>
    Public Sub RunDailyCloseDateSelection(ByVal f As Form)

        '2015-11-26
        Dim dt_LastClosed As Date = (New Satelites.Facturak.BusinessLayer.CLS_CIerreDiarioBAL).ObtenFechaDelDia
        ' A date at or before the fixed sentinel counts as no recorded close. For example, a
        ' default Date value (year 1) fails the test, and yesterday is used instead.
        Dim ib_LastClosedValid As Boolean = (dt_LastClosed > New Date(1901, 12, 31))
        ' IIf evaluates both branches and returns Object, which is converted back to Date on
        ' assignment. Now.AddDays(-1) keeps the current time of day.
        dt_LastClosed = IIf(ib_LastClosedValid, dt_LastClosed, Now.AddDays(-1))

        ' The selector opens preset to the last close date, or to yesterday when none was valid.
        Using frm As New SimpleDateSelection() With {.SelectedDate = dt_LastClosed}

            ' Modal, so the stored date is read only after the user has finished choosing. A
            ' cancelled dialog opens no cash close.
            If frm.ShowDialog() <> DialogResult.OK Then Return

            ' The selected date is read back once the user has accepted it.
            dt_LastClosed = frm.SelectedDate

        End Using

        ' This form is reached only when the date dialog was accepted, since a cancel returns
        ' earlier. It is shown modally and disposed by Using.
        Using frm As New xFEP140010
            frm.ShowDialog()
        End Using

    End Sub

#End Region

#Region "Libro de Catálogo de Productos"
    '2010-10-19
    ''' <summary>
    ''' Formulario del Libro Catálogo de la Productos que puede ser usado en el Libro de Facturas Electrónicas.
    ''' </summary>
    Public Sub OpenInvoiceFormWithArgs(ByVal f As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        ' Nothing here catches exceptions, so a failure while building or showing the form reaches
        ' the caller.
        Dim frmClientes As New xFEC230011
        If (e IsNot Nothing) Then
            Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
            If Not String.IsNullOrEmpty(ValorArgumento) Then
                ' The form is cast to eBookGeneralRibbonForm in order to set UrlDocumentation.
                ' CType throws InvalidCastException if the instance is not of that type.
                CType(frmClientes, WinForms.eBookGeneralRibbonForm).UrlDocumentation = ValorArgumento
            End If
        End If
        ' With a parent, the form is a modeless MDI child and is not disposed here; the parent's
        ' lifetime governs it. Without one, the form is modal and disposed as soon as ShowDialog
        ' returns.
        If f IsNot Nothing Then
            frmClientes.MdiParent = f
            frmClientes.Show()
        Else
            frmClientes.ShowDialog()
            frmClientes.Dispose()
        End If
    End Sub
#End Region


#Region "Libro de Catálogo de Clientes"
    '2011-01-11
    ''' <summary>
    ''' Formulario del Libro Catálogo de Clientes que puede ser usado en las Facturas Electrónicas.
    ''' </summary>
    Public Sub ShowInvoiceEntry(ByVal f As Form)
        ' Same parent and no-parent handling as OpenInvoiceFormWithArgs, but with no command-line
        ' argument.
        Dim frmClientes As New xFEC230210
        If f IsNot Nothing Then
            frmClientes.MdiParent = f
            frmClientes.Show()
        Else
            frmClientes.ShowDialog()
            frmClientes.Dispose()
        End If
    End Sub
#End Region

#Region "eBC110014 - Registro de Solicitud"
    ''' <summary>
    ''' 2010-03-26
    ''' Incializa el libro para el registro del Documento de Solcitudes
    ''' </summary>
    ''' <param name="Form">Forma </param>
    Public Sub ShowInvoiceReport(ByVal Form As Form)
        ' Same pattern again. The parameter is named Form, so inside this routine that name refers
        ' to the argument rather than the type.
        Dim frmDocumentRequest As New xFEC230310
        If Form IsNot Nothing Then
            frmDocumentRequest.MdiParent = Form
            frmDocumentRequest.Show()
        Else
            frmDocumentRequest.ShowDialog()
            frmDocumentRequest.Dispose()
        End If
    End Sub
#End Region

#Region "Comprobante Fiscal Digital según la Versión Configurada"
    ''' <summary>
    ''' Invoca la forma de Comprobante Fiscal Digital de acuerdo a la versión configurada.
    ''' </summary>
    Public Sub OpenCfdInvoiceForm(ByVal f As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        ' The general configuration is reloaded into the shared MOD_General.gGeneralConfig on
        ' every call. The form choice below therefore follows the stored setting, and other
        ' readers of that global see the reloaded value.
        MOD_General.gGeneralConfig = (New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
        ' frm is typed Object so it can hold either form class. Every later member access on it is
        ' late-bound and resolved at run time.
        Dim frm As Object
        ' Only the Version_3_3_CFDI_PAC_2017 setting selects xFEC240012; any other CFDVersion
        ' value builds xFEC240011.
        If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version_3_3_CFDI_PAC_2017 Then
            frm = New xFEC240012()
        Else
            frm = New xFEC240011()
        End If
        If e IsNot Nothing Then
            Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
            If Not String.IsNullOrEmpty(ValorArgumento) Then
                frm.UrlDocumentation = ValorArgumento
            End If
        End If
        If f IsNot Nothing Then
            frm.MdiParent = f
            frm.Show()
        Else
            frm.ShowDialog()
            frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Invoca la forma de importación.
    ''' </summary>
    Public Sub OpenXmlImportForm(ByVal f As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        ' frm is typed Object even though only one form class is built, so UrlDocumentation,
        ' MdiParent and the show calls are resolved late.
        Dim frm As Object = New xFEC590110()
        If e IsNot Nothing Then
            Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
            If Not String.IsNullOrEmpty(ValorArgumento) Then
                frm.UrlDocumentation = ValorArgumento
            End If
        End If
        If f IsNot Nothing Then
            frm.MdiParent = f
            frm.Show()
        Else
            frm.ShowDialog()
            frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Invoca la forma de Comprobante Fiscal Digital de acuerdo a la versión configurada.
    ''' </summary>
    Public Sub OpenCfdVersionForm(ByVal f As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        ' Same reload and choice as OpenCfdInvoiceForm, except that the 3.3 setting builds
        ' xFEC260010. The fallback is the same xFEC240011.
        MOD_General.gGeneralConfig = (New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
        Dim frm As Object
        If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version_3_3_CFDI_PAC_2017 Then
            frm = New xFEC260010()
        Else
            frm = New xFEC240011()
        End If
        If e IsNot Nothing Then
            Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
            If Not String.IsNullOrEmpty(ValorArgumento) Then
                frm.UrlDocumentation = ValorArgumento
            End If
        End If
        If f IsNot Nothing Then
            frm.MdiParent = f
            frm.Show()
        Else
            frm.ShowDialog()
            frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Invoca la forma de resumen.
    ''' </summary>
    Public Sub ShowInvoiceSummary(ByVal f As Form)
        ' Same parent and no-parent handling, with no command-line argument and no exception
        ' handling.
        Dim frm As New xFEC240310
        If f IsNot Nothing Then
            frm.MdiParent = f
            frm.Show()
        Else
            frm.ShowDialog()
            frm.Dispose()
        End If
    End Sub
#End Region

#Region "eBC240012 - Comprobante Fiscal Digital por Internet"

    ''' <summary>
    ''' Invoca la forma de Comprobante Fiscal Digital por Internet 3.3
    ''' </summary>
    ''' <param name="f"></param>
    Public Sub OpenDocumentForm(ByVal f As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        ' Unlike the other form routines, building and showing the form sit inside Try. A failure
        ' here becomes a message box with the exception text rather than reaching the caller.
        Try
            Dim frm = New xFEC220012

            If e IsNot Nothing Then
                Dim ValorArgumento As String = PROCNASA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "b")
                If Not String.IsNullOrEmpty(ValorArgumento) Then
                    ' The same cast as in OpenInvoiceFormWithArgs is used to reach
                    ' UrlDocumentation.
                    CType(frm, WinForms.eBookGeneralRibbonForm).UrlDocumentation = ValorArgumento
                End If
            End If
            If f IsNot Nothing Then
                frm.MdiParent = f
                frm.Show()
            Else
                frm.ShowDialog()
                frm.Dispose()
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.Message)
        End Try

    End Sub

#End Region

#Region "eBC530011 - Catálogo para el Libro de Facturas"
    Public Sub ShowReportForm(ByVal f As Form)
        ' Building and showing the form are guarded as in OpenDocumentForm. The error text is
        ' built with Concat from the Facturak resource, as in the book launchers.
        Try
            Dim frm As New xFEC530011()
            If f IsNot Nothing Then
                frm.MdiParent = f
                frm.Show()
            Else
                frm.ShowDialog()
                frm.Dispose()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Concat(My.Resources.Facturak.PRODCLI_INICIALIZA, ex.Message))
        End Try

    End Sub

#End Region

End Module
