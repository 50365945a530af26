' Sets up how the columns of AAVsitb are labelled, formatted and totalled, and gives check-box
' editors to three of its boolean columns. It also offers two operations on a CLS_ComprobanteInfo.
' IsCfdiCancelled queries the ConsultaCFDI service for the receipt's status.
' SyncInvoiceWithGuardata writes the receipt's cancelled or active state into the project database
' named by the general configuration. The sync records its outcome in the shared fields
' _cancellationApplied and _isImporting rather than in its return value. Every column method looks
' columns up by field name, so each name it uses must already exist in AAVsitb when it runs.
Imports LORVAVEX.MINETRA.Satelites.Facturak

Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Business

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports DevExpress.Data

Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Partial Public NotInheritable Class CfdiComprobanteForm
    Inherits eBookGeneralRibbonForm

#Region "Methods"

    ''' <summary>
    ''' Sets the header text for each field, looking each column up by name and using the result
    ''' directly. EstadoSat and Estado both get the caption "Estado", so their headers read the
    ''' same.
    ''' </summary>
    Private Sub ConfigureColumnCaptions()

        Me.AAVsitb.Columns("Emision").Caption = "Fecha Emisión"
        Me.AAVsitb.Columns("EstadoSat").Caption = "Estado"
        Me.AAVsitb.Columns("Cancelado").Caption = "Cancelado"
        Me.AAVsitb.Columns("Timbrado").Caption = "Foliado"
        Me.AAVsitb.Columns("FolioComprobante").Caption = "Folio"
        Me.AAVsitb.Columns("SerieComprobante").Caption = "Serie"
        Me.AAVsitb.Columns("FormaPago").Caption = "Tipo de Comprobante"
        Me.AAVsitb.Columns("Categoria").Caption = "Categoria"
        Me.AAVsitb.Columns("Origen").Caption = "Origen"
        Me.AAVsitb.Columns("Estado").Caption = "Estado"

        Me.AAVsitb.Columns("UUID").Caption = "UUID"
        Me.AAVsitb.Columns("Razon").Caption = "Cliente"
        Me.AAVsitb.Columns("ReceptorRfc").Caption = "RFC"
        Me.AAVsitb.Columns("Concepto").Caption = "Concepto"
        Me.AAVsitb.Columns("Cuenta").Caption = "Cuenta"

        Me.AAVsitb.Columns("Fecha").Caption = "Fecha Timbrado"
        Me.AAVsitb.Columns("Version").Caption = "Version"
        Me.AAVsitb.Columns("RfcProvCertif").Caption = "Proveedor Certif."
        Me.AAVsitb.Columns("LugarExpedicion").Caption = "Cod. Postal"


        Me.AAVsitb.Columns("Subtotal").Caption = "SubTotal"
        Me.AAVsitb.Columns("Descuento").Caption = "Descuento"
        Me.AAVsitb.Columns("IEPS").Caption = "IEPS"
        Me.AAVsitb.Columns("Iva").Caption = "IVA"

        Me.AAVsitb.Columns("IvaRetenido").Caption = "IVA Retenido"
        Me.AAVsitb.Columns("ISRRetenido").Caption = "ISR Retenido"

        Me.AAVsitb.Columns("Total").Caption = "Total"
        Me.AAVsitb.Columns("Moneda").Caption = "Moneda"
        Me.AAVsitb.Columns("TipoCambio").Caption = "Tipo Cambio"
        Me.AAVsitb.Columns("Mail").Caption = "Correo"
        Me.AAVsitb.Columns("Info").Caption = "Info"
        Me.AAVsitb.Columns("Info2").Caption = "Info2"

        Me.AAVsitb.Columns("EmisorRfc").Caption = "Emisor RFC"
        Me.AAVsitb.Columns("EmisorRegimen").Caption = "Emisor Regimen"
        Me.AAVsitb.Columns("EmisorRazon").Caption = "Nombre Emisor"

        Me.AAVsitb.Columns("ClaveSistema").Caption = "Clave Sistema"
        Me.AAVsitb.Columns("Emisor_LicenceNumber").Caption = "Licencia Emisor"
        Me.AAVsitb.Columns("Plataforma").Caption = "Plataforma"
        Me.AAVsitb.Columns("FormaDePago").Caption = "Forma de Pago"
        Me.AAVsitb.Columns("MetodoDePago").Caption = "Metodo de Pago"

    End Sub

    ''' <summary>
    ''' Only the last assignment to each property takes effect, so Subtotal and Total both end with
    ''' a Sum footer. For example, rows of 1000 and 234.5 show "TOTAL: 1,234.50 " in the footer,
    ''' with separators that follow the current culture.
    ''' </summary>
    Private Sub ConfigureColumnSummaries()
        With Me.AAVsitb

            .Columns("Subtotal").SummaryItem.SummaryType = SummaryItemType.None
            .Columns("Subtotal").SummaryItem.DisplayFormat = "TOTAL: {0:n2} "

            .Columns("Total").SummaryItem.SummaryType = SummaryItemType.None
            .Columns("Total").SummaryItem.DisplayFormat = "TOTAL: {0:n2} "


            .Columns("Subtotal").SummaryItem.SummaryType = SummaryItemType.Sum
            .Columns("Subtotal").SummaryItem.DisplayFormat = "TOTAL: {0:n2} "

            .Columns("Total").SummaryItem.SummaryType = SummaryItemType.Sum
            .Columns("Total").SummaryItem.DisplayFormat = "TOTAL: {0:n2} "

        End With
    End Sub

    ''' <summary>
    ''' Formats money columns with "n2": two decimals and group separators, so 1234.5 displays as
    ''' 1,234.50. Some of these names, such as Saldo, Descto, RetIva and RetISR, are not captioned
    ''' by ConfigureColumnCaptions, so they too must exist in the view.
    ''' </summary>
    Private Sub ConfigureColumnDisplayFormats()

        With Me.AAVsitb
            .Columns("Total").DisplayFormat.FormatType = FormatType.Numeric
            .Columns("Total").DisplayFormat.FormatString = "n2"

            .Columns("Subtotal").DisplayFormat.FormatType = FormatType.Numeric
            .Columns("Subtotal").DisplayFormat.FormatString = "n2"

            .Columns("Saldo").DisplayFormat.FormatType = FormatType.Numeric
            .Columns("Saldo").DisplayFormat.FormatString = "n2"

            .Columns("Iva").DisplayFormat.FormatType = FormatType.Numeric
            .Columns("Iva").DisplayFormat.FormatString = "n2"

            .Columns("Descto").DisplayFormat.FormatType = FormatType.Numeric
            .Columns("Descto").DisplayFormat.FormatString = "n2"

            .Columns("RetIva").DisplayFormat.FormatType = FormatType.Numeric
            .Columns("RetIva").DisplayFormat.FormatString = "n2"

            .Columns("RetISR").DisplayFormat.FormatType = FormatType.Numeric
            .Columns("RetISR").DisplayFormat.FormatString = "n2"

        End With
    End Sub

    Private Sub ApplyCheckEditToFirstColumn()

        ' Add("CheckEdit") creates an editor by its registered name and adds it to the view's
        ' repository. Each of these three methods therefore registers its own separate check
        ' editor.
        Dim objRepositoryItemCheckEdit As RepositoryItemCheckEdit = TryCast(Me.AAVsitb.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)

        objRepositoryItemCheckEdit.PictureChecked = ImageResources._checked
        objRepositoryItemCheckEdit.CheckStyle = CheckStyles.Standard

        ' Assigning the editor makes the EstadoSat cells render and edit as check boxes, using the
        ' checked picture set above.
        With Me.AAVsitb.Columns("EstadoSat")
            .ColumnEdit = objRepositoryItemCheckEdit

            .Caption = TryCast(.Caption, String)
        End With

    End Sub

    Private Sub ApplyCheckEditToSecondColumn()

        Dim objRepositoryItemCheckEdit As RepositoryItemCheckEdit = TryCast(Me.AAVsitb.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)

        objRepositoryItemCheckEdit.PictureChecked = ImageResources._checked
        objRepositoryItemCheckEdit.CheckStyle = CheckStyles.Standard

        ' Same setup as the previous method, applied to the Cancelado column with a new editor
        ' instance.
        With Me.AAVsitb.Columns("Cancelado")
            .ColumnEdit = objRepositoryItemCheckEdit

            .Caption = TryCast(.Caption, String)
        End With

    End Sub

    Private Sub ApplyCheckEditToThirdColumn()

        Dim objRepositoryItemCheckEdit As RepositoryItemCheckEdit = TryCast(Me.AAVsitb.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)

        objRepositoryItemCheckEdit.PictureChecked = ImageResources._checked
        objRepositoryItemCheckEdit.CheckStyle = CheckStyles.Standard

        ' Same setup again, applied to the Timbrado column, which ConfigureColumnCaptions labels
        ' "Foliado".
        With Me.AAVsitb.Columns("Timbrado")
            .ColumnEdit = objRepositoryItemCheckEdit

            .Caption = TryCast(.Caption, String)
        End With

    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the service answers and the reported state is anything other than
    ''' CANCELADO. It returns False for a cancelled receipt, a missing reply, or any exception.
    ''' </summary>
    Public Function IsCfdiCancelled(ByVal oComprobanteInfo As CLS_ComprobanteInfo) As Boolean

        Dim resPac As Boolean = False
        Try
            ' The Using block disposes the service client when the block ends, including when an
            ' exception leaves it early.
            Using receptor As New ConsultaCFDI.ConsultaCFDIServiceClient

                ' Builds the query with issuer RFC, receiver RFC, total and UUID. The total is
                ' padded to ten integer digits and six decimals, so 1234.5 becomes
                ' 0000001234.500000.
                Dim expr As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", oComprobanteInfo.EmisorRFC, oComprobanteInfo.ReceptorRfc, Convert.ToDecimal(oComprobanteInfo.Total).ToString("0000000000.000000"), oComprobanteInfo.UUID.ToString.Trim)

                Dim acuse As ConsultaCFDI.Acuse = receptor.Consulta(expr)

                If Not acuse Is Nothing Then
                    ' The state is trimmed and upper-cased before comparing, so " cancelado " also
                    ' counts as cancelled.
                    If acuse.Estado.Trim.ToUpper = "CANCELADO" Then
                        resPac = False
                    Else
                        resPac = True
                    End If
                End If

            End Using

        Catch ex As Exception
            ' Errors are shown to the user instead of rethrown, and the result stays at its
            ' initial False.
            MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

        Return resPac

    End Function

    ''' <summary>
    ''' Always returns 0. Callers learn what happened from _cancellationApplied and _isImporting.
    ''' </summary>
    Public Function SyncInvoiceWithGuardata(ByVal oComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Dim sConecctionString As String

        ' Both flags are reset first, so any early return or skipped branch leaves them False.
        _cancellationApplied = False
        _isImporting = False

        Dim _LoadGeneralConfigurationInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion


        If Not _LoadGeneralConfigurationInfo Is Nothing Then

            ' Nothing is synced unless a project id greater than zero is configured and automatic
            ' sending is enabled.
            If _LoadGeneralConfigurationInfo.IdGuardataProject > 0 AndAlso _LoadGeneralConfigurationInfo.IsAutomaticSending2Guardata Then

                Dim oProjectInfo As CLS_ProjectInfo
                Dim guardata As CLS_LicenseServiceProxy = New CLS_LicenseServiceProxy
                ' LicenseServiceActive is called on the proxy before the proxy is asked for a
                ' project.
                guardata.LicenseServiceActive()

                ' Looks for the project locally first and falls back to the license service proxy.
                ' If both return Nothing, the method exits with both flags still False.
                oProjectInfo = New CLS_Project().GetProjectFromSys(_LoadGeneralConfigurationInfo.IdGuardataProject)

                If oProjectInfo Is Nothing Then oProjectInfo = guardata.GetProject(_LoadGeneralConfigurationInfo.IdGuardataProject)
                If oProjectInfo Is Nothing Then Return 0


                ' The target database connection comes entirely from the project record's server,
                ' user, password and database fields.
                sConecctionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString( _
                                                                              oProjectInfo.EbookServer, _
                                                                               oProjectInfo.EbookUser, _
                                                                                 oProjectInfo.EbookPassword, _
                                                                                oProjectInfo.EbookDatabase)

                Dim _Interface2Guardata As Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore = New Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore
                Dim _Interface2Guardata_ As eFacturasWinForms.CLS_Interface2Guardata = New eFacturasWinForms.CLS_Interface2Guardata

                Dim retID As Integer = 0


                Try

                    Dim gMaestraBAL As Business.CLS_gMaestraBAL = New Business.CLS_gMaestraBAL
                    Dim _gMaestraInfo As Entity.CLS_gMaestraInfo = New Entity.CLS_gMaestraInfo

                    ' Looks up the receipt by UUID in the project database. An ID greater than
                    ' zero means a record already exists there.
                    _gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(oComprobanteInfo.UUID, sConecctionString)


                    ' For an existing record, the Cancelado flag and the Informacion text are
                    ' updated in place and saved. A log entry is then pushed, using the record's
                    ' serie and folio in its text.
                    If Not _gMaestraInfo Is Nothing AndAlso _gMaestraInfo.ID > 0 Then

                        If oComprobanteInfo.IsCancelled Then

                            _gMaestraInfo.Cancelado = True
                            _gMaestraInfo.Informacion = "Cancelación Vigente"
                            gMaestraBAL.Save(_gMaestraInfo, , , sConecctionString)


                            Business.CLS_BitacoraBAL.PushBitacora("CFDI - Cancelación", _
                                                  String.Format("El comprobante {0}-{1} ha sido Cancelado", _
                                                                _gMaestraInfo.Serie, _
                                                                _gMaestraInfo.Folio), , , "Ok", _
                                                          _gMaestraInfo.Origen)


                            _cancellationApplied = True


                        Else

                            _gMaestraInfo.Cancelado = False
                            _gMaestraInfo.Informacion = "Registro Vigente"
                            gMaestraBAL.Save(_gMaestraInfo, , , sConecctionString)


                            Business.CLS_BitacoraBAL.PushBitacora("CFDI - Registro Vigente", _
                                                  String.Format("El comprobante {0}-{1} ha sido marcado cómo Vigente", _
                                                                _gMaestraInfo.Serie, _
                                                                _gMaestraInfo.Folio), , , "Reactivar", _
                                                          _gMaestraInfo.Origen)


                            _cancellationApplied = False

                        End If


                    Else
                        ' With no existing record, the receipt is handed to StartCancelacion or
                        ' StartImportation, depending on IsCancelled. AAVsita and retID are passed
                        ' through to that call.
                        If oComprobanteInfo.IsCancelled Then

                            _Interface2Guardata_.StartCancelacion(oComprobanteInfo.UUID, sConecctionString, Me.AAVsita, "Usuario menú CFDI", retID)

                            _cancellationApplied = True
                        Else

                            _Interface2Guardata_.StartImportation(oComprobanteInfo.UUID, sConecctionString, Me.AAVsita, "Usuario menú CFDI", retID)


                            _cancellationApplied = False
                        End If
                    End If


                    ' Reached only when the chosen branch finishes without throwing. If an
                    ' exception occurs, _isImporting stays False, though _cancellationApplied may
                    ' already have been set.
                    _isImporting = True


                Catch ex As Exception

                    ' Exceptions during the database work are shown to the user and swallowed, so
                    ' the method still returns 0.
                    MessageBox.Show(ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End Try


            End If


        End If

        Return 0

    End Function


End Class
