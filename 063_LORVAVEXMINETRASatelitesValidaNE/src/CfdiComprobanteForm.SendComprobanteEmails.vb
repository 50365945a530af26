#Region " IMPORTS "
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.eBook

Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

#End Region
Partial Public NotInheritable Class CfdiComprobanteForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " DECLARACIONES "

#End Region

    Private Sub OnFormLoad(ByVal a As System.Object, ByVal b As System.EventArgs) Handles MyBase.Load
        Try

            Dim comprobanteBAL As New CLS_ComprobanteBAL()
            comprobanteBAL.ConnectionString = CONFIG.SystemConnectionString

            Dim configFormulario As New CLS_Configurar_Formulario_BAL
            Me._mode = configFormulario.MetodoBusquedaActual("Complementos_Recepcion_Pago")

            Dim dtCPs As DataTable = New CLS_RecepcionPagosBAL().GetComprobantesByUUIDs("")
            Dim dtComprobantes As DataTable

            If Me._mode = 0 Then
                dtComprobantes = comprobanteBAL.GetComprobantesTable3(CLS_ContextoFactura.firefly_Ventas, 0, 0)
            End If

            If Me._mode = 1 Then
                dtComprobantes = comprobanteBAL.GetComprobantesTable3(CLS_ContextoFactura.firefly_Ventas, String.Empty, String.Empty, String.Empty)
            End If

            Me.BindGridColumns(dtCPs)

            dtComprobantes.TableName = "Comprobantes"
            dtCPs.TableName = "Complementos de pago"

            Dim ds As Object = New DataSet("firefly")

            ds.Tables.Add(dtComprobantes)
            ds.Tables.Add(dtCPs)

            Dim dataRel As Object = New DataRelation("4", dtComprobantes.Columns("UUID"), dtCPs.Columns("UUID"), False)
            ds.Relations.Add(dataRel)

            grdComprobantes.DataSource = ds.Tables("Comprobantes")

            Me.ApplyItemVisibilityFromConfig()
            Me.DisableColumnEditing()
            Me.ConfigureColumnCaptions()
            Me.HideConfiguredColumns()
            Me.ConfigureColumnDisplayFormats()
            Me.ConfigureColumnSummaries()

            If Me._mode = 0 Then
                Me._comprobantesPanel = New ComprobantesPanel
                Me._comprobantesPanel.Location = New Point(10, 10)

                Me.RibbonControl.Controls.Add(Me._comprobantesPanel)
                AddHandler Me._comprobantesPanel.Buscar, AddressOf Me.OnPeriodChanged

            End If

            If Me._mode = 1 Then
                Me._currentImport = New DateRangeSelector
                Me._currentImport.Location = New Point(10, 10)

                Me.RibbonControl.Controls.Add(Me._currentImport)
                AddHandler Me._currentImport.obj_BuscarComprobante, AddressOf Me.OnDateRangeChanged


            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo cargar el listado de comprobantes.{0}", ex.Message))
            _isSelectingAll = True
        End Try
    End Sub

    Private Sub AttachPdfToComprobante(ByVal a As System.Object, ByVal b As DevExpress.XtraBars.ItemClickEventArgs)
        'Carga de manera independiente el PDF de un comprobante

        Try

            If (_gridSelection.SelectedCount = 0) Then
                MessageBox.Show("Favor de seleccionar un comprobante.", "Requerido")
                Exit Sub
            End If

            If _gridSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Existen {0} renglones sombreados, favor de deseleccionarlos", "comprobantes"), "Requerido", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _gridSelection.ClearSelection()
                Exit Sub
            End If

            If Not String.IsNullOrEmpty(TryCast(_gridSelection.GetSelectedRow(0), DataRowView)("UUID").ToString()) Then

                Dim ofdArchivoPDF As New OpenFileDialog

                ofdArchivoPDF.Filter = "Comprobante fiscal|*.pdf"
                ofdArchivoPDF.Multiselect = False
                ofdArchivoPDF.Title = "Seleccionar el archivo PDF del comprobante"

                ofdArchivoPDF.ShowDialog()


                If Not String.IsNullOrEmpty(ofdArchivoPDF.FileName) Then
                    Dim comprobanteBAL As New CLS_ComprobanteBAL()

                    Dim serieperteneciente As New CLS_SerieInfo()
                    Dim seriesBAL As New CLS_SerieBAL With {.ConnectionString = CONFIG.CONN_STRING_BOOK}
                    serieperteneciente = seriesBAL.GetSeriesBySerie("A", CONFIG.CONN_STRING_BOOK)
                    If Not serieperteneciente Is Nothing Then
                        If serieperteneciente.Id > 0 Then

                            Dim bal As New CLS_ComprobanteBAL()
                            Dim compRecepcionPagos As New CLS_ComprobanteInfo()
                            Dim id As Integer = TryCast(_gridSelection.GetSelectedRow(0), DataRowView)("Id")
                            Dim idBook As Integer = TryCast(_gridSelection.GetSelectedRow(0), DataRowView)("BookComprobanteId")
                            Dim val = TryCast(_gridSelection.GetSelectedRow(0), DataRowView)("Folio").ToString()


                            compRecepcionPagos.Id = id
                            compRecepcionPagos.ComprobanteBookId = idBook
                            compRecepcionPagos = bal.GetComprobante(compRecepcionPagos)

                            Dim odOperacionBAL As New CLS_OperacionBAL
                            Dim operacion As New CLS_OperacionInfo

                            operacion = odOperacionBAL.GetOperacionByComprobante(serieperteneciente, compRecepcionPagos.OperationBookId, compRecepcionPagos.OperationId)

                            Dim actualizarPDF As Boolean = True

                            If Not (operacion Is Nothing) AndAlso Not String.IsNullOrEmpty(operacion.PDFFile) Then
                                If MessageBox.Show("El comprobante ya tiene un Archivo PDF, ¿Desea remplazar eL PDF del complemento de pago?", "alerta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    actualizarPDF = False
                                End If
                            End If

                            If Not (operacion Is Nothing) Then
                                If operacion.Id > 0 AndAlso
                                    Not (compRecepcionPagos Is Nothing) AndAlso
                                    compRecepcionPagos.Id > 0 Then


                                    If actualizarPDF Then

                                        operacion.PDFFile = ofdArchivoPDF.FileName

                                        compRecepcionPagos.PDFFile = ofdArchivoPDF.FileName
                                        bal.Save(compRecepcionPagos, CLS_ContextoFactura.firefly_Ventas)
                                        'Se agrega el PDF en los registros de la operación
                                        odOperacionBAL.SavePDFFile(operacion)
                                        Dim fileDal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL With {.ConnectionString = CONFIG.CONN_STRING_BOOK}
                                        fileDal.UploadFile(operacion.BookId, "Facturak.T_Operacion", operacion.Id, "PDFFile", gUsuario.Iniciales, ofdArchivoPDF.FileName)

                                        MessageBox.Show("El comprobante " & ofdArchivoPDF.FileName & " ha sido actualizado", "Facturak", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                        _gridSelection.ClearSelection()
                                    End If
                                End If
                            End If
                        End If

                    End If
                    ofdArchivoPDF.FileName = String.Empty
                End If

            End If

        Catch ex As Exception
            MessageBox.Show("Error al enviar el correo electrónico." + ex.Message, "Facturación electrónica", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub





    Private Sub SendComprobanteEmails(ByVal a As System.Object, ByVal b As DevExpress.XtraBars.ItemClickEventArgs)
        Try

            Dim importCFDBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL
            Dim xmlComprobante As DataTable

            Dim counter = 0
            Dim correosEnviados = 0
            Dim UUID = String.Empty

            If Me._gridSelection.SelectedCount = 0 Then
                MessageBox.Show("No hay elementos seleccionados.", "Requerido")
                Exit Sub
            End If

            'Recoorer los elementos validos
            For i = 0 To Me._gridSelection.SelectedCount - 1
                If Not IsDBNull(CType(Me._gridSelection.GetSelectedRow(i), DataRowView)("UUID")) Then

                    UUID = TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("UUID").ToString()

                    xmlComprobante = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL.GetImportCFDXMLTableByUUID(UUID)
                    If Not xmlComprobante.Rows.Count >= 1 Then
                        counter += 1
                        Continue For
                    Else
                        Dim resultArr As DataRow()
                        resultArr = xmlComprobante.Select(String.Format("Enviado_AceptacionDocumento ='{0}'", UUID.Replace("'", "''")), String.Empty, DataViewRowState.CurrentRows)

                        Dim clsEmpresa As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                        Dim empresaInfo As CLS_CompaniaInfo = clsEmpresa.GetCompaniaInfo()
                        Dim configEmpInfo As CLS_EstuderConfigurationInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()

                        'Obtener la compañia proveedor del comprobante
                        Dim clsSupplier As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                        Dim CorreosOperacion = TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("CorreosUsuarios").ToString()
                        Dim folio = TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("Folio").ToString()
                        Dim fechaCreacion = TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("FechaCFDI").ToString()

                        'Obtener la plantilla
                        Dim clsTemplate As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
                        Dim ltTemplate As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                        ltTemplate = clsTemplate.GetEmailTemplate("Envio de comprobante(s)")

                        If String.IsNullOrEmpty(CorreosOperacion) Then
                            Continue For
                        End If

                        Dim XMLNombre = TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("XMLFile").ToString()
                        If (Not (ltTemplate Is Nothing)) AndAlso ltTemplate.Id > 0 AndAlso Not String.IsNullOrEmpty(XMLNombre) Then
                            'Separar por ";" para definir si cuenta con más de un correo.
                            Dim listaCorresOperacion As String() = Split(CorreosOperacion, ";")
                            Dim listaCorresOperacionList As List(Of String) = New List(Of String)

                            'Verificación para correos con más de un correo
                            If (Not (listaCorresOperacion) Is Nothing) AndAlso listaCorresOperacion.Length > 0 Then
                                For Each emailSeparado As String In listaCorresOperacion
                                    listaCorresOperacionList.Add(emailSeparado)

                                Next

                                Dim Contacto As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUserSupplier
                                Dim contactoInfo As New CLS_ContactUserInfo


                                If Not String.IsNullOrEmpty(CStr(If(IsDBNull(TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("ClaveSupplier")), String.Empty, TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("ClaveSupplier")))) Then
                                    contactoInfo = Contacto.GetContactInfoByClaveSupplier(CInt(TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("ClaveSupplier").ToString().Trim()))
                                Else
                                    contactoInfo = Nothing
                                End If


                                ltTemplate.Body = ltTemplate.Body.Replace("[ComprobanteTabla]", importCFDBAL.CreateHTMLResultBody(resultArr)) _
                                                                 .Replace("[ClienteEmisor]", empresaInfo.RazonSocial)
                                ltTemplate.Body = ltTemplate.Body.Replace("[nombreProveedor]", CorreosOperacion)
                                ltTemplate.Body = ltTemplate.Body.Replace("[fechaCreacion]", fechaCreacion)
                                ltTemplate.Body = ltTemplate.Body.Replace("[rutaArchivo]", XMLNombre)
                                ltTemplate.Body = ltTemplate.Body.Replace("[serieyfolio]", folio)


                                ltTemplate.Subject = ltTemplate.Subject.Replace("[rutaArchivo]", XMLNombre)
                                ltTemplate.Subject = ltTemplate.Subject.Replace("[serieyfolio]", folio)

                                'Reemplazar los elementos del correo destinado al Consultor
                                If Not IsNothing(contactoInfo) Then
                                    ltTemplate.Body = ltTemplate.Body.Replace("[Usuario]", contactoInfo.UserName)
                                    ltTemplate.Body = ltTemplate.Body.Replace("[Contraseña]", contactoInfo.Password)
                                Else
                                    ltTemplate.Body = ltTemplate.Body.Replace("[Usuario]", String.Empty)
                                    ltTemplate.Body = ltTemplate.Body.Replace("[Contraseña]", String.Empty)
                                End If


                                Dim totalCopiasReporte As New List(Of String)
                                Try
                                    Dim odReport = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                                    Dim ltReport = odReport.GetReport("Recepción de pago")
                                    Dim htCriterios As New Hashtable
                                    htCriterios.Add("Proveedor", CorreosOperacion)
                                    htCriterios.Add("UUID", UUID)

                                    Dim sTmpPath As String = String.Format("{0}\exports", Application.StartupPath)
                                    If (Not System.IO.Directory.Exists(sTmpPath)) Then
                                        System.IO.Directory.CreateDirectory(sTmpPath)
                                    End If

                                    Dim sRptFile As String = odReport.GetRPTFilePath(sTmpPath, ltReport.Id)

                                    Dim sRptName As String = String.Format("{0}", UUID)
                                    Dim sRptOut As String = String.Format("{0}\{1}.pdf", sTmpPath, sRptName)
                                    Dim rptTemp = CLS_Report.LoadRPT(sRptFile, htCriterios, CONFIG.SystemConnectionString)
                                    Using (rptTemp)
                                        rptTemp.ExportToDisk(ExportFormatType.PortableDocFormat, sRptOut)
                                    End Using
                                    totalCopiasReporte.Add(sRptOut)
                                Catch
                                End Try

                                'Se envía el email
                                Dim estuderConfig As CLS_EstuderConfigurationInfo = configEmpInfo
                                If totalCopiasReporte.Count > 0 Then
                                    LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(estuderConfig.SmtpServer, _
                                                                                                     estuderConfig.SmtpPort, _
                                                                                                     estuderConfig.SmtpLogin, _
                                                                                                     estuderConfig.SmtpPass, _
                                                                                                     estuderConfig.SmtpLogin, _
                                                                                                     String.Format("{0}", empresaInfo.NombreComercial), _
                                                                                                     listaCorresOperacionList, _
                                                                                                     ltTemplate.Subject, _
                                                                                                     ltTemplate.Body, _
                                                                                                     False, _
                                                                                                     True, _
                                                                                                     totalCopiasReporte, _
                                                                                                     estuderConfig.SmtpSSL)
                                Else
                                    LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(estuderConfig.SmtpServer, _
                                                                                      estuderConfig.SmtpPort, _
                                                                                      estuderConfig.SmtpLogin, _
                                                                                      estuderConfig.SmtpPass, _
                                                                                      estuderConfig.SmtpLogin, _
                                                                                      String.Format("{0}", empresaInfo.NombreComercial), _
                                                                                      listaCorresOperacionList, _
                                                                                      ltTemplate.Subject, _
                                                                                      ltTemplate.Body, _
                                                                                      False, _
                                                                                      True, _
                                                                                      Nothing, _
                                                                                      estuderConfig.SmtpSSL)
                                End If

                                'Eliminar los archivos del servidor
                                estuderConfig = Nothing

                                Try
                                    For Each item As String In totalCopiasReporte
                                        IO.File.Delete(item)
                                    Next
                                Catch

                                End Try

                                correosEnviados += 1
                            End If

                        End If

                    End If


                End If

            Next


            If Not String.IsNullOrEmpty(UUID) Then
                Dim counterDuplicadas As Integer = correosEnviados
                Dim counterNotice As String = String.Empty
                If counter > 0 Then
                    counterNotice = String.Format(", El Comprobante no está presente en el servidor con Id ({0})", counter)
                End If

                If counterDuplicadas > 0 Then
                    MessageBox.Show(String.Format("Se han enviado a la bandeja ({0}) elementos, {1}.", counterDuplicadas, counterNotice), "Facturak", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No se envío la bandeja de entrada.")
                End If

            End If

        Catch ex As Exception
            MessageBox.Show("Error al enviar el correo electrónico." + ex.Message, "Facturación electrónica", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#Region "Operaciones sobre el estado de pago"

    Private Sub ToggleInternalFlag(ByVal a As System.Object, ByVal b As DevExpress.XtraBars.ItemClickEventArgs)
        Dim val
        If Me._gridSelection.SelectedCount > 0 Then
            For i = 0 To Me._gridSelection.SelectedCount - 1
                Try

                    Dim cfdBAL As New CLS_ComprobanteBAL()
                    cfdBAL.ConnectionString = CONFIG.SystemConnectionString
                    Dim idComprobante = TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("Id")

                    val = idComprobante

                    cfdBAL.UpdateValInterna(CLS_ContextoFactura.firefly_Ventas, val)
                    TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("ValidaComprobante") = IIf(TryCast(Me._gridSelection.GetSelectedRow(i), DataRowView)("ValidaComprobante") = 1, 0, 1)

                Catch
                End Try


            Next


        Else
            MessageBox.Show("Favor de seleccionar al menos un comprobante de la lista.")
        End If


    End Sub

    Private Sub EditComment(ByVal a As System.Object, ByVal b As DevExpress.XtraBars.ItemClickEventArgs)
        If Me._gridSelection.SelectedCount <> 1 Then
            MessageBox.Show("Favor de seleccionar un comprobante de la lista.")
            Exit Sub
        End If

        Dim val

        Try

            Dim nuevoComentario As String = String.Empty

            If CLS_Prompt.Show("Comentario de validación", "Comentario de validación", nuevoComentario) = Windows.Forms.DialogResult.OK Then

                Dim cfdBAL As New CLS_ComprobanteBAL()
                cfdBAL.ConnectionString = CONFIG.SystemConnectionString
                Dim idComprobante = TryCast(Me._gridSelection.GetSelectedRow(0), DataRowView)("Id")

                val = idComprobante

                cfdBAL.UpdateComentario(CLS_ContextoFactura.firefly_Ventas, val, nuevoComentario)
                TryCast(Me._gridSelection.GetSelectedRow(0), DataRowView)("Comentario") = nuevoComentario


            End If

        Catch ex As Exception
            MessageBox.Show("No se pudo guardar el comentario." + ex.Message, "Facturak", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
