' Launches the invoicing module's forms and administrative routines from one shared module. It
' covers building addenda book structures after a confirmation, choosing an addenda and sending it
' to its verification routine, and a single-instance start guarded by a named mutex. It also shows
' a warning when folio consumption crosses a threshold. InitializeSystemConfig sets
' gSystemConfig.TempDirectory, which both ExportInvoiceReportToPdf and ExportDataSetToXml use to
' build their output paths, so it has to run before them. The report export rebuilds a DevExpress
' layout from text stored with the voucher type and binds it to the report info. The private
' checks catch their own exceptions, show them in a message box and then return False.
Imports System.IO
Imports System.Xml.Serialization
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting.Drawing
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Partial Friend Module FormLauncher

    ''' <summary>
    ''' Asks for confirmation, then gets this addenda's book structure for the currently configured
    ''' book id and passes it to CLS_Book.VerifyBookStruct. The success message appears whenever
    ''' that call returns, whatever it leaves in lVerified. Exceptions are shown to the user and not
    ''' propagated.
    ''' </summary>
    Public Sub VerifyLiverpoolStructure()
        Try
            ' Any answer other than Yes skips the structure work and shows only the cancellation
            ' notice, so no book is touched.
            If MessageBox.Show("Esta opcion solo se debe usar a peticion de la Administracion. ¿Desea continura?", _
                               String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' The book id is read from BookConfigProvider at call time, so the structure
                ' targets whichever book is configured when the option runs.
                Dim lStruct As eBook.BusinessLayer.CLS_BookStructure = Addendas.CLS_AddendaLiverpoolBAL.GetBookStructure(BookConfigProvider.GetBookId())
                Dim lVerified As Boolean = False
                Dim BERL As New eBook.BusinessLayer.CLS_Book
                BERL.VerifyBookStruct(lStruct, lVerified)

                MessageBox.Show("Se genero el estructura de la addenda Liberpool en el bool de tipos", "Generar libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Se cancelo la generacion estructura de la addenda Liberpool en el bool de tipos")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Hubo un error al crear la estructura: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same confirm-then-verify flow as the routine above, with the structure taken from a
    ''' different addenda business class. ShowAddendaSelector reaches it through its own enum case.
    ''' </summary>
    Public Sub SessionContext()
        Try
            If MessageBox.Show("Esta opcion solo se debe usar a peticion de la Administracion. ¿Desea continura?", _
                               String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                Dim lStruct As eBook.BusinessLayer.CLS_BookStructure = Addendas.CLS_AddendaAHMSABAL.GetBookStructure(BookConfigProvider.GetBookId())
                Dim lVerified As Boolean = False
                Dim BERL As New eBook.BusinessLayer.CLS_Book
                BERL.VerifyBookStruct(lStruct, lVerified)

                MessageBox.Show("Se genero el estructura de la addenda AHMSA en el bool de tipos", "Generar libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Se cancelo la generacion estructura de la addenda AHMSA en el bool de tipos")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Hubo un error al crear la estructura: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Third copy of the confirm-then-verify flow, so a change to one of these three routines
    ''' usually belongs in all of them.
    ''' </summary>
    Public Sub VerifyWellarioStructure()
        Try
            If MessageBox.Show("Esta opcion solo se debe usar a peticion de la Administracion. ¿Desea continura?", _
                               String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' Same flow as the Liverpool structure, using the Wellario layout.
                Dim lStruct As eBook.BusinessLayer.CLS_BookStructure = Addendas.CLS_AddendaWellarioBAL.GetBookStructure(BookConfigProvider.GetBookId())
                Dim lVerified As Boolean = False
                Dim BERL As New eBook.BusinessLayer.CLS_Book
                BERL.VerifyBookStruct(lStruct, lVerified)

                MessageBox.Show("Se genero el estructura de la addenda Wellario en el bool de tipos", "Generar libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Se cancelo la generacion estructura de la addenda Wellario en el bool de tipos")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Hubo un error al crear la estructura: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Fills a mandatory combo with the addenda enum's member names and runs the matching
    ''' verification routine for the choice. The choice is turned back into an enum value by casting
    ''' SelectedIndex, which relies on the enum's values running 0, 1, 2 in declaration order. For
    ''' example, picking the third name gives index 2, which becomes the member whose value is 2.
    ''' </summary>
    Public Sub ShowAddendaSelector(ByVal pForm As Form)
        Try
            Using lSelector As New LORVAVEX.EVRERA.Forms.Generic.xFrmSimpleComboSelector
                With lSelector

                    .InstructionsLabelControl.Text = "Especifique la addenda que desea asociar al documento"
                    .LabelControl.Text = "Addenda"
                    .IsMandatory = True

                    ' GetNames returns the names in value order, which is the same order the cast
                    ' below assumes.
                    Dim lList As String() = [Enum].GetNames(GetType(CLS_AddendaInfo.eAddenda))
                    If lList IsNot Nothing Then
                        If lList.Length > 0 Then
                            For Each item As String In lList
                                .ComboBoxEdit.Properties.Items.Add(item)
                            Next
                            ' Preselecting the first entry means an OK answer always carries a
                            ' valid index.
                            .ComboBoxEdit.SelectedIndex = 0

                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                ' Several members share one routine. Only the first two targets
                                ' receive pForm as a parent; the others run without one.
                                Select Case CType(.ComboBoxEdit.SelectedIndex, CLS_AddendaInfo.eAddenda)
                                    Case Is = CLS_AddendaInfo.eAddenda.DalvolioReverse, CLS_AddendaInfo.eAddenda.DalvolioConsolidado, CLS_AddendaInfo.eAddenda.DalvolioPieDeCamion

                                        VerifyDalvolioAddenda(pForm)

                                    Case Is = CLS_AddendaInfo.eAddenda.Jalvavia
                                        VerifyJalvaviaAddenda(pForm)
                                    Case Is = CLS_AddendaInfo.eAddenda.Oxxo
                                        VerifyOxxoAddenda()
                                    Case Is = CLS_AddendaInfo.eAddenda.Comex
                                        VerifyComexAddenda()
                                    Case Is = CLS_AddendaInfo.eAddenda.Volkswagen
                                        VerifyVolkswagenAddenda()
                                    Case Is = CLS_AddendaInfo.eAddenda.Superneto
                                        VerifySupernetoAddenda()
                                    Case Is = CLS_AddendaInfo.eAddenda.Qualitas
                                        VerifyQualitasAddenda()
                                    Case Is = CLS_AddendaInfo.eAddenda.ArcelorMittal
                                        VerifyArcelorMittalAddenda()
                                    Case Is = CLS_AddendaInfo.eAddenda.Wellario
                                        VerifyWellarioStructure()
                                    Case Is = CLS_AddendaInfo.eAddenda.Liverpool
                                        VerifyLiverpoolStructure()
                                    Case Is = CLS_AddendaInfo.eAddenda.AHMSA
                                        SessionContext()
                                    ' Enum members with no routine listed here fall through to
                                    ' this branch, which only shows an empty message box.
                                    Case Else
                                        MessageBox.Show(String.Empty)
                                End Select
                            End If
                        End If
                    End If
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("Hubo un error al intentar abrir la cctnea de factura: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' With a parent form the window opens as a non-modal MDI child and the call returns at once.
    ''' Without one it opens modally and the call blocks until the window closes.
    ''' </summary>
    Public Sub OpenFacturasForm(ByVal pForm As Form)
        Dim lFrm As New xFEC1000110
        If pForm IsNot Nothing Then
            lFrm.MdiParent = pForm
            lFrm.Show()
        Else
            lFrm.ShowDialog()
        End If
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Sub RunSingleInstance(ByVal pForm As Form)
        Dim lCurrentProcess As Process = Nothing
        Dim lMutexName As String

        Try
            lCurrentProcess = Process.GetCurrentProcess()
            ' The mutex name joins the project code, the process name and the form name. Different
            ' forms or projects therefore get different names and can run side by side, while
            ' launching the same form of the same project again finds the name already taken.
            lMutexName = String.Format("{0}{1}{2}", _
                                       LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode, lCurrentProcess.ProcessName, pForm.Name)

            Dim lAllowCreateNew As Boolean = True
            ' lAllowCreateNew comes back True only when this call created the mutex. Because
            ' Application.Run blocks inside the Using block, the handle, and with it the name,
            ' stays held until the main form's message loop ends.
            Using lMutex As New Threading.Mutex(True, lMutexName, lAllowCreateNew)
                If lAllowCreateNew Then
                    Application.Run(pForm)
                Else
                    MessageBox.Show(String.Format("La forma |{0}| ya se encuentra en ejecucion. ({1})", _
                                                  pForm.Name, pForm.Text), _
                                                  "Validacion",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("Hubo un error al tratar de cargar el formulario principal |{0}|", ex.Message), _
                            "Error",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' Maps the caption chosen in SelectionForm to a show routine by exact text match. A cancelled
    ''' dialog or a caption not listed here does nothing.
    ''' </summary>
    Public Sub RunSelectedAction()
        Dim lSelector As New SelectionForm
        lSelector.ShowDialog()

        If lSelector.DialogResult = Windows.Forms.DialogResult.OK Then
            Select Case lSelector.SelectedOption
                Case "Clientes"
                    ShowStandardForm(Nothing)
                Case "Empresas"
                    ShowCustomerForm(Nothing)
                Case "Series"
                    ShowSeriesForm(Nothing)
                Case "Admin de Certificados"
                    ShowFec101010(Nothing)
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Gets the consumed-folio percentage of each series and opens a warning form if any of them is
    ''' 80 or more. For example, series at 45 and 82 trigger it, while a single series at 79 does
    ''' not.
    ''' </summary>
    Public Sub ShowConsumedFoliosWarning()
        Dim lDic As Hashtable = New CLS_SerieBAL().GetPorcentajeFoliosConsumidos
        If lDic IsNot Nothing Then
            If lDic.Keys.Count > 0 Then
                Dim lCont As Integer
                Dim lEncontroMinimo As Boolean = False
                'solo necesitamos 1 que cumpla para lanzar la alerta
                For lCont = 0 To lDic.Keys.Count - 1
                    ' CInt converts the stored value before the comparison; if a value were
                    ' fractional it would be rounded first, so 79.6 would count as 80.
                    If CInt(lDic.Item(lDic.Keys(lCont))) >= 80 Then
                        lEncontroMinimo = True
                        Exit For
                    End If
                Next
                If lEncontroMinimo Then
                    ' The general configuration is loaded on first need and kept in the shared
                    ' global, so later callers reuse the same object.
                    If IsNothing(gGeneralConfig) Then
                        gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                    End If
                    ' The warning form depends on the configured CFD version: only the 4.0 value
                    ' opens xFEC260010, and every other version opens xFEC240011.
                    If gGeneralConfig.CFDVersion = eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version_4_0_CFDI_PAC_2022 Then
                        Using lFrm As New xFEC260010
                            lFrm.ShowDialog()
                        End Using
                    Else
                        Using lFrm As New xFEC240011
                            lFrm.ShowDialog()
                        End Using
                    End If

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Must run before the exports in this module, which build file paths from TempDirectory. That
    ''' path ends in a backslash, so file names can be appended to it directly.
    ''' </summary>
    Public Sub InitializeSystemConfig()
        Try
            gSystemConfig.ModuleName = "ING321"
            gSystemConfig.ApplicationDirectory = String.Format("{0}", Application.StartupPath)
            gSystemConfig.TempDirectory = gSystemConfig.ApplicationDirectory & "\_tmp\"
        Catch ex As Exception
            MessageBox.Show(String.Format("Existe un error al intentar cargar las rutas del programa: {0}", ex.Message))
        End Try
    End Sub

#Region "Reportes"
    ' ''hace el render en un reporte del E-Booking
    Public Function ExportInvoiceReportToPdf(ByVal pReportInfo As CLS_InformeInfo) As String
        ' Stays empty unless a PDF is actually exported, so a voucher type without a stored
        ' layout, or any exception, makes the function return an empty string.
        Dim lReturn As String = String.Empty
        Dim lFileName As String = String.Empty
        Try
            '3.-Deserializar reporte y recuperar
            If pReportInfo.TipoComprobante.Report IsNot Nothing AndAlso pReportInfo.TipoComprobante.Report <> String.Empty Then
                ' The layout text goes through a StreamWriter into a memory stream, then is
                ' flushed and rewound. Without Flush the buffered text might not reach the stream,
                ' and without resetting Position, FromStream would start reading at the end.
                Using lStream As New StreamWriter(New MemoryStream)
                    lStream.Write(pReportInfo.TipoComprobante.Report)
                    lStream.Flush()
                    lStream.BaseStream.Position = 0
                    Dim lRep As XtraReport = XtraReport.FromStream(lStream.BaseStream, True)
                    ' Cancelled vouchers get a "CANCELADO" watermark; all others have the text
                    ' cleared, so a watermark saved inside the layout never shows on a valid
                    ' voucher.
                    If pReportInfo.Comprobante.IsCancelled Then
                        CType(lRep.Watermark, PageWatermark).Text = "CANCELADO"
                    Else
                        CType(lRep.Watermark, PageWatermark).Text = String.Empty
                    End If

                    '5.-Generamos el contenido del reporte 
                    Dim lbs As New BindingSource
                    ' Wrapping the report info in a BindingSource lets the layout's bindings
                    ' resolve against its properties, such as Comprobante and TipoComprobante.
                    lbs.DataSource = pReportInfo

                    '6.-Generamos el archivo temporal a exportar
                    lFileName = String.Format("{0}{1}{2}_{3}", _
                                              gSystemConfig.TempDirectory, _
                                              pReportInfo.Comprobante.FolioSeries.Trim, _
                                              pReportInfo.Comprobante.FolioNumber.ToString, _
                                              Format(Now, "yyyyMMMddhhmmss"))
                    ' The file name is the temp folder followed by the trimmed series, the folio
                    ' and a timestamp, with no separator between series and folio. For example,
                    ' series "A " and folio 15 give "…\_tmp\A15_" plus the timestamp. Only the
                    ' export call adds ".pdf".
                    lRep.DataSource = lbs
                    lRep.ExportToPdf(lFileName + ".pdf")

                End Using

            End If

            ' The returned path has no ".pdf" extension, so callers that open the file must append
            ' it themselves.
            lReturn = lFileName
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return lReturn
    End Function
#End Region

    ''' <summary>
    ''' Builds a DataSet named "SADF" from four table schemas taken from the business classes, each
    ''' renamed to the element name the XML will use. It adds sample rows, writes the set to
    ''' _test.xml in the temp folder and returns it. On any failure it shows the message and returns
    ''' Nothing.
    ''' </summary>
    Public Function ExportDataSetToXml() As DataSet
        Dim lReturn As DataSet = Nothing

        Dim lTableCompania As DataTable
        Dim lTableComprobante As DataTable
        Dim lTableOperacion As DataTable
        Dim lTableOperacionDetalle As DataTable
        Dim lDs As DataSet

        Dim lRow As DataRow

        Dim lFile As String

        Dim lCompaniaBAL As New CLS_CompaniaBAL
        Dim lComprobanteBAL As New CLS_ComprobanteBAL
        Dim lOperacionBAL As New CLS_OperacionBAL

        Try
            lTableCompania = lCompaniaBAL.GetCompaniaTableSchema
            lTableCompania.TableName = "EMISOR"

            lTableComprobante = lComprobanteBAL.GetComprobanteTableSchema
            lTableComprobante.TableName = "CFDI_COMPROBANTE"

            lTableOperacion = lOperacionBAL.GetOperacionTableSchema
            lTableOperacion.TableName = "CFDI_OPERACION"

            lTableOperacionDetalle = lOperacionBAL.GetOperacionDetailTableSchema
            lTableOperacionDetalle.TableName = "CFDI_OPERACIONDETALLE"

            lDs = New DataSet("SADF")
            ' All four tables must be in the DataSet before rows are added, so that WriteXml emits
            ' each one under its new name.
            lDs.Tables.AddRange(New DataTable() {lTableCompania, lTableComprobante, lTableOperacion, lTableOperacionDetalle})

            'llenamos con una compañia
            lRow = CreateSampleRow(lTableCompania)
            lTableCompania.Rows.Add(lRow)

            lRow = CreateSampleRow(lTableComprobante)
            lTableComprobante.Rows.Add(lRow)

            lRow = CreateSampleRow(lTableOperacion)
            lTableOperacion.Rows.Add(lRow)

            ' The detail table gets two rows to show more than one line per operation.
            ' CreateSampleRow numbers them 1 and 2, because the first row is added before the
            ' second is built.
            lTableOperacionDetalle.Rows.Add(CreateSampleRow(lTableOperacionDetalle))
            lTableOperacionDetalle.Rows.Add(CreateSampleRow(lTableOperacionDetalle))

            ' The folder is created when missing, so WriteXml does not fail on a machine where
            ' _tmp has never been made.
            If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If
            ' TempDirectory already ends in a separator, so this gives a path ending in
            ' "\_tmp\_test.xml".
            lFile = String.Format("{0}_test.xml", gSystemConfig.TempDirectory)
            lDs.WriteXml(lFile)
            lReturn = lDs
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return lReturn
    End Function

    ''' <summary>
    ''' Builds a placeholder row based on each column's type. Strings get the column name, Integer
    ''' and Decimal get the row's 1-based position (current row count + 1), Booleans get False and
    ''' DateTime gets Now; columns of other types keep their default. The row is not added to the
    ''' table, so the caller must add it before the next call, or the number repeats.
    ''' </summary>
    Private Function CreateSampleRow(ByVal pTable As DataTable) As DataRow
        Dim lRow As DataRow = Nothing
        Dim lCont As Integer

        If pTable IsNot Nothing Then
            lCont = pTable.Rows.Count + 1
            lRow = pTable.NewRow
            For Each lColumn As DataColumn In pTable.Columns
                If lColumn.ColumnName = "amount" Then
                    MessageBox.Show("aqui")
                End If
                If lColumn.DataType Is GetType(String) Then
                    lRow(lColumn.ColumnName) = lColumn.ColumnName
                ElseIf lColumn.DataType Is GetType(Integer) Then
                    lRow(lColumn.ColumnName) = lCont
                ElseIf lColumn.DataType Is GetType(Decimal) Then
                    lRow(lColumn.ColumnName) = lCont
                ElseIf lColumn.DataType Is GetType(Boolean) Then
                    lRow(lColumn.ColumnName) = False
                ElseIf lColumn.DataType Is GetType(DateTime) Then
                    lRow(lColumn.ColumnName) = Now
                End If
            Next
        End If
        ' Returns Nothing when no table is passed.
        Return lRow
    End Function

    Private Sub SerializeCompania(ByVal pObjParaSerializar As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo)
        ' Serializar
        Dim writer As New StringWriter()
        Dim lXMLSerializer As New XmlSerializer(GetType(eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo))
        lXMLSerializer.Serialize(writer, pObjParaSerializar)
    End Sub

    ''' <summary>
    ''' Looks up the certificate that is active for pDate, but judges expiry against today's date.
    ''' For example, ValidTo four months ahead returns True silently, ValidTo within two months
    ''' warns and then returns True, and ValidTo before today warns and returns False. No active
    ''' certificate, or an exception, also gives False.
    ''' </summary>
    Private Function CheckCertificateValidity(ByVal pDate As DateTime) As Boolean
        Dim lReturn As Boolean

        Try
            '3.5.-Validamos que tenga un certificado Vigente
            Dim lCertificado As CLS_CertificadoInfo = New CLS_CertificadoBAL().GetCertificadoActivo(pDate)
            If lCertificado IsNot Nothing Then
                Dim dToday As Date
                dToday = Now
                If lCertificado.ValidTo.Date >= dToday.Date Then
                    dToday = Now
                    ' DateDiff with DateInterval.Month counts month boundaries crossed, not
                    ' elapsed days. From the last day of one month to the first day of the month
                    ' after next counts as 2, even though little more than a month passes.
                    If DateDiff(DateInterval.Month, dToday.Date, lCertificado.ValidTo) <= 2 Then
                        MessageBox.Show("El certificado esta proximo a caducar",
                                        "Caducidad", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        lReturn = True
                    Else
                        lReturn = True
                    End If
                Else
                    ' caso contrario indicamos que se debe validar dicho certificado
                    MessageBox.Show("Su certificado se ha vencido, este debe validarse verificando la fecha del sistema y la del certificado.",
                                    "Alerta al usuario", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    lReturn = False
                End If

            Else
                MessageBox.Show("El certificado debe validarse verificando la fecha del sistema y la del certificado.",
                                "Alerta al usuario", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                lReturn = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return lReturn
    End Function

    ''' <summary>
    ''' True when GetSeries yields at least one series. An empty list, Nothing, or an exception
    ''' gives False after a message.
    ''' </summary>
    Private Function HasSeries() As Boolean
        Dim lReturn As Boolean

        Try
            'verificamos que haya series Activas
            Dim GlobalSeries As List(Of CLS_SerieInfo) = New CLS_SerieBAL().GetSeries
            If GlobalSeries IsNot Nothing AndAlso GlobalSeries.Count > 0 Then
                lReturn = True
            Else
                MessageBox.Show("Necesita dar de alta al menos 1 serie para poder emitir facturas.",
                                "Advertencia",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                lReturn = False
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Hubo un error al tratar de verificar si hay series disponibles en el sistema: {0}", ex.Message))
        End Try
        Return lReturn
    End Function

    ''' <summary>
    ''' Returns False only for the 2.2 CFD version. A missing configuration counts as allowed, and
    ''' an exception leaves the result False after the message.
    ''' </summary>
    Private Function IsCfdVersionAllowed() As Boolean
        Dim lReturn As Boolean

        Try
            Dim lConfigGeneral As eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = _
                New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
            If lConfigGeneral IsNot Nothing Then
                If lConfigGeneral.CFDVersion = eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.Version_2_2_CFD_2012 Then
                    MessageBox.Show("No se puede emitir facturas en la versión 2.2.",
                                    "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    lReturn = False
                Else
                    lReturn = True
                End If
            Else
                lReturn = True
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Hubo un error al tratar de verificar si hay series disponibles en el sistema: {0}", ex.Message))
        End Try
        Return lReturn
    End Function

End Module
