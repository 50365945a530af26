' Imports a single CFDI-style XML invoice chosen by the user into one or more company projects,
' and prepares the form's shared state when it loads. The Load handler records the starting
' connection and project, builds the file helpers, callback and splash objects, loads options and
' the per-company project list, and in automatic mode starts a search at once. The import handler
' either targets the project picked in the branch lookup or matches the XML's emitter and receiver
' RFCs against the configured companies. It then switches the connection, rebuilds company info
' and working datasets, and hands the document row to ImportComprobante. Both handlers share the
' bEnableEvents guard, and import always returns the connection to the project captured at load.
Imports System.Xml
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports eFacturasCore
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Components
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Resources
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms.Resources
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa
Imports CLS_CompaniaInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports MessageBox = System.Windows.Forms.MessageBox
Imports MessageBoxButtons = System.Windows.Forms.MessageBoxButtons
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.Financieros.Core
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Namespace Forms
Partial Public Class ComprobanteImportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Drives the wait form shown during an import; it is opened only after the user confirms.
    ''' </summary>
    Private WithEvents SplashScreenManager2 As DevExpress.XtraSplashScreen.SplashScreenManager

#Region "Properties"

    Public Property PastDays As Integer
    ''' <summary>
    ''' When True, Load fires the search button itself and setup errors are not shown in a message
    ''' box.
    ''' </summary>
    Public Property IsAutomatic As Boolean

#End Region

    Private Sub xSYSALIX110010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Runs on every Load, outside the bStart guard that makes the rest of setup happen only
        ' once.
        LoadCompanyConfig_()

        If bStart Then

            bStart = False

            ' Clearing the flag blocks handlers that check bEnableEvents, such as the import
            ' button, from running while setup is half done.
            If bEnableEvents Then

                bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor
                Me.SetProgramMessage("Cargando módulo.")


                FormNameBarStaticItem.Caption = Name

                Try

                    ' Get original connection string
                    OriginalConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                    ' Kept so the import handler can compare against it and switch back to this
                    ' project when it finishes.
                    OriginalProjectId = CInt(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)

                    OrganizeFiles = New CLS_OrganizeFiles()

                    BitacoraMultiempresaBAL = New CLS_BitacoraMultiempresa_BAL()

                    ListFiles = New List(Of IO.FileInfo)

                    DictionaryFiles = New Dictionary(Of String, List(Of IO.FileInfo))
                    CallBack = New CLS_BackgroundCallBack
                    AddHandler CallBack.GralCallBack, AddressOf CallBack_GralCallBack
                    LoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.eVertical, HorzAlignment.Default)
                    LoadImportOptions()
                    LoadProjectsConfig()

                    ' Set before the simulated click, so a click handler guarded by bEnableEvents
                    ' does not ignore it.
                    bEnableEvents = True

                    If IsAutomatic Then

                        SearchBarButtonItem.PerformClick()

                    End If

                Catch ex As Exception

                    If Not IsAutomatic Then

                        ' In automatic mode a setup failure is swallowed with no message; only the
                        ' Finally cleanup runs.
                        MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                    End If

                Finally

                    ' Events are re-enabled whether setup succeeded or failed, so an exception
                    ' cannot leave the screen with events disabled. The start guard stays off.
                    bStart = False
                    bEnableEvents = True

                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End If

    End Sub

    ''' <summary>
    ''' Asks for one XML file, confirms it, then imports it into the selected branch project or into
    ''' every configured company whose RFC matches the document's emitter or receiver.
    ''' </summary>
    Private Sub ImportXMLBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportXMLBarButtonItem.ItemClick

        ' Condición para que el botón este habilitado
        If Me.bEnableEvents Then

            ' Stays False for the whole import so a second click cannot start an overlapping run;
            ' the Finally block sets it back.
            Me.bEnableEvents = False

            ' Comienza la espera del cursor
            Me.Cursor = Cursors.WaitCursor

            ' Cadena para mostrar el mensaje de espera
            Me.SetProgramMessage("Iniciando proceso de importacion.")

            Try

                ' File Path
                Dim m_FilePath As String = CLS_FileAccess.PerformOpenFileDialog("Importacion de xml", "xml files (*.xml)|*.xml", ".xml")

                ' Declaramos la variable texto
                If Not String.IsNullOrWhiteSpace(m_FilePath) Then

                    ' A blank or cancelled file dialog skips everything below, so no wait form
                    ' opens and no connection is changed.
                    Dim textAnswer As String = "Desea Importar el archivo XML seleccionado ?" & vbCrLf & m_FilePath.Trim()

                    Dim m_Result As DialogResult = MessageBox.Show(textAnswer, "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                    ' Validando si quiere realizar la importacion
                    If m_Result = System.Windows.Forms.DialogResult.Yes Then

                        SplashScreenManager2.ShowWaitForm()
                        SplashScreenManager2.SetWaitFormCaption("Obteniendo información")
                        SplashScreenManager2.SetWaitFormDescription("Validando xml...")

                        ' Grid source
                        m_DataSource = CreateSourceTable()

                        ' Set grid data source
                        Me.ValidatedFilesGridControl.DataSource = m_DataSource

                        ' Init paths
                        Dim m_RejectedFolderPath As String = Me.ImportErrorPathButtonEdit.Text
                        Dim m_DestinationFolderPath As String = Me.ImportProcesedPathButtonEdit.Text

                        ' Obtenemos el siguiente IdDocument
                        Dim m_IdDocument As Integer = 1

                        ' A value above zero means a branch project was chosen explicitly;
                        ' otherwise the target projects are found from the RFCs inside the XML.
                        If Me.SucursalLookUpEdit.EditValue > 0 Then

                            ' The switch must succeed before any BAL or dataset below is created,
                            ' because they read the connection string of the now-current project.
                            If Not Me.ChangeConfig99Connection(CInt(Me.SucursalLookUpEdit.EditValue)) Then Throw New Exception($"No se pudo cambiar la conexión al proyecto {Me.SucursalLookUpEdit.EditValue}")

                            Dim bitacoraInfoV2 As CLS_BitacoraInfo = Nothing
                            Dim gMaestraInfo As New CLS_gMaestraInfo
                            Dim gMaestraBAL As New CLS_gMaestraBAL
                            Dim gMaestraDAL As New CLS_gMaestraDAL
                            Dim cls_compania As New CLS_CompaniaBAL
                            ' Company info and datasets are rebuilt per project, so they always
                            ' match the project just switched to.
                            Me.CompanyInfo = cls_compania.GetCompaniaInfo
                            ' The condition 1 > 2 is never true, so no existing rows match it.
                            Me.ClientsDataset = New CLS_BookDataset("eClient", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                            Me.SuppliersDataset = New CLS_BookDataset("eClient", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                            Me.TrabajadorDataset = New CLS_BookDataset("eEmployee", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                            Me.ProductDataset = New CLS_BookDataset("eProduct", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                            Me.SupplierProductDataset = New CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                            Me.TrabajadorProductDataset = New CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, gMaestraBAL.ConnectionString)

                            ' Obtenemos los datos de las bitacoras
                            Dim RowDocument As DataRow = GetRowDocument(Me.generalConfigInfo, m_FilePath, m_RejectedFolderPath, bitacoraInfoV2)

                            ' Agregar datos de las tablas hijas al temporal
                            ImportComprobante(RowDocument, m_IdDocument, bitacoraInfoV2, m_DestinationFolderPath, m_RejectedFolderPath)

                        Else

                            ' Counts the configured companies that matched; zero triggers the "not
                            ' configured" message.
                            Dim involCount = 0

                            Dim fileContent As String = OrganizeFiles.ReadTextFile(m_FilePath)

                            If Not String.IsNullOrEmpty(fileContent) Then

                                Dim doc As XmlDocument = New XmlDocument()
                                ' Malformed XML makes LoadXml throw, which lands in the outer
                                ' Catch and is shown to the user. An empty file is skipped
                                ' silently.
                                doc.LoadXml(fileContent)

                                Dim recepcionRFC As String = OrganizeFiles.GetAttributeFromNode(doc, "Receptor", "rfc")
                                Dim emisorRFC As String = OrganizeFiles.GetAttributeFromNode(doc, "Emisor", "rfc")

                                Me.SetProgramMessage("Obteniendo información de la empresa")

                                ' Both RFCs must be present; if either is missing nothing is
                                ' imported and no message appears.
                                If Not String.IsNullOrEmpty(recepcionRFC) AndAlso Not String.IsNullOrEmpty(emisorRFC) Then

                                    For Each XDE As CLS_gConfigMultiempresa_Info In Me.EmpresasProjectsConfig

                                        ' A document can be imported more than once. If the
                                        ' emitter RFC matches project 3 and the receiver RFC
                                        ' matches project 5, it goes into both, and involCount
                                        ' ends at 2.
                                        If XDE.RFC = recepcionRFC OrElse XDE.RFC = emisorRFC Then

                                            ' Each match switches the global connection again, so
                                            ' after this loop the current project is the last
                                            ' match, until Finally restores it.
                                            If Not Me.ChangeConfig99Connection(XDE.IdProject) Then Throw New Exception($"No se pudo cambiar la conexión al proyecto {XDE.IdProject}")

                                            Dim bitacoraInfoV2 As CLS_BitacoraInfo = Nothing
                                            Dim gMaestraInfo As New CLS_gMaestraInfo
                                            Dim gMaestraBAL As New CLS_gMaestraBAL
                                            Dim gMaestraDAL As New CLS_gMaestraDAL
                                            Dim cls_compania As New CLS_CompaniaBAL
                                            Me.CompanyInfo = cls_compania.GetCompaniaInfo
                                            Me.ClientsDataset = New CLS_BookDataset("eClient", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                                            Me.SuppliersDataset = New CLS_BookDataset("eClient", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                                            Me.TrabajadorDataset = New CLS_BookDataset("eEmployee", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                                            Me.ProductDataset = New CLS_BookDataset("eProduct", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                                            Me.SupplierProductDataset = New CLS_BookDataset("eProductSupplier", "1 > 2", Nothing, gMaestraBAL.ConnectionString)
                                            Me.TrabajadorProductDataset = New CLS_BookDataset("eProductTrabajador", "1 > 2", Nothing, gMaestraBAL.ConnectionString)

                                            ' This branch builds the row with ImportDocument,
                                            ' whereas the explicit-branch path uses
                                            ' GetRowDocument.
                                            Dim RowDocument As DataRow = ImportDocument(Me.generalConfigInfo, m_FilePath, m_RejectedFolderPath, bitacoraInfoV2)
                                            ' Agregar datos de las tablas hijas al temporal
                                            ImportComprobante(RowDocument, m_IdDocument, bitacoraInfoV2, m_DestinationFolderPath, m_RejectedFolderPath)

                                            ' Adds one per matching company.
                                            involCount += +1

                                        End If

                                    Next

                                    ' Reached only when both RFCs were read but no configured
                                    ' company has either of them.
                                    If involCount <= 0 Then

                                        MessageBox.Show("El RFC Emisor/Receptor no esta configurado", "Informacion", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                                    End If

                                End If
                            End If


                        End If

                    End If


                End If


            Catch ex As Exception

                ' Covers connection-switch failures, XML parse errors and any error raised while
                ' importing.
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

            Finally

                ' The connection goes back to the starting company, as after a folder import.
                If LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode <> OriginalProjectId Then Me.ChangeConfig99Connection(OriginalProjectId)

                ' Termina la espera del cursor
                Me.bEnableEvents = True

                Me.Cursor = Cursors.Default

                ' Cadena para mostrar el mensaje de espera
                Me.SetProgramMessage("")

                ' The wait form opens only after the user confirms, so it is closed only when it
                ' is actually showing.
                If SplashScreenManager2.IsSplashFormVisible = True Then

                    SplashScreenManager2.CloseWaitForm()

                End If

            End Try

        End If

    End Sub

End Class
End Namespace
