Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL

    Public Function EnviaAcuseAProveedores() As Integer
        Dim op As Integer = 0

        Try
            Dim _CertificadoBAL As New CLS_CertificadoBAL
            Dim _certificadoTable As DataTable = _CertificadoBAL.GetCertificadosTable()

            If Not Me.ImportCFDXMLTable Is Nothing Then

                Dim MinCompanyConfig As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()

                Dim row As DataRow
                For Each row In Me.ImportCFDXMLTable.Rows
                    row(Na(765743385)) = DBNull.Value
                Next
                Dim _ConfiguracionClienteInfo As CLS_EstuderConfigurationInfo = New CLS_ClientConfiguration().GetConfig()

                Dim _ProveedorBAL As New CLS_SupplierBAL

                Dim Supplier As String = String.Empty

                Dim SmtpServer As String, SmtpLogin As String, _SmtpPass As String

                Dim _ConfiguracionClienteInfoLocal As CLS_EstuderConfigurationInfo
                Dim _ConfiguracionClienteInfoLNA As CLS_EstuderConfigurationInfo

                For Each row In Me.ImportCFDXMLTable.Rows
                    If Not IsDBNull(row(Na(765743385))) Then Continue For

                    Supplier = row(Na(765578816)).ToString().Trim()
                    SmtpServer = row(Na(765579208)).ToString().Trim()
                    SmtpLogin = row(Na(765577628)).ToString().Trim()
                    _SmtpPass = row(Na(765577640)).ToString().Trim()

                    Dim UUID As String = Text.RegularExpressions.Regex.Match(row(Na(765743433)).ToString().Trim(), Na(765734814)).Groups(1).Value
                    Dim _EmailTemplateBAL As New CLS_EmailTemplate
                    Dim _EmailTemplateInfo As CLS_EmailTemplateInfo = _EmailTemplateBAL.GetEmailTemplate("44")

                    If Not System.String.IsNullOrEmpty(Supplier) Then

                        Dim suppliers() As DataRow = Me.ImportCFDXMLTable.Select(System.String.Format(Na(765739849), Supplier), String.Empty, DataViewRowState.CurrentRows)
                        Dim BusinesOperation As String = suppliers(0)(Na(765546939)).ToString().Trim()

                        If Not _EmailTemplateInfo Is Nothing AndAlso _EmailTemplateInfo.Id > 0 Then
                            If Not System.String.IsNullOrEmpty(BusinesOperation) Then
                                Dim _MailsCFD As String() = Split(BusinesOperation, Na(765517370), Compare:=CompareMethod.Binary)
                                Dim listmails_CFD As New List(Of String)

                                If Not _MailsCFD Is Nothing AndAlso _MailsCFD.Length > 0 Then
                                    Dim imail As String
                                    For Each imail In _MailsCFD
                                        listmails_CFD.Add(imail)
                                    Next
                                    Dim _EndUserSupplier As New EndUserSupplier
                                    Dim _ContactoInfo As CLS_ContactUserInfo = New CLS_ContactUserInfo()
                                    If Not String.IsNullOrEmpty(If(IsDBNull(row(Na(765548691))), String.Empty, row(Na(765548691)))) Then
                                        _ContactoInfo = _EndUserSupplier.GetContactInfoByClaveSupplier(CInt(row(Na(765548691)).ToString().Trim()))
                                    Else
                                        _ContactoInfo = Nothing
                                    End If


                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765743725), CreateHTMLResultBody(suppliers))
                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765734859), MinCompanyConfig.RazonSocial)

                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765734855), Supplier)

                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765734860), SmtpServer)
                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765734841), _SmtpPass)

                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765734856), SmtpLogin)

                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765735856), UUID)

                                    _EmailTemplateInfo.Subject = _EmailTemplateInfo.Subject.Replace(Na(765734841), _SmtpPass)
                                    _EmailTemplateInfo.Subject = _EmailTemplateInfo.Subject.Replace(Na(765734856), SmtpLogin)

                                    If Not Microsoft.VisualBasic.IsNothing(_ContactoInfo) Then
                                        _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814943), _ContactoInfo.UserName)
                                        _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814897), _ContactoInfo.Password)
                                    Else
                                        _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814943), String.Empty)
                                        _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814897), String.Empty)
                                    End If

                                    ' Nueva versión: Adjuntar Automáticamente el Archivo de Verificación de CFDs

                                    Dim AttachList As New List(Of String)
                                    For Each rowz As DataRow In ImportCFDXMLTable.Rows
                                        If Supplier = rowz(Na(765578816)).ToString().Trim() Then
                                            Dim FacturaXML As DataTable = Me.GetXmlData(rowz(Na(765743433)).ToString())

                                            If MOD_General.gInterfaseBetaConfig Is Nothing Then
                                                MOD_General.gInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL().LoadConfiguration()
                                            End If

                                            If MOD_General.gInterfaseBetaConfig.AttachResultFile Then
                                                Try
                                                    Dim _ReportesBAL As New CLS_ReportBAL()
                                                    Dim _reporteInfo As CLS_ReportInfo
                                                    _reporteInfo = _ReportesBAL.GetReport(Na(765679953))
                                                    Dim comandos As Hashtable = New Hashtable()

                                                    comandos.Add(Na(765679743), Supplier)
                                                    comandos.Add(Na(765679757), rowz(Na(765614132)).ToString())
                                                    comandos.Add(Na(765678373), FacturaXML.Rows(0)(Na(765773083)).ToString())
                                                    comandos.Add(Na(765679760), FacturaXML.Rows(0)(Na(765734841)))
                                                    comandos.Add(Na(765679866), FacturaXML.Rows(0)(Na(765729430)))
                                                    Dim ResultURL As String = System.String.Format(Na(767584146), System.Windows.Forms.Application.StartupPath)
                                                    If Not System.IO.Directory.Exists(ResultURL) Then
                                                        System.IO.Directory.CreateDirectory(ResultURL)
                                                    End If
                                                    Dim RPTFile As String = _ReportesBAL.GetRPTFilePath(ResultURL, _reporteInfo.Id)
                                                    Dim ResultFileXLS As String = System.String.Format(Na(767584118), rowz(Na(765614132)).ToString())
                                                    Dim ResultCSV As String = String.Format(Na(767584084), ResultURL, ResultFileXLS)

                                                    ' Recupera el Reporte *.RPT
                                                    Using _ReportDocumentTmp As ReportDocument = CLS_ReportBAL.LoadRPT(RPTFile, comandos, CONFIG.SystemConnectionString)

                                                        ' Exporta el Reporte a PDF
                                                        _ReportDocumentTmp.ExportToDisk(ExportFormatType.PortableDocFormat, ResultCSV)
                                                    End Using
                                                    AttachList.Add(ResultCSV)
                                                Catch ex As Exception
                                                End Try
                                            End If

                                        End If
                                    Next
                                    If String.IsNullOrWhiteSpace(MinCompanyConfig.NombreComercial) Then
                                        MinCompanyConfig.NombreComercial = MinCompanyConfig.RazonSocial
                                    End If

                                    _ConfiguracionClienteInfoLocal = _ConfiguracionClienteInfo
                                    If AttachList.Count > 0 Then
                                        CLS_Email.SendEmailMessage(_ConfiguracionClienteInfoLocal.SmtpServer, _ConfiguracionClienteInfoLocal.SmtpPort, _ConfiguracionClienteInfoLocal.SmtpLogin, _
                                                        _ConfiguracionClienteInfoLocal.SmtpPass, _ConfiguracionClienteInfoLocal.SmtpLogin, String.Format(Na(765731851), MinCompanyConfig.NombreComercial), _
                                                        listmails_CFD, _EmailTemplateInfo.Subject, _EmailTemplateInfo.Body, False, True, AttachList, _ConfiguracionClienteInfoLocal.SmtpSSL)
                                    Else
                                        CLS_Email.SendEmailMessage(_ConfiguracionClienteInfoLocal.SmtpServer, _ConfiguracionClienteInfoLocal.SmtpPort, _ConfiguracionClienteInfoLocal.SmtpLogin, _
                                                        _ConfiguracionClienteInfoLocal.SmtpPass, _ConfiguracionClienteInfoLocal.SmtpLogin, String.Format(Na(765731851), MinCompanyConfig.NombreComercial), _
                                                        listmails_CFD, _EmailTemplateInfo.Subject, _EmailTemplateInfo.Body, False, True, Nothing, _ConfiguracionClienteInfoLocal.SmtpSSL)
                                    End If
                                    _ConfiguracionClienteInfoLocal = Nothing

                                    Try
                                        For Each _attach As String In AttachList
                                            System.IO.File.Delete(_attach)
                                        Next
                                    Catch
                                    End Try

                                    For Each rowv As DataRow In suppliers
                                        SetVerificationStatus(rowv, 8, True, Na(767583681))
                                    Next
                                    op = op + 1
                                End If
                            Else
                                For Each rowv As DataRow In suppliers
                                    SetVerificationStatus(rowv, 8, False, Na(767583599))
                                Next
                            End If
                        Else
                            For Each rowv As DataRow In suppliers
                                SetVerificationStatus(rowv, 8, False, Na(767583507))
                            Next
                        End If

                    Else
                        Dim BusinesOperationRow As String = row(Na(765546939)).ToString().Trim()
                        If Not System.String.IsNullOrEmpty(BusinesOperationRow) Then
                            Dim _MailsRow As String() = Split(BusinesOperationRow, Na(765517370), Compare:=CompareMethod.Binary)
                            Dim listmails_Row As New List(Of String)

                            If Not _MailsRow Is Nothing AndAlso _MailsRow.Length > 0 Then
                                For Each imailRow As String In _MailsRow
                                    listmails_Row.Add(imailRow)
                                Next
                                Dim _EndUserSupplierRow As New EndUserSupplier
                                Dim _ContactoInfoRow As CLS_ContactUserInfo = New CLS_ContactUserInfo()
                                If Not String.IsNullOrEmpty(If(IsDBNull(row(Na(765548691))), String.Empty, row(Na(765548691)))) Then
                                    _ContactoInfoRow = _EndUserSupplierRow.GetContactInfoByClaveSupplier(CInt(row(Na(765548691)).ToString().Trim()))
                                Else
                                    _ContactoInfoRow = Nothing
                                End If

                                _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765743725), String.Format(Na(917220053), row(Na(917076703)))).Replace(Na(765734859), MinCompanyConfig.RazonSocial)

                                If Not Microsoft.VisualBasic.IsNothing(_ContactoInfoRow) Then
                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814943), _ContactoInfoRow.UserName)
                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814897), _ContactoInfoRow.Password)
                                Else
                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814943), String.Empty)
                                    _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765814897), String.Empty)
                                End If

                                _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765734841), _SmtpPass)
                                _EmailTemplateInfo.Body = _EmailTemplateInfo.Body.Replace(Na(765734856), SmtpLogin)

                                _EmailTemplateInfo.Subject = _EmailTemplateInfo.Subject.Replace(Na(765734841), _SmtpPass)
                                _EmailTemplateInfo.Subject = _EmailTemplateInfo.Subject.Replace(Na(765734856), SmtpLogin)

                                _ConfiguracionClienteInfoLNA = _ConfiguracionClienteInfo
                                CLS_Email.SendEmailMessage(_ConfiguracionClienteInfoLNA.SmtpServer, _ConfiguracionClienteInfoLNA.SmtpPort, _ConfiguracionClienteInfoLNA.SmtpLogin, _
                                                _ConfiguracionClienteInfoLNA.SmtpPass, _ConfiguracionClienteInfoLNA.SmtpLogin, String.Format(Na(765731851), MinCompanyConfig.NombreComercial), _
                                                listmails_Row, _EmailTemplateInfo.Subject, _EmailTemplateInfo.Body, False, True, Nothing, _ConfiguracionClienteInfoLNA.SmtpSSL)
                                _ConfiguracionClienteInfoLNA = Nothing
                                op = op + 1
                            End If
                        End If
                    End If
                Next

            End If


        Catch ex As Exception
            Dim ErrorMessage As String = System.String.Format(Na(767583871), ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
        Return op

    End Function

End Class
End Namespace
