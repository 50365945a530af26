' Loads the automatic-import settings into the form and imports XML files from a directory,
' sending each parsed result to one or more company databases. LoadSettings reads the general
' configuration, binds an empty result table to the grid, creates missing error and processed
' folders, and fills the check boxes, path fields and date window. ImportDirectory uses those
' fields: it filters XML files by creation time, parses each with ImportXmlFile and hands the row
' to ProcessRecord. ProcessRecord matches the row's RFC columns against the company list and calls
' ImportRow once per target connection. The process-wide connection string is shared state that
' ProcessRecord swaps and then restores.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports System.IO

Partial Public NotInheritable Class AutoImportForm
    Inherits eBookGeneralRibbonForm
#Region "Programacion"
#Region "Metodos"
    ''' <summary>
    ''' Must run before ImportDirectory, which reads ResultsGrid.DataSource as a DataTable and takes
    ''' the error, processed and date values from the edits filled here.
    ''' </summary>
    Private Sub LoadSettings()
        _generalConfigBal = New BusinessLayer.CLS_GeneralConfigBAL
        _generalConfig = _generalConfigBal.GetGeneralConfig()
        _resultTable = CreateResultTable()

        ResultsGrid.DataSource = _resultTable

        ' Without a configuration, no folders are created and the path edits keep their current
        ' text.
        If _generalConfig IsNot Nothing Then
            With _generalConfig
                If Not Directory.Exists(.ImportErrorPath) Then
                    Directory.CreateDirectory(.ImportErrorPath)
                End If
                If Not Directory.Exists(.ImportProcesedPath) Then
                    Directory.CreateDirectory(.ImportProcesedPath)
                End If
                ErrorPathEdit.Text = .ImportErrorPath
                ProcessedPathEdit.Text = .ImportProcesedPath
            End With
        End If

        If _generalConfig IsNot Nothing Then
            With _generalConfig
                ' Each flag falls back to False when the stored value is DBNull.
                AutoImportClientCheck.Checked = CBool(IIf(Not IsDBNull(.AutoImportClient), .AutoImportClient, False))
                AutoImportSupplierCheck.Checked = CBool(IIf(Not IsDBNull(.AutoImportSupplier), .AutoImportSupplier, False))
                AutoImportWorkerCheck.Checked = CBool(IIf(Not IsDBNull(.AutoImportTrabajador), .AutoImportTrabajador, False))
                AutoImportProductsCheck.Checked = CBool(IIf(Not IsDBNull(.AutoImportProducts), .AutoImportProducts, False))
                AutoImportSupplierProductsCheck.Checked = CBool(IIf(Not IsDBNull(.AutoImportSupplierProducts), .AutoImportSupplierProducts, False))
                AutoImportWorkerProductsCheck.Checked = CBool(IIf(Not IsDBNull(.AutoImportTrabajadorProducts), .AutoImportTrabajadorProducts, False))
                ValidateSatStatusCheck.Checked = CBool(IIf(Not IsDBNull(.ValidarEstatusSAT), .ValidarEstatusSAT, False))
            End With
        End If


        ' CONFIGURACION DE IMPORTACION AUTOMATICA
        AutoImportPanel.Visible = True
        If _generalConfig IsNot Nothing Then
            Try
                ' ImportXmlPath holds up to three comma-separated paths; with "C:\a,C:\b" the
                ' first two edits are filled, index 2 throws, and the empty Catch leaves the third
                ' edit unchanged.
                FirstXmlPathEdit.Text = _generalConfig.ImportXmlPath.Split(","c)(0)
                SecondXmlPathEdit.Text = _generalConfig.ImportXmlPath.Split(","c)(1)
                ThirdXmlPathEdit.Text = _generalConfig.ImportXmlPath.Split(","c)(2)
            Catch
            End Try

            ' With a positive day count such as 3, the window runs from three days before now to
            ' one day before now.
            If GetAutoImportDays() > 0 Then ' IMPORTACION DE XML EN AUTOMATICO
                FromDateEdit.EditValue = DateTime.Now.AddDays(-GetAutoImportDays())
                ToDateEdit.EditValue = DateTime.Now.AddDays(-1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' inChildDirectory decides whether the processed path is passed on for moving files;
    ''' inProcesedPath is used only as the company text in log messages.
    ''' </summary>
    Private Sub ImportDirectory(ByVal inDirectory As String, ByVal inChildDirectory As Boolean, ByVal inProcesedPath As String)
        Dim files As FileInfo()
        Dim errorFolder As String
        Dim inProcesedImportPath As String
        Dim generalConfig As EntityObjects.CLS_GeneralConfigInfo
        Dim file As FileInfo
        Dim resultRow As DataRow
        Dim inRow, fileNumber As Integer
        Dim importedCount As Integer = 0
        Try
            SetProgramMessage("Buscando archivos")
            errorFolder = ErrorPathEdit.Text
            ' Subfolders are searched too; a file is kept when its CreationTime is at least the
            ' From date (or DateTime.MinValue if empty) and earlier than the To date plus one day
            ' (or now if empty).
            files = New DirectoryInfo(inDirectory).GetFiles("*.xml", SearchOption.AllDirectories) _
                .Where(Function(fileItem As IO.FileInfo) fileItem.CreationTime >= IIf(FromDateEdit.EditValue IsNot Nothing, FromDateEdit.DateTime, DateTime.MinValue) _
                    AndAlso fileItem.CreationTime < IIf(ToDateEdit.EditValue IsNot Nothing, ToDateEdit.DateTime.AddDays(1), DateTime.Now)).ToArray()
            ' Exit Sub still runs the Finally block, so an empty folder logs a total of 0; the
            ' wait form is not open yet, which is why Finally checks its visibility.
            If files.Length <= 0 Then Exit Sub
            Me.AppendLogEntry(String.Format("{0} archivos encontrados en {1}", files.Count, inDirectory), "Importacion de documentos")
            ' When inChildDirectory is False, an empty processed path is passed down to
            ' ProcessRecord and ImportRow.
            inProcesedImportPath = IIf(inChildDirectory, ProcessedPathEdit.Text, String.Empty)

            Dim configBal As New BusinessLayer.CLS_GeneralConfigBAL
            ' This reads the global connection string, which ProcessRecord restores after each
            ' file.
            configBal.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            SetProgramMessage("Obteniendo configuración general")
            generalConfig = configBal.GetGeneralConfig()

            WaitFormManager.ShowWaitForm()
            WaitFormManager.SetWaitFormCaption("Buscando archivos")
            Application.DoEvents()

            ' With 5 rows already in the table, inRow starts at 6 and the first file focuses row
            ' handle 5, the sixth row.
            inRow = TryCast(ResultsGrid.DataSource, DataTable).Rows.Count + 1
            fileNumber = 1

            SetProgramMessage("Buscando archivos...")
            For Each file In files
                WaitFormManager.SetWaitFormDescription(String.Format("Procesando archivo {0} de {1}", fileNumber, files.Count))
                Try
                    Dim configInfo As EntityObjects.CLS_BitacoraInfo = Nothing
                    ' configInfo starts as Nothing for each file and is handed from ImportXmlFile
                    ' to ProcessRecord.
                    resultRow = ImportXmlFile(generalConfig, file.FullName, errorFolder, configInfo)
                    ProcessRecord(resultRow, inRow, configInfo, inProcesedImportPath, errorFolder)
                    ' Success is judged only by the text "CORRECTAMENTE" in the Mensaje column,
                    ' compared in upper case.
                    If resultRow.Item("Mensaje").ToString.ToUpper.Contains("CORRECTAMENTE") Then
                        importedCount += 1
                        Me.AppendLogEntry(String.Format("Documento {0} en empresa {1} con el RFC {2} se importo correctamente.", New Object() {file.Name, inProcesedPath, resultRow.Item("EmisorRFC"), resultRow.Item("Mensaje")}), "Informacion")
                    Else
                        Me.AppendLogEntry(String.Format("Documento {0} en empresa {1} con el RFC {2} no se importo {3}.", New Object() {file.Name, inProcesedPath, resultRow.Item("EmisorRFC"), resultRow.Item("Mensaje")}), "Advertencia")
                    End If
                Catch ex As Exception
                    ' The copy goes into a subfolder named after the file's immediate parent, so
                    ' D:\in\facturas\a.xml lands in the error folder under facturas.
                    Dim errorPath As String = Path.Combine(errorFolder, New DirectoryInfo(Path.GetDirectoryName(file.FullName)).Name)
                    _fileMover.CopyFile(file.FullName, errorPath, Path.GetFileName(file.FullName), True)
                    ' A failing file is logged and the loop continues with the next file instead
                    ' of ending the import.
                    Me.AppendLogEntry(String.Format("Documento {0} no se importo. Error: {1}.", file.FullName, ex.Message), "Advertencia")
                End Try
                ResultsView.FocusedRowHandle = inRow - 1
                inRow += 1
                fileNumber += 1
                ' Lets the form repaint and process input between files, since the loop runs on
                ' the UI thread.
                Application.DoEvents()
            Next
        Catch ex As Exception
            ' Only errors outside the per-file Try reach here, such as a failing directory search
            ' or configuration read; they are rethrown with the message and stack trace in the
            ' text.
            Throw New Exception(String.Format("Error al procesar la importacion de los archivos xml. Error: '{0}'{1}en el origen: '{2}'.", ex.Message, vbCrLf & vbCrLf, ex.StackTrace))
        Finally
            ' Runs on every exit, so the total is logged and the status message cleared even after
            ' an error.
            Me.AppendLogEntry(String.Format("Total documentos importados: {0}", importedCount), "Informacion")
            SetProgramMessage(String.Empty)
            If WaitFormManager.IsSplashFormVisible Then
                WaitFormManager.CloseWaitForm()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Chooses up to two target connections from the row's RFC_COLUMNA_1 and RFC_COLUMNA_2 values
    ''' and imports the row into each, or into the current connection if neither RFC matches a
    ''' company.
    ''' </summary>
    Private Sub ProcessRecord(ByVal inDataRow As DataRow, ByVal inRow As Integer, ByVal inConfiguracion As EntityObjects.CLS_BitacoraInfo, ByVal inProcesedPath As String, ByVal inErrorPath As String)
        Dim firstConnection As String
        Dim secondConnection As String
        Dim originalConnection As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        Try
            Dim ls_ComConBAL As New BusinessLayer.CLS_ComConBAL
            Dim companies As New List(Of EntityObjects.CLS_CompConInfo)
            firstConnection = String.Empty
            secondConnection = String.Empty
            ' A failure while loading companies stops the row; it is not imported.
            companies = ls_ComConBAL.GetEntityObjects()

            ' If both RFC columns match companies in different databases, the same row is
            ' imported twice, once into each database.
            For Each items In companies
                ' When several companies share an RFC, the last match in the list wins.
                If items.RFC = inDataRow("RFC_COLUMNA_1") Then
                    firstConnection = items.Conn
                End If

                If items.RFC = inDataRow("RFC_COLUMNA_2") Then
                    secondConnection = items.Conn
                End If
            Next

            ' No matching company leaves the global connection string untouched, so the row goes
            ' to whatever database it already points at.
            If firstConnection = String.Empty AndAlso secondConnection = String.Empty Then
                ImportRow(inDataRow, inRow, inConfiguracion, inProcesedPath, inErrorPath)
            End If
            If firstConnection <> String.Empty Then
                ' This changes the process-wide connection string for this row; the original
                ' value is restored before returning.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = firstConnection
                ImportRow(inDataRow, inRow, inConfiguracion, inProcesedPath, inErrorPath)
            End If
            ' A second import is skipped when both RFCs resolve to the same connection, so the row
            ' is not written twice to one database.
            If secondConnection <> String.Empty AndAlso secondConnection <> firstConnection Then
                LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = secondConnection
                ImportRow(inDataRow, inRow, inConfiguracion, inProcesedPath, inErrorPath)
            End If
        Catch
        Finally
            ' The empty Catch above swallows ImportRow failures, so this restore always runs and
            ' ImportDirectory never sees those errors.
            LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = originalConnection
        End Try
    End Sub
#End Region
#End Region

End Class
