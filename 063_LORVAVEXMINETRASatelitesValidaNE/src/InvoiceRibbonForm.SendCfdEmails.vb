Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports System.IO

Partial Public NotInheritable Class InvoiceRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub SendCfdEmails(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)

        Try

            Dim businessLayer As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL()
            Dim errorIndex As Integer = 0
            Dim missingIndex As Integer = 0

            Dim uuidTempDocument As String = String.Empty

            If Me._gridSelection.SelectedCount = 0 Then
                MessageBox.Show("msgNoSelection", "_CaptionWarning")
                Exit Sub
            End If

            Dim dtImportXmls As DataTable

            For index As Integer = 0 To Me._gridSelection.SelectedCount - 1

                If Not IsDBNull(CType(Me._gridSelection.GetSelectedRow(index), DataRowView)("GUID_Documento")) Then

                    uuidTempDocument = TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("GUID_Documento").ToString()
                    dtImportXmls = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.GetImportCFDXMLTableByUUID(uuidTempDocument)

                    If Not dtImportXmls.Rows.Count < 1 Then

                        Dim filterCFDRows() As DataRow = dtImportXmls.Select(String.Format("uuid = '{0}'", uuidTempDocument), String.Empty, DataViewRowState.CurrentRows)

                        Dim info As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                        Dim estuderConf As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()
                        Dim supplierBusinessLayer As New CLS_SupplierBAL()

                        Dim emailSupplierString As String = TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("EMail").ToString()
                        Dim nombreEmpresaSupplier As String = TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("Proveedor").ToString()
                        Dim folioComprobante As String = TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("Folio").ToString()
                        Dim serieComprobante As String = TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("Serie").ToString()

                        Dim currentEmailTemplate As CLS_EmailTemplateInfo = New CLS_EmailTemplate().GetEmailTemplate("SendCustomerEmail")

                        If String.IsNullOrEmpty(emailSupplierString) Then
                            Continue For
                        Else

                            Dim emailBcc As String = TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("emailtoSend").ToString()

                            If Not currentEmailTemplate Is Nothing Then
                                If currentEmailTemplate.Id > 0 Then

                                    If Not String.IsNullOrEmpty(emailBcc) Then

                                        Dim emailBcclist As String()
                                        emailBcclist = Split(emailBcc, ",")

                                        Dim listRecipents As New List(Of String)

                                        If Not emailBcclist Is Nothing AndAlso emailBcclist.Length > 0 Then

                                            For Each _currentListRecipent As String In emailBcclist

                                                listRecipents.Add(_currentListRecipent)

                                            Next

                                            Dim userSender As New EndUserSupplier()
                                            Dim userSendingFacturakInfo As New CLS_ContactUserInfo()

                                            If Not String.IsNullOrEmpty(CStr(If(IsDBNull(TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("ClaveProveedor")), String.Empty, TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("ClaveProveedor")))) Then
                                                userSendingFacturakInfo = userSender.GetContactInfoByClaveSupplier(CInt(TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("ClaveProveedor").ToString().Trim()))
                                            Else
                                                userSendingFacturakInfo = Nothing
                                            End If

                                            currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%table%", businessLayer.CreateHTMLResultBody(filterCFDRows)).Replace("%companyname%", info.RazonSocial)

                                            currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%Email%", emailSupplierString)
                                            currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%Proveedor%", nombreEmpresaSupplier)

                                            currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%Serie%", serieComprobante)
                                            currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%Folio%", folioComprobante)

                                            currentEmailTemplate.Subject = currentEmailTemplate.Subject.Replace("%Serie%", serieComprobante)
                                            currentEmailTemplate.Subject = currentEmailTemplate.Subject.Replace("%Folio%", folioComprobante)

                                            If Not IsNothing(userSendingFacturakInfo) Then
                                                currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%UserNameFacturak%", userSendingFacturakInfo.UserName)
                                                currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%PasswordFacturak%", userSendingFacturakInfo.Password)
                                            Else
                                                currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%UserNameFacturak%", String.Empty)
                                                currentEmailTemplate.Body = currentEmailTemplate.Body.Replace("%PasswordFacturak%", String.Empty)
                                            End If

                                            Dim absoulutePathAttachments As New List(Of String)

                                            Try

                                                Dim repBC As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
                                                Dim currentReportInfo As CLS_ReportInfo = repBC.GetReport("SendCustomerBills")

                                                Dim cryDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument

                                                Dim oHash As Hashtable = New Hashtable()

                                                oHash.Add("@ClaveProveedor", TryCast(Me._gridSelection.GetSelectedRow(index), DataRowView)("ClaveProveedor").ToString().Trim())
                                                oHash.Add("@UUID", uuidTempDocument)

                                                Dim execpath As String = String.Format("{0}\CustomerEmailTempFiles", Application.StartupPath)
                                                If Not Directory.Exists(execpath) Then
                                                    Directory.CreateDirectory(execpath)
                                                End If

                                                Dim rpt_file As String = repBC.GetRPTFilePath(execpath, currentReportInfo.Id)

                                                Dim filename As String = String.Format("{0}.pdf", uuidTempDocument)
                                                Dim strPath As String = String.Format("{0}\{1}", execpath, filename)

                                                cryDocument = LORVAVEX.MINETRA.WinForms.eBook.CLS_Report.LoadRPT(CType(rpt_file, Object), oHash, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                                                Using cryDocument
                                                    cryDocument.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, strPath)
                                                End Using

                                                absoulutePathAttachments.Add(strPath)

                                            Catch ex As System.Exception

                                            End Try


                                            Dim estu As CLS_EstuderConfigurationInfo = estuderConf


                                            If absoulutePathAttachments.Count > 0 Then
                                                LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(estu.SmtpServer, estu.SmtpPort, estu.SmtpLogin, estu.SmtpPass, estu.SmtpLogin, String.Format("Envio de Comprobantes Fiscales - {0}", info.NombreComercial), listRecipents, currentEmailTemplate.Subject, currentEmailTemplate.Body, False, True, absoulutePathAttachments, estu.SmtpSSL)
                                            Else
                                                LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(estu.SmtpServer, estu.SmtpPort, estu.SmtpLogin, estu.SmtpPass, estu.SmtpLogin, String.Format("Envio de Comprobantes Fiscales - {0}", info.NombreComercial), listRecipents, currentEmailTemplate.Subject, currentEmailTemplate.Body, False, True, Nothing, estu.SmtpSSL)
                                            End If

                                            estu = Nothing

                                            Try
                                                For Each attachment As String In absoulutePathAttachments
                                                    File.Delete(attachment)
                                                Next
                                            Catch ex As Exception

                                            End Try

                                            errorIndex += 1
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Else
                        missingIndex += 1
                    End If

                End If

            Next


            If Not String.IsNullOrEmpty(uuidTempDocument) Then

                Dim itemsOne As Integer = errorIndex
                Dim itemsTwo As String = String.Empty

                If missingIndex > 0 Then

                    itemsTwo = String.Format("msgNotInportantXMLs", missingIndex)

                End If

                If itemsOne > 0 Then

                    MessageBox.Show(String.Format("msgComprobantesEnviados", itemsOne, itemsTwo), "_Caption", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Else
                    MessageBox.Show("msgSendedEmailCustomers")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "_CaptionWarning", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
