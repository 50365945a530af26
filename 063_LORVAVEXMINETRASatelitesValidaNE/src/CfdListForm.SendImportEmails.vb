Imports CrystalDecisions.Shared
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public NotInheritable Class CfdListForm
    Inherits eBookGeneralRibbonForm

#Region "Evento comentario"

    Private Sub OnEditCommentClick(sender As Object, e As ItemClickEventArgs)

        If _invoiceSelection.SelectedCount <> 1 Then
            MessageBox.Show("Seleccione un comprobante")
            Exit Sub
        End If

        Try
            Dim comentario As String = String.Empty
            If CLS_Prompt.Show("Añadir Comentario", "Añadir Comentario", comentario) = System.Windows.Forms.DialogResult.OK Then

                Dim bal As New CLS_ComprobanteBAL()
                bal.ConnectionString = CONFIG.SystemConnectionString

                Dim oid As Object = TryCast(_invoiceSelection.GetSelectedRow(0), DataRowView).Item("Id")

                bal.UpdateComentario("Comprobantes", CInt(oid), comentario)

                TryCast(_invoiceSelection.GetSelectedRow(0), DataRowView).Item("Comentario") = comentario

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

#End Region

    Private Sub OnPreviewPdfClick(sender As Object, e As ItemClickEventArgs)
        Try
            If _invoiceSelection.SelectedCount = 0 Then
                MessageBox.Show("Seleccione uno o más comprobantes.")
                Return
            End If

            If _invoiceSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Seleccionaste más de un {0}, solo puedes visualizar o seleccionar una {0} a la vez.", "Comprobante"), "Validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _invoiceSelection.ClearSelection()
                Return
            End If

            If _invoiceSelection.SelectedCount > 0 Then

                Dim compid As Integer = CInt(TryCast(_invoiceSelection.GetSelectedRow(0), DataRowView).Item("Id"))
                '' obtener libroid
                Dim BookId As Integer = New CLS_Book().GetId("Comprobantes")
                Dim serie As String = TryCast(_invoiceSelection.GetSelectedRow(0), DataRowView).Item("Serie").ToString()

                Dim facturaBAL As New CLS_ComprobanteBAL()
                Dim comprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo() With {.Id = compid, .ComprobanteBookId = BookId, .FolioSeries = serie}
                comprobante = facturaBAL.GetComprobante(comprobante)

                If comprobante IsNot Nothing Then

                    comprobante.FolioSeries = String.Empty

                    If Not New CLS_FileFieldAttachmentBAL().GetFileName(comprobante.OperationBookId, "xml", comprobante.OperationId, "reference").Trim() = String.Empty Then
                        'exporta PDF
                        CLS_FacturaPreview.ShowPreviewPDF2(comprobante, False)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("No es posible abrir la ubicación de la imagen comprobante.{0}Contacte al administrador si el problema persiste.", ex.Message))
            _invoiceSelection.ClearSelection()
        End Try
    End Sub

    ''' <summary>
    ''' Envio de comprobante por email
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnSendImportEmailsClick(sender As Object, e As ItemClickEventArgs)
        Try

            Dim importCFDBAL As New CLS_ImportCFDBAL()
            Dim CSinCorreo As Integer = 0
            Dim CID As Integer = 0
            Dim Comentario As String = String.Empty

            If _invoiceSelection.SelectedCount = 0 Then
                MessageBox.Show("Seleccione uno o más cliente para exportar a Excel", "Validación")
                Return
            End If

            For i As Integer = 0 To _invoiceSelection.SelectedCount - 1
                If Not IsDBNull(DirectCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("UUID")) Then
                    Comentario = TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("UUID").ToString()

                    '' obtener listad de UUIDs
                    Dim TablaImportCFDXML_Comprobantes = CLS_ImportCFDBAL.GetImportCFDXMLTableByUUID(Comentario)
                    If TablaImportCFDXML_Comprobantes.Rows.Count < 1 Then
                        CID += 1
                        Continue For
                    End If

                    ''Obtener los UUIDs
                    Dim drCFDResults As DataRow() = TablaImportCFDXML_Comprobantes.Select(String.Format("UUID='{0}'", Comentario.Replace("'", "''")), String.Empty, DataViewRowState.CurrentRows)

                    '' obtener info de compania
                    Dim host As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                    Dim clientConfig As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
                    Dim supplier As New CLS_SupplierBAL()
                    Dim emailSupplier As String = TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("EmailSupplier").ToString()
                    Dim RFCSupplier As String = TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("RFCSupplier").ToString()
                    Dim Comprobante As String = TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("Serie").ToString()
                    Dim Folio As String = TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("Folio").ToString()

                    Dim template As CLS_EmailTemplateInfo = New CLS_EmailTemplate().GetEmailTemplate("RecepcionCFDEmail")
                    If Not String.IsNullOrEmpty(emailSupplier) Then
                        Dim lista As String = TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("Mails").ToString()
                        If template IsNot Nothing AndAlso template.Id > 0 AndAlso Not String.IsNullOrEmpty(lista) Then
                            Dim strArray = Split(lista, ";")

                            Dim listacorreos As New List(Of String)

                            If strArray IsNot Nothing AndAlso strArray.Length > 0 Then
                                For Each correo In strArray
                                    listacorreos.Add(correo)
                                Next

                                Dim provider = New EndUserSupplier()
                                Dim cuSupplier = New CLS_ContactUserInfo()
                                If Not String.IsNullOrEmpty(CStr(If(IsDBNull(TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("ClaveSupplier")), String.Empty, TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("ClaveSupplier")))) Then
                                    cuSupplier = provider.GetContactInfoByClaveSupplier(CInt(TryCast(_invoiceSelection.GetSelectedRow(i), DataRowView).Item("ClaveSupplier").ToString().Trim()))
                                Else
                                    cuSupplier = Nothing
                                End If

                                template.Body = template.Body.Replace("[%Facturas%]", importCFDBAL.CreateHTMLResultBody(drCFDResults)).Replace("[%NombreProveedor%]", host.RazonSocial)
                                template.Body = template.Body.Replace("[%RFCProvider%]", RFCSupplier)
                                template.Body = template.Body.Replace("[%NameSupplier%]", emailSupplier)

                                template.Body = template.Body.Replace("[%Folio%]", Folio)
                                template.Body = template.Body.Replace("[%Comprobante%]", Comprobante)

                                template.Subject = template.Subject.Replace("[%Folio%]", Folio)
                                template.Subject = template.Subject.Replace("[%Comprobante%]", Comprobante)

                                If Not IsNothing(cuSupplier) Then
                                    template.Body = template.Body.Replace("[%UsuarioCliente%]", cuSupplier.UserName)
                                    template.Body = template.Body.Replace("[%PasswordCliente%]", cuSupplier.Password)
                                Else
                                    template.Body = template.Body.Replace("[%UsuarioCliente%]", String.Empty)
                                    template.Body = template.Body.Replace("[%PasswordCliente%]", String.Empty)
                                End If

                                '' obtener reporte
                                Dim attachments As New List(Of String)()

                                Try
                                    Dim reportBAL As New CLS_ReportBAL()
                                    Dim info As CLS_ReportInfo = reportBAL.GetReport("CFDPDFPrint")

                                    '' colocar parametros al reporte
                                    Dim parameters As New Hashtable()
                                    parameters.Add("@Titulo", emailSupplier)
                                    parameters.Add("@Folio", Comentario)

                                    '' obtener carpeta export
                                    Dim path As String = String.Format("{0}\Adjuntos", Application.StartupPath)
                                    If Not IO.Directory.Exists(path) Then
                                        IO.Directory.CreateDirectory(path)
                                    End If

                                    Dim rptPath As String = reportBAL.GetRPTFilePath(path, info.Id)

                                    Dim padjuntoPath As String = String.Format("ComprobantePDF_{0}", Comentario)

                                    '' crear archivo
                                    Dim filePath As String = String.Format("{0}\{1}.pdf", path, padjuntoPath)

                                    '' generar y exportar el reporte a PDF
                                    Using report = CLS_Report.LoadRPT(rptPath, parameters, CONFIG.SystemConnectionString)
                                        report.ExportToDisk(ExportFormatType.PortableDocFormat, filePath)
                                    End Using

                                    '' envio de archivo
                                    attachments.Add(filePath)

                                Catch ex As Exception
                                    '' ok
                                End Try

                                Dim eConfig As CLS_EstuderConfigurationInfo = clientConfig
                                If attachments.Count > 0 Then
                                    CLS_Email.SendEmailMessage(eConfig.SmtpServer, eConfig.SmtpPort, eConfig.SmtpLogin, eConfig.SmtpPass, eConfig.SmtpLogin, String.Format("{0}- Aviso de Generación de CFDI", host.NombreComercial), listacorreos, template.Subject, template.Body, False, True, attachments, eConfig.SmtpSSL)
                                Else
                                    CLS_Email.SendEmailMessage(eConfig.SmtpServer, eConfig.SmtpPort, eConfig.SmtpLogin, eConfig.SmtpPass, eConfig.SmtpLogin, String.Format("{0}- Aviso de Generación de CFDI", host.NombreComercial), listacorreos, template.Subject, template.Body, False, True, Nothing, eConfig.SmtpSSL)
                                End If

                                eConfig = Nothing

                                '' eliminar los archivos adjuntos
                                Try
                                    For Each attch In attachments
                                        IO.File.Delete(attch)
                                    Next
                                Catch ex As Exception
                                    '' ok
                                End Try

                                CSinCorreo += 1
                            End If
                        End If
                    End If
                End If
            Next
            If Not String.IsNullOrEmpty(Comentario) Then
                Dim CSinCorreo_ss As Integer = CSinCorreo
                Dim msgSinMail As String = String.Empty
                If CID > 0 Then
                    msgSinMail = String.Format("{0}no hay archivos de CFDI con UUIDs de referencia.", CID)
                End If

                If CSinCorreo_ss > 0 Then
                    MessageBox.Show(String.Format("Se enviaron: {0} Comprobantes al clientes, {1}", CSinCorreo_ss, msgSinMail), "Poliza Tesoreria", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("La información de correo electrónico de contacto para el cliente, no se ha generado.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#Region "Carga adaptador"
    Private Sub OnImportExcelToSapClick(sender As Object, e As ItemClickEventArgs)
        Try
            ofdExcel.Multiselect = False

            ofdExcel.Filter = "Archivos de Excel (*.xls*) | *.xls*"
            ofdExcel.FileName = String.Empty
            ofdExcel.ShowDialog()

            If Not String.IsNullOrEmpty(ofdExcel.FileName) Then
                Dim dsPagoElectronico As DataSet
                If ofdExcel.FileName.ToUpperInvariant().Contains(".XLSX") Then
                    dsPagoElectronico = CLS_Excel.GetExcelDataXLSX(ofdExcel.FileName)
                Else
                    dsPagoElectronico = CLS_Excel.GetExcelData(ofdExcel.FileName)
                End If

                If dsPagoElectronico IsNot Nothing AndAlso dsPagoElectronico.Tables IsNot Nothing AndAlso dsPagoElectronico.Tables.Count > 0 AndAlso dsPagoElectronico.Tables(0).Columns.Contains("UUID") AndAlso dsPagoElectronico.Tables(0).Columns.Contains("IdTesoreria") AndAlso dsPagoElectronico.Tables(0).Columns.Contains("Poliza") AndAlso dsPagoElectronico.Tables(0).Columns.Contains("Lote") Then
                    Dim bal As New CLS_ComprobanteBAL()
                    bal.ConnectionString = CONFIG.SystemConnectionString
                    For Each dr As DataRow In dsPagoElectronico.Tables(0).Rows
                        bal.UpdateSAP("Comprobantes", dr("UUID").ToString(), dr("IdTesoreria").ToString(), dr("Poliza").ToString(), dr("Lote").ToString())
                    Next
                    MessageBox.Show("Poliza Tesoreria cargadas.", "Poliza Tesoreria", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Favor de contactar al administrador del sistema para revisar la integridad del archivo de Excel.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

    Private Sub HighlightCheckedRows(sender As Object, e As RowStyleEventArgs)
        Dim view As GridView = CType(sender, GridView)
        If e.RowHandle >= 0 Then
            If CBool(view.GetRowCellValue(e.RowHandle, view.Columns("Cancelado"))) Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Sub OnEditReferenceClick(sender As Object, e As ItemClickEventArgs)

        If _invoiceSelection.SelectedCount <> 1 Then
            MessageBox.Show("Seleccione un comprobante")
            Exit Sub
        End If

        Try
            Dim referencia As String = String.Empty
            If CLS_Prompt.Show("ReferenciaPago", "ReferenciaPago", referencia) = System.Windows.Forms.DialogResult.OK Then

                Dim bal As New CLS_ComprobanteBAL()
                bal.ConnectionString = CONFIG.SystemConnectionString

                Dim oid As Object = TryCast(_invoiceSelection.GetSelectedRow(0), DataRowView).Item("Id")

                bal.UpdateReferencia("Comprobantes", CInt(oid), referencia)

                TryCast(_invoiceSelection.GetSelectedRow(0), DataRowView).Item("ReferenciaPago") = referencia

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Function GetStatusCode(status As String) As Integer
        Select Case status.ToLower()
            Case ""
                Return 1
            Case "", ""
                Return 2
            Case ""
                Return 3
            Case ""
                Return 4
            Case ""
                Return 5
            Case ""
                Return 6
            Case ""
                Return 7
            Case ""
                Return 8
            Case ""
                Return 9
            Case ""
                Return 10
            Case ""
                Return 11
            Case ""
                Return 12
            Case Else
                Return 0
        End Select
    End Function

    Private Sub ConfigureCheckColumn()
        Dim checkEdit As RepositoryItemCheckEdit = TryCast(grdComprobantes.RepositoryItems.Add(""), RepositoryItemCheckEdit)
        checkEdit.PictureChecked = ImageResources.CheckedIcon
        checkEdit.CheckStyle = CheckStyles.Style16
        Dim column As GridColumn = grdvComprobantes.Columns("")
        column.ColumnEdit = checkEdit
        column.Caption = If(column.Caption, String.Empty)
    End Sub

    Private Sub AddCheckColumn()
        Dim column As New GridColumn()
        column.Name = ""
        column.Caption = ""
        column.FieldName = ""
        column.OptionsColumn.AllowEdit = False
        column.OptionsColumn.ReadOnly = True
        grdvComprobantes.Columns.Add(column)
        Dim checkEdit As RepositoryItemCheckEdit = TryCast(grdComprobantes.RepositoryItems.Add(""), RepositoryItemCheckEdit)
        checkEdit.PictureChecked = ImageResources.SelectedIcon
        checkEdit.CheckStyle = CheckStyles.Style16
        column = grdvComprobantes.Columns("")
        column.ColumnEdit = checkEdit
        column.Caption = If(column.Caption, String.Empty)
    End Sub

End Class
