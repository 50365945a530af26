' Partial form code that sets up which company the automatic import works for and refreshes stored
' invoice records. InitializeCompany loads the configured company and closes the form when there
' is none. ActivateProject points the global connection strings at a licensed project.
' RefreshCompanyLookup fills the issuing-company combo from either the multi-company configuration
' or that single company. ProcessCancellationRow then uses the global system connection string to
' reload a stored invoice XML and save its cancellation flag. AppendLogEntry writes a dated,
' per-user log line.
Imports LORVAVEX
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Enumerations

Partial Public NotInheritable Class AutoImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private Sub ProcessCancellationRow(row As DataRow)
        Dim maestraInfo As CLS_gMaestraInfo
        Dim estatus As String
        Dim vigente As Boolean
        Dim comprobanteInfo As CLS_ComprobanteInfo
        ' A company with Id 0 counts the same as no company, so the row is rejected before any
        ' database work starts.
        Dim companiaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL).GetCompaniaInfo()
        If companiaInfo Is Nothing OrElse companiaInfo.Id = 0 Then
            Throw New Exception("Es posible que haya ocurrido un problema al obtener los datos de la compañia. Revise su configuración.")
        End If
        Dim maestraBal As New CLS_gMaestraBAL
        maestraBal.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        ' When the row cannot be turned into a record, CreategMaestraObject returns Nothing and
        ' the whole row is silently skipped.
        maestraInfo = CLS_IoXMLBAL.CreategMaestraObject(row)
        If maestraInfo IsNot Nothing Then
            maestraInfo.ID = CInt(row(""))
            vigente = True
            Dim estatusEncontrado As Boolean = False
            Dim canceladosCount As Integer = 0
            Dim omitidosCount As Integer = 0
            Dim maestraConfigBal As New CLS_gMaestraBAL
            maestraConfigBal.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim xmlDocument As New System.Xml.XmlDocument
            Dim dataSet As New DataSet
            ' LoadXml throws on malformed XML, so a bad stored invoice aborts this row before any
            ' update is made.
            xmlDocument.LoadXml(maestraInfo.XML)
            Dim ioXmlBal As New CLS_IoXMLBAL
            comprobanteInfo = New CLS_ComprobanteInfo
            comprobanteInfo.CFDXML = maestraInfo.XML
            ' Addenda and complement nodes are removed from the copy in CFDXML first, so
            ' DataSet.ReadXml builds its tables only from the core invoice structure.
            ioXmlBal.RemoveAddendaNode(comprobanteInfo)
            ioXmlBal.RemoveComplementosNode(comprobanteInfo)
            Dim reader As New System.IO.StringReader(comprobanteInfo.CFDXML)
            dataSet.ReadXml(reader)
            Dim dataTable As New DataTable
            ' The total comes from the first row of the first table ReadXml creates, which is the
            ' document's root element.
            Dim total As Decimal = CDec(dataSet.Tables(0).Rows(0)("").ToString())
            Dim comprobanteBal As New CLS_gComprobanteBAL
            comprobanteBal.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim maestraUpdateBal As New CLS_gMaestraBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            estatus = String.Empty
            ' estatusEncontrado marks a recognised status; within it, vigente chooses between
            ' flagging the record as cancelled or as still valid.
            If estatus = "" Or estatus = "" Then
                estatusEncontrado = True
                If estatus = "" Then
                    vigente = True
                End If
                If estatus = "" Then
                    vigente = False
                End If
            End If
            ' Both branches mark the record valid and overwrite Informacion; only Cancelado
            ' differs. An unrecognised status writes nothing and only bumps the skipped counter.
            If estatusEncontrado Then
                If Not vigente Then
                    canceladosCount += 1
                    maestraInfo.Cancelado = True
                    maestraInfo.Informacion = ""
                    maestraInfo.IsValid = True
                Else
                    maestraInfo.Cancelado = False
                    maestraInfo.Informacion = ""
                    maestraInfo.IsValid = True
                End If
                If maestraUpdateBal.ActualizarFechaCambioEstatus(maestraInfo) > 0 Then
                End If
            Else
                omitidosCount += 1
            End If
            ' This lets the form repaint and handle input between rows of a long batch.
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' For version 3.3 invoices, a header discount of zero makes the code add up the positive
    ''' per-concept discounts instead. For example, header 0 with concepts of 5 and 2.5 gives 7.5. A
    ''' non-zero header discount is returned as is and the concepts are ignored.
    ''' </summary>
    Private Function GetDiscount(comprobante As Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante) As Decimal
        Dim descuento As Double = Convert.ToDouble(comprobante.Descuento)
        If descuento = 0 Then
            For i As Integer = 0 To comprobante.Conceptos.Count - 1
                descuento += If(comprobante.Conceptos(i).Descuento > 0, Convert.ToDouble(comprobante.Conceptos(i).Descuento), 0)
            Next
        End If
        Return CDec(descuento)
    End Function

    ''' <summary>
    ''' Version 3.2 invoices have no per-concept fallback, so only the header discount is returned.
    ''' </summary>
    Private Function GetDiscount(comprobante As Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante) As Decimal
        Dim descuento As Double = Convert.ToDouble(comprobante.descuento)
        Return CDec(descuento)
    End Function

    Private Sub InitializeCompany()
        Try
            Dim companiaBal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Me._companyInfo = companiaBal.GetCompaniaInfo()
            ' With no company configured, the user may open the configuration dialog for the named
            ' book. The form closes and disposes itself whether or not they accept.
            If Me._companyInfo Is Nothing Then
                If MessageBox.Show(String.Format("No se ha configurado la compañia a utilizar con el sistema. ¿Desea hacerlo ahora?" + vbNewLine + vbNewLine +
                                                 "En el proceso de creación de nuevos libros seleccione la compañia '{0}' si es la que va a " +
                                                 "utilizar para adquirir o emitir facturas.", "EMPRESA DEMOSTRACION, A.C. (XAXX010101000)"), String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Dim bookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    bookInfo = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook("FACTURACION MOVIMIENTOS X PRODUCTO")
                    Using configCompania As New CONSOFT.WinForms.eBook.xEBC110014
                        configCompania.BookId = bookInfo.Id
                        configCompania.ShowDialog()
                    End Using
                End If
                Me.Close()
                Me.Dispose()
            Else
                ' The default display text is "RFC RazonSocial" and is set only when the combo is
                ' still empty, so an existing selection is kept.
                If String.IsNullOrEmpty(Me.cmbSociedadEmisora.Text) Then
                    Me.cmbSociedadEmisora.Text = String.Format("{0} {1}", _companyInfo.Rfc, _companyInfo.RazonSocial)
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user only when EsBieniFromFonacot() returns False; otherwise
            ' they are swallowed.
            If Not EsBieniFromFonacot() Then
                MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
    End Sub

    Public Function ActivateProject(projectId As Integer) As Boolean
        Try
            ' A projectId of zero or less, an unknown project or any exception, including one from
            ' the license check, all end in False with the global configuration left unchanged.
            If projectId > 0 Then
                Dim server As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                Dim _project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

                server.LicenseServiceActive()
                ' The locally stored project is tried first. The license server is asked only when
                ' that returns Nothing.
                _project = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetProjectFromSys(projectId)

                If _project Is Nothing Then
                    _project = server.GetProject(projectId)
                End If

                If Not _project Is Nothing AndAlso _project.Id > 0 Then
                    With PROCNASA.GLOBAL.CONFIG
                        .ProjectName = _project.ConfigurationName
                        .LicenseSerial = _project.LicenseSerial
                        .LicenseObjectId = _project.LicenseObjectId
                        .ProjectCode = CStr(_project.Id)

                        .SystemConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(_project.EbookServer, _project.EbookUser, _project.EbookPassword, _project.EbookDatabase)
                        .EstuderConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(_project.EstuderServer, _project.EstuderUser, _project.EstuderPassword, _project.EstuderDatabase)
                        .PassConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(_project.PasswordServer, _project.PasswordUser, _project.PasswordPassword, _project.PasswordDatabase)

                        ' The CONN_STRING_* settings are set to the same three strings just built,
                        ' so code reading either set of names sees the same databases.
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                    End With

                    ' The system connection string is cached on the form as well.
                    Me._connectionString2 = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    Return True
                End If
            End If
        Catch
        End Try
        Return False
    End Function

    Public Sub RefreshCompanyLookup()
        Try
            _companyConfigs = FbForm.ObtenerlistgConfigMultiempresa()
            If (_companyConfigs IsNot Nothing) AndAlso (_companyConfigs.Count > 0) Then
                ' This variable refers to the same list as _companyConfigs, so the "select all"
                ' entry added below also ends up in the field.
                Dim _configMultiempresaList As List(Of CLS_gConfigMultiempresa_Info) = Me._companyConfigs
                Dim defaultConfigMultiempresaInfo As New CLS_gConfigMultiempresa_Info
                defaultConfigMultiempresaInfo.Id = 0
                defaultConfigMultiempresaInfo.IdProject = 0
                defaultConfigMultiempresaInfo.RFC = "SELECCIONAR TODAS"
                Me.CompanyListProvider = False
                _configMultiempresaList.Add(defaultConfigMultiempresaInfo)
                ' OrderBy is a stable sort. The placeholder with IdProject 0 therefore sorts ahead
                ' of entries with positive IdProject and after any existing entries with IdProject
                ' 0.
                Me.cmbSociedadEmisora.Properties.DataSource = _configMultiempresaList.OrderBy(Function(q) q.IdProject).ToList
            Else
                ' Without multi-company configuration the multi-company tree is hidden, and the
                ' combo gets one entry built from _companyInfo. InitializeCompany must have set
                ' that field first, or this throws and is wrapped below.
                Me.treeListElementsMultiempresa.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                Me._companyConfigs = New List(Of CLS_gConfigMultiempresa_Info)
                Me._companyConfigs.Add(New CLS_gConfigMultiempresa_Info() With {
                                       .RFC = Me._companyInfo.Rfc,
                                       .IdProject = Me._originalProjectCode,
                                       .RazonSocial = Me._companyInfo.RazonSocial})
                Me.cmbSociedadEmisora.Properties.DataSource = Me._companyConfigs.OrderBy(Function(q) q.IdProject).ToList
            End If
            ' The combo shows RFC but returns IdProject as its value, so the "select all" entry's
            ' value is 0.
            Me.cmbSociedadEmisora.Properties.DisplayMember = "RFC"
            Me.cmbSociedadEmisora.Properties.ValueMember = "IdProject"
        Catch ex As Exception
            Throw New Exception(String.Format("Ha ocurrido un error al obtener los datos de configuración multiempresa. {0}", ex.Message))
        End Try
    End Sub

    Public Sub AppendLogEntry(idUsuario As String, sUser As String)
        Dim _fileName As String
        ' The file name combines the current date, the user's initials and the project code,
        ' giving one log file per day, user and project.
        Dim fileName As String = "C:\BitacorasLORVAVEX\LOG_GUARDATA_{0}_U{1}_{2}.txt"
        Dim dateNow As Date = DateTime.Now

        Try
            _fileName = String.Format(fileName,
                                        dateNow.ToString("yyyy-MM-dd"),
                                        PROCNASA.GLOBAL.gUsuario.Iniciales,
                                        PROCNASA.GLOBAL.CONFIG.ProjectCode)

            If Not System.IO.Directory.Exists("C:\BitacorasLORVAVEX") Then
                System.IO.Directory.CreateDirectory("C:\BitacorasLORVAVEX")
            End If

            ' The file is created and its handle released at once, so AppendText opens it without
            ' a conflicting open handle.
            If Not System.IO.File.Exists(_fileName) Then
                System.IO.File.Create(_fileName).Dispose()
            End If

            Dim writer As System.IO.StreamWriter = System.IO.File.AppendText(_fileName)
            ' Each entry is the current timestamp, the user text and the id, followed by a
            ' newline.
            writer.Write(String.Format("{0} - [guardata] {1}: {2}", DateTime.Now, sUser, idUsuario))
            writer.WriteLine()
            writer.Flush()
            writer.Close()

        Catch ex As Exception
            ' Any I/O failure is ignored so that logging never interrupts the caller. If Write
            ' throws, the writer is left open.
            Exit Sub
        End Try

    End Sub
End Class
