' Loads the general import configuration into the form and lets the user pick a book, which then
' reloads the task grid through a wait form. It also adds parsed XML files as grid rows, handles
' the folder-browse buttons, and classifies a single CFDI task row by cancellation status.
' LoadGeneralConfiguration must run first, because it creates the DataTable behind TareasGRD that
' the other methods cast and fill. The bEnableEvents flag is shared state: it stops the
' book-change handler from running again while it is already running. The _generalConfig field is
' also shared across these methods.
Imports System.IO
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Partial Public NotInheritable Class BookExportForm
    Inherits eBookGeneralRibbonForm
    REM/// <summary>
    REM/// Object used to manage the general Config info data
    REM/// </summary>
    REM/// <summary>
    REM/// Object used to manage the general Config info Entity
    REM/// </summary>

    ''' <summary>
    ''' Metodo que se ejecuta cuando cambia el valor del libro seleccionado
    ''' </summary>
    ''' <param name="sender">Objeto que provoca el evento</param>
    ''' <param name="e">Argumentos del evento</param>
    Private Sub LookUpEditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Reentrancy guard: the flag is cleared for the whole handler, so value changes made
        ' inside it (such as setting TarBookCBK) do not run it again; the Finally block restores
        ' it even after an early Return.
        If (Not bEnableEvents) Then
            Return
        End If
        bEnableEvents = False
        Try
            Me.SetProgramMessage("Inicializando datos")
            If Me.DefaultBookCBK.EditValue Is Nothing Then
                MessageBox.Show("Error: El tipo de libro es inválido. [1]")
                Return
            End If
            ' EditValue must be numeric before it is converted, so a value such as "12" passes and
            ' text such as "abc" shows the error instead of throwing.
            If Not IsNumeric(Me.DefaultBookCBK.EditValue) Then
                MessageBox.Show("Error: El tipo de libro es inválido. [1]")
                Return
            End If
            Dim IdLibro As Integer = CType(Me.DefaultBookCBK.EditValue, Integer)

            ' The lookup table is the one LoadGeneralConfiguration bound from BookDS.HeaderTable;
            ' when it is null or empty, nothing is reloaded and no message is shown.
            Dim TableList As DataTable = CType(Me.IdBookCBK.Properties, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEditBase).DataSource
            If Not TableList Is Nothing AndAlso TableList.Rows.Count > 0 Then
                If Not TableList.Columns.Contains("LibroID") Then
                    MessageBox.Show("Error: No se encontro la columna 'LibroID' en el origen de datos del Selector..")
                    Return
                End If
                ' Builds a filter such as "TarID = 7" for IdLibro 7; only the first matching row
                ' is used to pick the LibroID.
                Dim Rows() As DataRow = TableList.Select(String.Format("TarID = {0}", IdLibro), _
                                                         String.Empty, DataViewRowState.CurrentRows)
                'Aunque no esta validado deberia de haber un bookid si se encontro el libro
                If Not Rows Is Nothing AndAlso Rows.Length > 0 Then
                    Me.TarBookCBK.EditValue = Rows(0)("LibroID").ToString()

                    Dim TareasTable As DataTable = DirectCast(Me.TareasGRD.DataSource, DataTable)
                    ' The old task rows are removed before the reload, and TarID gets a default so
                    ' that rows added later carry the selected book id; CreateImportTable defines
                    ' the TarID column this needs.
                    TareasTable.Clear()
                    TareasTable.Columns("TarID").DefaultValue = IdLibro

                    ' Exceptions thrown by the reload, already wrapped with message and stack
                    ' trace, reach the Catch below and are shown to the user.
                    Me.ReloadWithWaitForm(Me.TarBookCBK.EditValue, True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds an empty, untyped task table, so every column is created with the DataColumn default
    ''' String type; the grid and AddXmlFileRow rely on this column set.
    ''' </summary>
    Private Function CreateImportTable() As DataTable
        Dim Table As DataTable = New DataTable()
        Dim Columns() As String = {"TarJALid", "TarBookID", "TarDtoID1", "TarDtoID11", "TarTipID", "TarCta", _
                                   "TarCtaEdo", "TarCtaActGlobal", "TarCtaActPrefix", "TarCtaInv", "TarCtaIvaPrd", _
                                   "TarVarID", "TarTipoCuentaBenID1", "TarTipoCuentaBenID2", "TarTipoCuentaBenID3", _
                                   "TarTMovID", "TarTDocID", "TarDefCentro", "TarCCosto", "TarSubCta", "TarEmaID", "TarSucID", _
                                   "TarTipoCuenta", "TarCtaPasGlobal", "TarID", "TarCtaPreOperativa", "TarPlaID", "TarTipoPlaza", _
                                   "TarEstatus"}
        For Each Column As String In Columns
            Dim nColumn As DataColumn = New DataColumn(Column)
            Table.Columns.Add(nColumn)
        Next

        Return Table
    End Function

    ''' <summary>
    ''' Delegates parsing to CLS_IoXMLBAL.GetXmlFileInfo, passing the grid's table and the log
    ''' object ByRef so the callee can update it, then appends the returned row to that same table.
    ''' </summary>
    Public Function AddXmlFileRow(ByVal pConf As CLS_GeneralConfigInfo, _
              ByVal pPath As String, ByVal pNombre As String, ByRef pBitacora As CLS_BitacoraInfo) As DataRow
        Dim Rdo As DataRow

        Dim IoXmlBal As CLS_IoXMLBAL = New CLS_IoXMLBAL()
        Rdo = IoXmlBal.GetXmlFileInfo(pConf.TipoFecha, pPath, pNombre, _
                           TryCast(Me.TareasGRD.DataSource, DataTable), pBitacora, False)

        TryCast(Me.TareasGRD.DataSource, DataTable).Rows.Add(Rdo)

        'Guardardamos los objetos de la lista complemento comercio exterior de la factura
        _complementoComercioExteriorList = IoXmlBal.ComplementoComercioExteriorInfoFile

        ' Lets the UI repaint between files when many rows are added in a loop.
        Application.DoEvents()
        Return Rdo
    End Function

    Private Sub LoadGeneralConfiguration()
        ' Each call replaces the grid source with a fresh empty table, so any rows loaded earlier
        ' are discarded.
        Me._configBal = New CLS_GeneralConfigBAL
        Me._generalConfig = Me._configBal.GetGeneralConfig()
        Me._booksTable = Me.CreateImportTable()

        Me.TareasGRD.DataSource = Me._booksTable

        If Not Me._generalConfig Is Nothing Then
            Dim ConfigObject As CLS_GeneralConfigInfo = Me._generalConfig
            ' Missing error and processed folders are created up front; there is no Try here, so a
            ' failure while creating them propagates to the caller.
            If Not Directory.Exists(ConfigObject.ImportErrorPath) Then
                ' Try to create the directory.
                Directory.CreateDirectory(ConfigObject.ImportErrorPath)
            End If
            If Not Directory.Exists(ConfigObject.ImportProcesedPath) Then
                ' Try to create the directory.
                Directory.CreateDirectory(ConfigObject.ImportProcesedPath)
            End If

            Me.txtCtasContables.Text = ConfigObject.ImportErrorPath
            Me.txtNamPolClas.Text = ConfigObject.ImportProcesedPath
            ConfigObject = Nothing
        End If

        If Not Me._generalConfig Is Nothing Then
            Dim ConfigObject As CLS_GeneralConfigInfo = Me._generalConfig
            ' IIf evaluates both branches, then falls back to False when the stored setting is
            ' DBNull; the chosen value is implicitly converted to Boolean.
            Me.AutoAfectables.Checked = IIf(Not IsDBNull(ConfigObject.AutoImportClient), ConfigObject.AutoImportClient, False)
            Me.AutoAfectablesProvedor.Checked = IIf(Not IsDBNull(ConfigObject.AutoImportSupplier), ConfigObject.AutoImportSupplier, False)
            Me.AutoAfectablesTrabajador.Checked = IIf(Not IsDBNull(ConfigObject.AutoImportTrabajador), ConfigObject.AutoImportTrabajador, False)
            Me.AutoProducts.Checked = IIf(Not IsDBNull(ConfigObject.AutoImportProducts), ConfigObject.AutoImportProducts, False)
            Me.AutoProductsProvedor.Checked = IIf(Not IsDBNull(ConfigObject.AutoImportSupplierProducts), ConfigObject.AutoImportSupplierProducts, False)
            Me.AutoProductsTrabajador.Checked = IIf(Not IsDBNull(ConfigObject.AutoImportTrabajadorProducts), ConfigObject.AutoImportTrabajadorProducts, False)
            Me.ValidarSAT.Checked = IIf(Not IsDBNull(ConfigObject.ValidarEstatusSAT), ConfigObject.ValidarEstatusSAT, False)
            ConfigObject = Nothing
        End If

        Dim oServicemmBook As CLS_Book = New CLS_Book()
        Dim BookDS As CLS_BookDataset = Nothing

        ' The book selector is only populated when the "DistribuidoresExcel" book exists and has
        ' header rows; otherwise the Else branch hides it and shows path fields instead.
        If oServicemmBook.ChkifBookExists("DistribuidoresExcel") Then
            BookDS = New CLS_BookDataset("DistribuidoresExcel", String.Empty)
        End If
        If Not BookDS Is Nothing AndAlso BookDS.HeaderTable.Rows.Count > 0 Then
            Me.IdBookCBK.Properties.DataSource = BookDS.HeaderTable
            Me.IdBookCBK.Properties.DisplayMember = "BookName"
            Me.IdBookCBK.Properties.ValueMember = "BookId"

            'Validacion de columnas requeridas para control
            If Not BookDS.HeaderTable.Columns.Contains("LibroID") Then
                MessageBox.Show("Error: No se encontro la columna 'LibroID' en el origen de datos de libros..")
            End If

            ' Events are enabled before the last book is assigned, so the value-changed handler's
            ' guard does not skip it and the grid reloads for that book; ObtenerUltimoLibro is
            ' called twice, once to test and once for the value.
            If Not Me.ObtenerUltimoLibro() Is Nothing Then
                Me.bEnableEvents = True
                Me.DefaultBookCBK.EditValue = CType(Me.ObtenerUltimoLibro(), System.Decimal)
            End If

        Else
            Me.TarBookLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
            Me.IdBookCBK.Visible = False


            If Not Me._generalConfig Is Nothing Then
                Dim ConfigObject As CLS_GeneralConfigInfo = Me._generalConfig
                Dim DefaultArrivePath As String = String.Empty
                Dim DefaultProductPath As String = String.Empty
                Dim DefaultTarPath As String = String.Empty
                Try
                    ' ImportXmlPath is a comma list read by position: 0 is the arrival path, 1 the
                    ' product path and 2 the task path. A missing entry throws and is swallowed,
                    ' which leaves that path empty. A folder that does not exist is rebased onto
                    ' the current directory's drive, e.g. "D:\Xml\In" run from "C:\App" becomes
                    ' "C:\Xml\In".
                    DefaultArrivePath = Me._generalConfig.ImportXmlPath.Split(CChar(","))(0)
                    If Not Directory.Exists(DefaultArrivePath) Then
                        Dim nPath As String = DefaultArrivePath.Substring(Path.GetPathRoot(DefaultArrivePath).Length)
                        DefaultArrivePath = Path.GetPathRoot(Environment.CurrentDirectory) & nPath
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Same rebasing as the first path, applied to the second comma entry.
                    DefaultProductPath = Me._generalConfig.ImportXmlPath.Split(CChar(","))(1)
                    If Not Directory.Exists(DefaultProductPath) Then
                        Dim nPath As String = DefaultProductPath.Substring(Path.GetPathRoot(DefaultProductPath).Length)
                        DefaultProductPath = Path.GetPathRoot(Environment.CurrentDirectory) & nPath
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' Same rebasing, applied to the third comma entry.
                    DefaultTarPath = Me._generalConfig.ImportXmlPath.Split(CChar(","))(2)
                    If Not Directory.Exists(DefaultTarPath) Then
                        Dim nPath As String = DefaultTarPath.Substring(Path.GetPathRoot(DefaultTarPath).Length)
                        DefaultTarPath = Path.GetPathRoot(Environment.CurrentDirectory) & nPath
                    End If
                Catch ex As Exception

                End Try

                Me.TarPathTB.Text = DefaultArrivePath
                Me.TarJalPathTB.Text = DefaultProductPath
                Me.TarIedPathTB.Text = DefaultTarPath
            End If
        End If
    End Sub

    Private Sub ReloadWithWaitForm(ByVal pTarBook As String, ByVal pPasarReferencia As Boolean)
        Try
            Me.SetProgramMessage("Cargando Opciones terminar el proceso")
            Dim GeneralSvr As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL
            Me.SetProgramMessage("Obteniendo configuración general")
            Dim DefaultInfo As CLS_GeneralConfigInfo = GeneralSvr.GetGeneralConfig

            ' The wait form is shown before the import and closed in Finally, but only when it is
            ' visible, so a failure before ShowWaitForm does not try to close it.
            Me.SplashManager.ShowWaitForm()
            Me.SplashManager.SetWaitFormCaption("Espere un momento")
            Application.DoEvents()
            Me.SetProgramMessage("Leyendo archivos de Tareas..")

            Me.ImportDirectory(pTarBook, False)
        Catch ex As Exception
            ' Wraps any failure in a new exception: {0} is the message, {1} is a double carriage
            ' return used as separator, and {2} is the original stack trace.
            Throw New Exception(String.Format("Hubo un error al iniciar el proceso de importación.{1}" & _
                                               "Mensaje: {0}{1}StackTrace: {2}", ex.Message, vbCr & vbCr, ex.StackTrace))
        Finally
            Me.SetProgramMessage(String.Empty)
            If Me.SplashManager.IsSplashFormVisible Then
                Me.SplashManager.CloseWaitForm()
            End If
        End Try
    End Sub

    Private Sub BrowseFolderButtonClick(ByVal sender As System.Object, _
                             ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Try
            ' Cancelling the dialog, or returning an empty path, leaves the editor text unchanged;
            ' the editor that raised the event receives the chosen folder.
            If Me.FBD.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(Me.FBD.SelectedPath) Then
                TryCast(sender, DevExpress.XtraEditors.ButtonEdit).Text = Me.FBD.SelectedPath
            End If
        Catch ex As Exception
            ' A sender that is not a ButtonEdit makes TryCast return Nothing, and the resulting
            ' exception is shown here with its stack trace.
            MessageBox.Show(ex.Message & vbCr & vbCr & ex.StackTrace, _
                                 "Se ha presentado un error.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    Private Sub BrowseSecondaryFolderClick(ByVal sender As System.Object, _
                            ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Try
            ' Same behaviour as BrowseFolderButtonClick, wired to a second set of folder editors.
            If Me.FBD.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(Me.FBD.SelectedPath) Then
                TryCast(sender, DevExpress.XtraEditors.ButtonEdit).Text = Me.FBD.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCr & vbCr & ex.StackTrace, _
                                 "Se ha presentado un error.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <param name="pRow">Informacion que será anexada en el registro de la tarea</param>
    Private Sub ProcessCfdiRecord(ByVal pRow As DataRow)

        ' A company with a nonzero Id must exist before any record is processed; otherwise the
        ' method throws.
        Dim MyCompania As CLS_CompaniaInfo = (New CLS_CompaniaBAL).GetCompaniaInfo
        If MyCompania Is Nothing OrElse MyCompania.Id = 0 Then
            Throw New Exception("No se ha indicado una empresa, cree una empresa antes de ejecutar el proceso")
        End If
        Dim MyTareasBAL As CLS_gMaestraBAL = New CLS_gMaestraBAL()

        Dim TarIeDInfo As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(pRow)
        ' The record id comes from the row's TarIED column; CInt throws if that value is DBNull or
        ' not numeric.
        TarIeDInfo.ID = CInt(pRow("TarIED"))

        If Not TarIeDInfo Is Nothing Then

            Dim ImportaComprobante As Boolean = True
            Dim HasCancelado As Boolean = False

            Dim CanceladosCount As Integer = 0
            Dim PendientesCount As Integer = 0

            MyTareasBAL = New CLS_gMaestraBAL()
            Dim ResultXml As New System.Xml.XmlDocument
            Dim ResultDs As New DataSet

            ' LoadXml throws on malformed XML, so an invalid stored document stops processing of
            ' this record.
            ResultXml.LoadXml(TarIeDInfo.XML)

            Dim MyDataComprobante As CLS_ComprobanteInfo = New CLS_ComprobanteInfo

            MyDataComprobante.CFDXML = TarIeDInfo.XML
            Dim IoXMlBALInstance As New CLS_IoXMLBAL
            ' The addenda node is stripped from the copy in MyDataComprobante.CFDXML, and that
            ' stripped text, not TarIeDInfo.XML, is what the DataSet reads next.
            IoXMlBALInstance.RemoveAddendaNode(MyDataComprobante)

            Dim nSr As System.IO.StringReader = New StringReader(MyDataComprobante.CFDXML)

            ResultDs.ReadXml(nSr)
            Dim ImportaTable As New DataTable

            ' DataSet.ReadXml maps the root element's attributes into the first table, so the
            ' comprobante's "total" attribute is read from its first row; CDec throws if it is
            ' missing or not numeric.
            Dim totalComprobante As Decimal = CDec(ResultDs.Tables(0).Rows(0).Item("total").ToString())

            Dim TarifaBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL()
            Dim MaestraBAL As CLS_gMaestraBAL = New CLS_gMaestraBAL()

            ' ''La siguiente validacion es para los canceladoss no respeta la opcion de no incluir cancelados
            Dim actionComprobante As String = String.Empty

            ' Action codes: "C" keeps the comprobante as net (not cancelled), and "N" marks it
            ' cancelled; any other value counts the record as pending.
            If actionComprobante = "C" Or actionComprobante = "N" Then

                HasCancelado = True
                If actionComprobante = "C" Then
                    ImportaComprobante = True
                End If

                If actionComprobante = "N" Then
                    ImportaComprobante = False
                End If
            End If

            ' Both outcomes set IsValid, and they differ only in Cancelado and the Informacion
            ' text ("CANCELADO" or "NETOS") before the status-change date is saved.
            If HasCancelado Then
                If Not ImportaComprobante Then
                    CanceladosCount += 1
                    TarIeDInfo.Cancelado = True
                    TarIeDInfo.Informacion = "CANCELADO"
                    TarIeDInfo.IsValid = True
                Else
                    TarIeDInfo.Cancelado = False
                    TarIeDInfo.Informacion = "NETOS"
                    TarIeDInfo.IsValid = True
                End If

                If MaestraBAL.ActualizarFechaCambioEstatus(TarIeDInfo) > 0 Then

                End If


            Else

                ' The counters are local to this call, so each processed record starts again from
                ' zero.
                PendientesCount += 1
            End If

            ' Keeps the UI responsive when this method is called for many rows in sequence.
            Application.DoEvents()

        End If
    End Sub

End Class
