' Loads the import screen's settings from the general configuration and runs the batch import of
' XML vouchers found in a folder. LoadImportOptions fills the grid's DataTable, the error and
' processed folder fields and the auto-import check boxes. It then either binds the branch-office
' lookup or, when no branch book has rows, fills the three XML source folders. GetDirectoryFiles
' reads the XML files in a date range and builds one grid row per file through ImportDocument. It
' hands each row to ImportComprobante, which runs Import against each matching company's database
' by temporarily switching the shared connection string.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.GLOBAL

Namespace Forms
Partial Public Class GuardataImportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "METHODS"

#Region "LoadImportOptions"
    ''' <summary>
    ''' The grid's DataTable is created here, so GetDirectoryFiles can later count its existing rows
    ''' to number new ones.
    ''' </summary>
    Private Sub LoadImportOptions()
        generalConfigBAL = New CLS_GeneralConfigBAL
        generalConfigInfo = generalConfigBAL.GetGeneralConfig

        ' Creamos la tabla que se va a visualizar.
        m_DataSource = CreateSourceTable()
        Me.ValidatedFilesGridControl.DataSource = m_DataSource

        With generalConfigInfo
            If generalConfigInfo IsNot Nothing Then
                ' Both folders are created up front when missing; an empty or invalid path in the
                ' configuration makes CreateDirectory throw out of this method.
                If Not System.IO.Directory.Exists(.ImportErrorPath) Then System.IO.Directory.CreateDirectory(.ImportErrorPath)
                If Not System.IO.Directory.Exists(.ImportProcesedPath) Then System.IO.Directory.CreateDirectory(.ImportProcesedPath)

                ImportErrorPathButtonEdit.Text = .ImportErrorPath
                ImportProcesedPathButtonEdit.Text = .ImportProcesedPath
            End If
        End With

        With generalConfigInfo
            If generalConfigInfo IsNot Nothing Then
                ' IIf evaluates both branches and returns Object, so the flag is converted to
                ' Boolean on assignment; a DBNull value leaves the box unchecked.
                ClienteCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportClient), .AutoImportClient, False)
                ProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplier), .AutoImportSupplier, False)
                TrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajador), .AutoImportTrabajador, False)
                ProductoCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportProducts), .AutoImportProducts, False)
                ProdProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplierProducts), .AutoImportSupplierProducts, False)
                ProdTrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajadorProducts), .AutoImportTrabajadorProducts, False)
                ChkEValidaEstatusSAT.Checked = IIf(Not IsDBNull(.ValidarEstatusSAT), .ValidarEstatusSAT, False)
            End If
        End With

        Dim generalSucursalBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim generalSucursalDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

        ' Stays Nothing when the aud_sucursales book does not exist, which sends control to the
        ' folder-based branch below.
        generalSucursalDataset = Nothing
        ' Comprobamos que el Book exista.
        If generalSucursalBal.ChkifBookExists("aud_sucursales") Then generalSucursalDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("aud_sucursales", "")
        ' Si es que el Book existe cargamos las sucursales en el combo.
        If generalSucursalDataset IsNot Nothing AndAlso generalSucursalDataset.HeaderTable.Rows.Count > 0 Then
            ' Configuramos el combo.
            With SucursalLookUpEdit
                .Properties.DataSource = generalSucursalDataset.HeaderTable
                .Properties.DisplayMember = "Nombre"
                ' Rows are shown by Nombre but the selected value is NUM_DOC, and SucursalParam is
                ' converted to Decimal before being set as that value.
                .Properties.ValueMember = "NUM_DOC"
            End With

            ' Only a warning: the lookup stays configured even when the ImportFilePath column is
            ' missing.
            If Not generalSucursalDataset.HeaderTable.Columns.Contains("ImportFilePath") Then
                MessageBox.Show("Para que la importación funcione por sucursal, deber crear y configurar el campo [ImportFilePath] en el book [Aud_Sucursales].")
            End If

            If SucursalParam IsNot Nothing Then
                Me.bEnableEvents = True
                SucursalLookUpEdit.EditValue = CDec(SucursalParam)
                End
            End If
        Else
            ' Without branch offices the branch selector is hidden and RibbonPageGroup2 is made
            ' visible instead.
            SucursalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
            RibbonPageGroup2.Visible = True
            With generalConfigInfo
                If generalConfigInfo IsNot Nothing Then
                    Dim directorioRecepcion As String = ""
                    Dim directorioRecibidas As String = ""
                    Dim directorioRecibos As String = ""
                    Try
                        ' ImportXmlPath holds comma-separated folders: entry 0 for reception, 1
                        ' for received and 2 for receipts. A folder that does not exist is
                        ' re-rooted on the drive of the current directory, so D:\XML\Entrada,
                        ' missing while running from C:\App, becomes C:\XML\Entrada.
                        directorioRecepcion = generalConfigInfo.ImportXmlPath.Split(","c)(0)
                        If Not IO.Directory.Exists(directorioRecepcion) Then
                            ' For a relative path GetPathRoot returns an empty string, so the
                            ' whole relative path is prefixed with the new root.
                            Dim rutaSinRaiz = directorioRecepcion.Substring(IO.Path.GetPathRoot(directorioRecepcion).Length)
                            Dim NuevaRaiz = IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            directorioRecepcion = NuevaRaiz + rutaSinRaiz
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' With fewer than two entries in the setting, Split(...)(1) throws and the
                        ' empty catch leaves directorioRecibidas empty; each of the three blocks
                        ' fails independently.
                        directorioRecibidas = generalConfigInfo.ImportXmlPath.Split(","c)(1)
                        If Not IO.Directory.Exists(directorioRecibidas) Then
                            Dim rutaSinRaiz = directorioRecibidas.Substring(IO.Path.GetPathRoot(directorioRecibidas).Length)
                            Dim nuevaraiz = IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            directorioRecibidas = nuevaraiz + rutaSinRaiz
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        directorioRecibos = generalConfigInfo.ImportXmlPath.Split(","c)(2)
                        If Not IO.Directory.Exists(directorioRecibos) Then
                            Dim rutaSinRaiz = directorioRecibos.Substring(IO.Path.GetPathRoot(directorioRecibos).Length)
                            Dim nuevaraiz = IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            directorioRecibos = nuevaraiz + rutaSinRaiz
                        End If
                    Catch ex As Exception
                    End Try

                    ' Each field receives its folder even when only some entries resolved;
                    ' unresolved ones show empty.
                    ImportXmlPathButtonEdit.Text = directorioRecepcion
                    ImportXMLRecibidasEdit.Text = directorioRecibidas
                    ImportXMLRecibosEdit.Text = directorioRecibos
                End If
            End With
        End If

    End Sub
#End Region

#Region "GetDirectoryFiles_"
    ''' <summary>
    ''' MoveXML decides whether the error and processed folders from the screen are used or empty
    ''' strings are passed on to the import and move steps.
    ''' </summary>
    Private Sub GetDirectoryFiles(ByVal Directory As String, ByVal MoveXML As Boolean)
        Try
            ' Obtenemos los archivos del directorio y sub-directorios que dentro del rango de fechas elegidos.
            SetProgramMessage("Obteniendo información del directorio...")
            ' The lower bound is inclusive and defaults to Date.MinValue. The upper bound is
            ' exclusive: the start of the day after FfinTextEdit, so a file created late on the
            ' end day still passes, or the current time when no end date is set.
            Dim FileList = (From FileItem In New System.IO.DirectoryInfo(Directory).GetFiles("*.xml", System.IO.SearchOption.AllDirectories) Where FileItem.CreationTime >= IIf(FiniTextEdit.EditValue IsNot Nothing, FiniTextEdit.DateTime, Date.MinValue) AndAlso FileItem.CreationTime < IIf(FfinTextEdit.EditValue IsNot Nothing, FfinTextEdit.DateTime.AddDays(1), DateTime.Now)).ToArray

            ' With no matching files nothing is imported and only the status message is cleared.
            If FileList.Length > 0 Then
                Dim ErrorPath As String = IIf(MoveXML, ImportErrorPathButtonEdit.Text, String.Empty)
                Dim ProcessedPath As String = IIf(MoveXML, ImportProcesedPathButtonEdit.Text, String.Empty)

                ' Instanciamos el objeto para obtener la configuración general.
                Dim ConfigGenBal As New CLS_GeneralConfigBAL
                SetProgramMessage("Obteniendo información de la configuración general...")
                Dim ConfigGenInfo = ConfigGenBal.GetGeneralConfig

                ' Dentro de esta sección se van a importar los archivos localizados.
                SplashScreenManager2.ShowWaitForm()
                SplashScreenManager2.SetWaitFormCaption("Obteniendo informacion del  comprobante")
                Application.DoEvents()

                ' RowStart is the one-based number of the next grid row: with 4 rows already
                ' loaded it starts at 5, and focusing RowStart - 1 after the file selects
                ' zero-based handle 4.
                Dim RowStart = TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Count + 1
                Dim FileNumber = 1

                SetProgramMessage("Inicia el ciclo entre los documentos...")

                For Each File In FileList
                    ' Actualizamos el texto en el splash, con la operación actual y el archivo a procesar.
                    SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1}", FileNumber, FileList.Count))
                    ' Creamos una nueva entidad de la bitacora para hacer la importación del archivo actual.
                    Dim BitacoraInfo As CLS_BitacoraInfo = Nothing
                    ' A failure for one file is swallowed so the loop goes on with the next; a
                    ' file that fails before the move step stays where it is.
                    Try
                        ' The row built here carries the ResultMessage, FullFileName and
                        ' FechaFacturacion columns read below and is the input for the addenda,
                        ' complement and import steps.
                        Dim NewDataRow = ImportDocument(ConfigGenInfo, File.FullName, ErrorPath, BitacoraInfo)

                        Dim AddendanumOrden As New CLS_AddendaNumOrden_Info
                        Dim ValesDeDespensa As New CLS_ValesDeDespensa_Info

                        ' The order-number addenda is read only when IsMisatix is set; otherwise
                        ' an empty instance is passed to the import.
                        If IsMisatix Then
                            AddendanumOrden = GetAddendanumOrden(NewDataRow, AddendanumOrden)
                        End If

                        ' The vouchers complement is read for every file, unlike the order-number
                        ' addenda.
                        ValesDeDespensa = GetComplementoValesDeDespensa(NewDataRow, ValesDeDespensa)

                        ImportComprobante(NewDataRow, RowStart, BitacoraInfo, ProcessedPath, ErrorPath, AddendanumOrden, ValesDeDespensa)

                        ' Guardamos las entidades.
                        Dim ResultMessage As String = NewDataRow.Item("ResultMessage").ToString()
                        ' Success is recognised only by the text IMPORTADO OK anywhere in
                        ' ResultMessage, compared in upper case; any other message sends the file
                        ' to ErrorPath.
                        If ResultMessage.ToUpper.Contains("IMPORTADO OK") Then
                            ' Movemos el XML del comprobante.
                            Dim BorrarAlImportar As Boolean = False
                            Try
                                ' If CustomField2 cannot be read or converted to Boolean, the
                                ' empty catch keeps False and the file is moved rather than
                                ' deleted.
                                BorrarAlImportar = ServerConfigInfo.CustomField2
                            Catch
                            End Try

                            If BorrarAlImportar Then
                                IO.File.Delete(NewDataRow.Item("FullFileName"))
                            Else
                                ' The suffix is an underscore plus the four-digit year and
                                ' two-digit month of FechaFacturacion.
                                CLS_IoXMLBAL.Movexml(NewDataRow.Item("FullFileName"), ProcessedPath, CDate(NewDataRow.Item("FechaFacturacion")).ToString("_yyyyMM"))
                            End If
                        Else
                            ' Cuando hubo un error.
                            CLS_IoXMLBAL.Movexml(NewDataRow.Item("FullFileName"), ErrorPath, "")
                        End If
                    Catch ex As Exception
                    End Try
                    ' Escogemos el último registro del DataGrid de visualización.
                    ValidateFiles1GridView.FocusedRowHandle = RowStart - 1

                    ' Incrementamos el contador de la fila y el número de archivos revisados.
                    RowStart += 1
                    FileNumber += 1

                    ' Refrescamos la pantalla.
                    Application.DoEvents()
                Next
            End If
        Catch ex As Exception
            ' Errors outside the per-file block, such as a missing Directory, are rethrown with
            ' the stack trace folded into the message.
            Throw New Exception(String.Format("{0}: {1}{2}", ex.Message, vbCrLf, ex.StackTrace))
        Finally
            SetProgramMessage("")
            ' Runs on every exit path, so the wait form does not stay open after an error.
            If SplashScreenManager2.IsSplashFormVisible Then SplashScreenManager2.CloseWaitForm()
        End Try
    End Sub

#Region "ImportComprobante"

    ''' <summary>
    ''' Counter, BitacoraInfo, the paths and both complement objects are forwarded unchanged to each
    ''' Import call; only the connection string differs between calls.
    ''' </summary>
    Private Sub ImportComprobante(ByVal Row As DataRow, ByVal Counter As Integer, ByVal BitacoraInfo As CLS_BitacoraInfo, ProcessedPath As String, ErrorPath As String, AddendanumOrden As CLS_AddendaNumOrden_Info, ValesDeDespensa As CLS_ValesDeDespensa_Info)
        Dim ConnString As String = CONFIG.SystemConnectionString
        Dim RFCConexion As String = ""
        Dim ReceptorConexion As String = ""

        Dim listadoRFC = New CLS_ComConBAL()
        Dim listado As New List(Of Facturak.Entity.CLS_CompConInfo)

        listado = listadoRFC.GetEntityObjects

        ' Every company is checked against both tax IDs, so with duplicate RFC entries the last
        ' matching one in the list wins.
        For Each item In listado
            If item.RFC = Row.Item("RFCEmisor") Then
                RFCConexion = item.Conn
            End If

            If item.RFC = Row.Item("RFCReceptor") Then
                ReceptorConexion = item.Conn
            End If
        Next
        ' Import runs once per matching company: with the default connection when neither tax ID
        ' matches, and twice (issuer's database, then receiver's) when both match registered
        ' companies in different databases.
        If RFCConexion = "" AndAlso ReceptorConexion = "" Then
            ' This call sits outside the Try and runs with the connection string that was current
            ' on entry.
            Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath, AddendanumOrden, ValesDeDespensa)
        End If
        Try
            If RFCConexion <> "" Then
                CONFIG.SystemConnectionString = RFCConexion
                Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath, AddendanumOrden, ValesDeDespensa)
            End If
            ' When issuer and receiver share a database the second import is skipped, so the
            ' voucher is not imported twice into it.
            If ReceptorConexion <> "" AndAlso ReceptorConexion <> RFCConexion Then
                CONFIG.SystemConnectionString = ReceptorConexion
                Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath, AddendanumOrden, ValesDeDespensa)
            End If
        Finally
            ' CONFIG.SystemConnectionString is shared state; the original value saved at the start is
            ' put back after the per-company imports, even when one of them fails.
            CONFIG.SystemConnectionString = ConnString
        End Try
    End Sub

#End Region

#End Region

#End Region

End Class
End Namespace
