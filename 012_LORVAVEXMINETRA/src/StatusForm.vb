' Lets the user edit, save and test the web-service settings stored under the key
' "facturar->pac->timbrado". On load the stored record fills the URL and namespace boxes, and an
' empty Propiedad/Valor table is bound to the parameter grid. Saving validates the URL, copies the
' boxes into the record and persists it through the same business object. Invoking builds a
' dictionary from the grid rows, calls the service and shows the returned XML in a viewer. Every
' handler sets the bEnableEvents flag off while it runs and back on in Finally, so a second click
' during work is ignored.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_WebService.SOAP
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak

Public NotInheritable Class StatusForm
    Inherits eBookGeneralRibbonForm
    ''' <summary>
    ''' Kept so that OnSaveItemClick saves through the same business object that loaded the record.
    ''' </summary>
    Dim _webServiceConfigBal As CLS_WebServiceConfig_BAL
    ''' <summary>
    ''' The form treats Nothing as "no stored record": LoadSettings then leaves the boxes blank, and
    ''' ApplySettings creates a new entity.
    ''' </summary>
    Dim _webServiceConfig As CLS_WebServiceConfig_Info
    ''' <summary>
    ''' The table lives only in memory: Save does not persist it, and its rows are read only by
    ''' OnInvokeButtonClick.
    ''' </summary>
    Dim _parametersTable As DataTable

    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles Me.Load

        Try
            FormNameBarStaticItem.Caption = Me.Name
            _webServiceConfigBal = New CLS_WebServiceConfig_BAL
            ' The key must match the Clave written in ApplySettings, or a saved record would not
            ' be found on the next load.
            _webServiceConfig = _webServiceConfigBal.GetEntityObject("facturar->pac->timbrado")
            ' An exception from the lookup or from LoadSettings skips the table setup and falls
            ' through to the warning.
            Call LoadSettings()

            _parametersTable = New DataTable
            _parametersTable.Columns.Add("Propiedad")
            _parametersTable.Columns.Add("Valor")
            ParametersGridControl.DataSource = _parametersTable
        Catch ex As Exception
            MessageBox.Show(String.Format("No se cargar la ventana.{0}", ex.Message), "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub OnSaveItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try 'Guardamos los datos desde FORMulario hacia el OBJETO DE NEGOCIOS
                ' ValidateData only checks the URL. On False nothing is saved and the form stays
                ' open, while Finally still restores the cursor and flag.
                If ValidateData() = True Then
                    Call ApplySettings()
                    _webServiceConfigBal.Save(_webServiceConfig)
                    MessageBox.Show("Los datos han quedado grabados.", "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Close runs only after Save returned without throwing.
                    Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("No se han podido guardar los datos.{0}", ex.Message), "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub OnDeleteButtonClick(sender As Object, e As EventArgs) Handles DeleteButton.Click
        If bEnableEvents = True Then

            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim selectedRows As New List(Of DataRow)
                ' GetSelectedRows yields row handles, and group rows have no data row, so they are
                ' skipped. GetRow returns the bound DataRowView, whose Row is the DataRow to
                ' remove.
                For Each Row As Integer In ParametersGridView.GetSelectedRows
                    If Not ParametersGridView.IsGroupRow(Row) Then
                        selectedRows.Add(ParametersGridView.GetRow(Row).Row)
                    End If
                Next
                ' Exit Sub inside the Try still runs Finally, so the cursor and the bEnableEvents
                ' flag are restored on every early exit.
                If selectedRows.Count <= 0 Then
                    MessageBox.Show("No se ha seleccionado ningún Parámetro.", "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                If MessageBox.Show("Las Configuraciones serán eliminadas. ¿Desea continuar?", "Configuraciones", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    Exit Sub
                End If
                ' DataRows are collected first because row handles are positions that would shift
                ' as rows are removed.
                For Each row As DataRow In selectedRows
                    _parametersTable.Rows.Remove(row)
                Next
            Catch ex As Exception
                MessageBox.Show(String.Format("No se han podido guardar los datos.{0}", ex.Message), "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub OnInvokeButtonClick(sender As Object, e As EventArgs) Handles InvokeButton.Click
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            ' Created before the input checks so that Finally can always dispose it, even after an
            ' early Exit Sub.
            Dim splash As New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), False, False)

            Try
                If String.IsNullOrWhiteSpace(UrlTextEdit.Text) Then
                    MessageBox.Show("Debe especificar la dirección URL del Web Service", "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If String.IsNullOrWhiteSpace(OperationTextEdit.Text) Then
                    MessageBox.Show("Debe especificar la dirección XMLNS del Web Service ", "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                splash.ShowWaitForm()
                splash.SetWaitFormCaption("Probando Conexión")
                splash.SetWaitFormDescription("Espere por favor...")
                Dim parameters As New Dictionary(Of String, String)
                ' Duplicate property names keep only the first row. For example, rows X=1 and X=2
                ' send X=1.
                For Each Row As DataRow In _parametersTable.Rows
                    If parameters.ContainsKey(Row("Propiedad").ToString) = False Then
                        parameters.Add(Row("Propiedad").ToString, Row("Valor").ToString)
                    End If
                Next

                splash.SetWaitFormDescription("Enviando petición al Web Service")
                Dim wsBal As New CLS_WELLARIO_BAL
                wsBal.WebServiceUrl = UrlTextEdit.Text.Trim

                ' A blank namespace box keeps the default xmlns of CLS_WELLARIO_BAL instead of
                ' sending an empty one.
                wsBal.xmlns = (If(String.IsNullOrWhiteSpace(XmlnsTextEdit.Text.Trim), wsBal.xmlns, XmlnsTextEdit.Text.Trim))

                ' The trimmed URL and the namespace set above travel on the business object. The
                ' operation text, the dictionary and the check box state are passed as arguments.
                Dim response As WsResponseInfo = wsBal.Invoke(OperationTextEdit.Text, parameters, OptionCheckEdit.Checked)
                If response Is Nothing Then
                    Throw New Exception("No se ha encontrado respuesta del Servicio.")
                End If
                ' Only an empty ResponseString counts as failure. With both Status and Message
                ' present the error reads "Status: [..]" and "Message: [..]" on two lines. With
                ' only one present, that one is used, and with neither the generic text is used.
                If String.IsNullOrWhiteSpace(response.ResponseString) = True Then
                    If response.ResponseExceptionInfo IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(response.ResponseExceptionInfo.Status) = False AndAlso
                            String.IsNullOrWhiteSpace(response.ResponseExceptionInfo.Message) = False Then
                            Throw New Exception(String.Format("Status: [{0}]" & vbNewLine & "Message: [{1}]", response.ResponseExceptionInfo.Status, response.ResponseExceptionInfo.Message))

                        ElseIf String.IsNullOrWhiteSpace(response.ResponseExceptionInfo.Status) = False Then
                            Throw New Exception(response.ResponseExceptionInfo.Status)
                        ElseIf String.IsNullOrWhiteSpace(response.ResponseExceptionInfo.Message) = False Then
                            Throw New Exception(response.ResponseExceptionInfo.Message)
                        Else
                            Throw New Exception("No se ha encontrado respuesta del Servicio.")
                        End If
                    Else
                        Throw New Exception("No se ha encontrado respuesta del Servicio.")
                    End If
                End If

                Try
                    ' The request is written next to the program while the viewer is open. Write
                    ' errors are ignored, and Finally deletes the file after the dialog closes.
                    IO.File.WriteAllText(IO.Path.Combine(Environment.CurrentDirectory, "timbrado_prueba.xml"), response.RequestString)
                Catch
                End Try

                ' The wait form is closed before the modal viewer so that it does not stay over
                ' the dialog.
                If splash.IsSplashFormVisible Then
                    splash.CloseWaitForm()
                End If
                ' The response XML is wrapped as the CFDXML of a CLS_ComprobanteInfo so the
                ' invoice XML viewer can display it.
                Dim frm As New InvoiceXmlViewerForm(New CLS_ComprobanteInfo() With {.CFDXML = response.ResponseString})
                frm.Text = "Respuesta del Web Service (Timbrado)"
                frm.StartPosition = FormStartPosition.CenterParent
                frm.ShowDialog()

            Catch ex As Exception
                ' The splash is closed before the error box so the message is not hidden behind
                ' it.
                If splash.IsSplashFormVisible Then
                    splash.CloseWaitForm()
                End If
                MessageBox.Show(String.Format("Ocurrió un error al probar la conexión.{0}", ex.Message), "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Try
                    ' Runs on success and on failure. A missing file or a delete error is ignored.
                    IO.File.Delete(IO.Path.Combine(Environment.CurrentDirectory, "timbrado_prueba.xml"))
                Catch
                End Try
                ' The visibility check avoids closing a wait form that the success or error path
                ' has already closed.
                If splash.IsSplashFormVisible Then
                    splash.CloseWaitForm()
                End If
                splash.Dispose()

                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#Region " Rutinas del Modelo " ' ***************************************************************

    Private Sub LoadSettings()
        ' With no loaded record the boxes keep their designer values.
        If _webServiceConfig Is Nothing = False Then
            With _webServiceConfig
                UrlTextEdit.Text = .URL
                XmlnsTextEdit.Text = .XMLNS
            End With
        End If
    End Sub
    Private Sub ApplySettings()
        If _webServiceConfig Is Nothing = True Then
            ' The new entity gets its key below, so Save stores a record that OnFormLoad will find
            ' next time.
            _webServiceConfig = New CLS_WebServiceConfig_Info
        End If
        With _webServiceConfig
            .Clave = "facturar->pac->timbrado"
            .URL = UrlTextEdit.Text.Trim
            .XMLNS = XmlnsTextEdit.Text.Trim
            ' A blank namespace is replaced by a fixed value, so the stored XMLNS is never blank
            ' after saving.
            If String.IsNullOrWhiteSpace(_webServiceConfig.XMLNS) Then
                _webServiceConfig.XMLNS = "PQEQWEQ"
            End If
        End With
    End Sub

#End Region

#Region " Rutinas de Validación de Datos "

    Private Function ValidateData() As Boolean
        'Como el modelo de objetos de negocios se encargará de las demás validaciones, lo dejaré sólo para esta validación
        If String.IsNullOrWhiteSpace(UrlTextEdit.Text) = True Then
            ' Focus moves to the URL box before the message so the user can type straight after
            ' closing it.
            UrlTextEdit.Focus()
            MessageBox.Show("Se requiere que introduzca la URL del Web Service.", "Configuraciones", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Else
            Return True
        End If
    End Function

#End Region


End Class
