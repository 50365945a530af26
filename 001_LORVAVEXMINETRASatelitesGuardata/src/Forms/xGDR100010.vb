' Shows a list of CLS_gMaestraInfo items one at a time as a Crystal report in the viewer cr, lets
' the user move through them, and exports the current one to PDF. Load, Back and Next set index
' and then call LoadRpt. LoadRpt calls GetActualRPTSource, which writes the .rpt template and the
' item's XML to files under gSystemConfig.TempDirectory and records their paths in RPTPath and
' xmlSourcePath. LoadRpt then reads those files, binds the XML data to a new ReportDocument and
' swaps it into cr. ExportReport works on whatever document cr holds at that moment.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.MOD_General
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess
Imports System.Threading

Namespace Forms
Public Class xGDR100010
    ''' <summary>
    ''' Position in m_maestraInfo of the item on screen. Back and Next wrap it at both ends: with 3
    ''' items, Next from 2 goes to 0 and Back from 0 goes to 2.
    ''' </summary>
    Private index As Integer = 0
    ''' <summary>
    ''' Filled by GetActualRPTSource just before LoadRpt reads it. If no template attachment with an
    ''' Id above zero is found, it keeps the value from the previous call.
    ''' </summary>
    Private xmlSourcePath As String = ""
    Private RPTPath As String = ""
    Private m_maestraInfo As List(Of CLS_gMaestraInfo)
    Public Sub New(ByVal maestraInfoObject As List(Of CLS_gMaestraInfo))

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        m_maestraInfo = maestraInfoObject

    End Sub

    ''' <summary>
    ''' The setter only swaps the list. It does not reset index or reload the report.
    ''' </summary>
    Public Property MaestraInfo As List(Of CLS_gMaestraInfo)
        Get
            Return m_maestraInfo
        End Get
        Set(ByVal value As List(Of CLS_gMaestraInfo))
            m_maestraInfo = value
        End Set
    End Property
    ''' <summary>
    ''' The first report shown is item 0, because index starts at 0.
    ''' </summary>
    Private Sub xGDR100010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            LoadRpt()
            ' This is true only when there are two or more items, so the navigation group stays
            ' hidden for a single item.
            If m_maestraInfo.Count > 0 AndAlso m_maestraInfo.Count > 1 Then
                OptionsRibbonPageGroup.Visible = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub ExportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportBarButtonItem.ItemClick
        Dim dlg As SaveFileDialog = New SaveFileDialog()
        dlg.Filter = "Archivo PDF|*.pdf"
        dlg.Title = "Guardar como  As..."
        dlg.DefaultExt = "*.pdf"
        Try
            dlg.ShowDialog()
            ' If the dialog is cancelled, FileName stays empty, so this check skips the export.
            If Not String.IsNullOrEmpty(dlg.FileName) Then
                ExportReport(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, dlg.FileName)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            dlg.Dispose()
        End Try
    End Sub
    Private Sub BackBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BackBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            SetProgramMessage("Cargando comprobante")
            ' Wraps from the first item to the last before reloading.
            If index = 0 Then
                index = m_maestraInfo.Count - 1
            Else
                index -= 1
            End If
            LoadRpt()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub NextBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NextBarButtonItem.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor
            SetProgramMessage("Cargando comprobante")
            ' Wraps from the last item back to the first.
            If index = m_maestraInfo.Count - 1 Then
                index = 0
            Else
                index += 1
            End If
            LoadRpt()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Builds and displays the report for m_maestraInfo(index). The template and data files must be
    ''' written by GetActualRPTSource first, because the paths read below come from that call.
    ''' </summary>
    Private Sub LoadRpt()
        Try
            Dim MaestraInfoItem As CLS_gMaestraInfo
            MaestraInfoItem = m_maestraInfo(index)
            GetActualRPTSource(MaestraInfoItem)
            Dim rptDocument As New ReportDocument
            Dim oCultureInfo As Globalization.CultureInfo
            Me.Text = MaestraInfoItem.Origen & " " & MaestraInfoItem.Serie & MaestraInfoItem.Folio
            oCultureInfo = Thread.CurrentThread.CurrentCulture
            ' The current culture is saved in oCultureInfo and then switched to es-MX, so the XML
            ' data and the report are read and formatted under that culture.
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
            Dim dsDatos As New DataSet
            dsDatos.ReadXml(xmlSourcePath)
            ' Adds any columns the template expects before the data is bound.
            VerifyDsFields(dsDatos)
            SetProgramMessage("Cargando el archivo RPT...")
            rptDocument.Load(RPTPath)
            SetProgramMessage("Estableciendo el origen de datos...")
            rptDocument.SetDataSource(dsDatos)
            SetProgramMessage("Estableciendo el reporte a la pantalla...")
            ' The previous document is kept so it can be closed only after cr points at the new
            ' one. The identity check makes sure the document just assigned is never disposed.
            Dim previousDocument As ReportDocument = TryCast(cr.ReportSource, ReportDocument)
            cr.ReportSource = rptDocument
            If previousDocument IsNot Nothing AndAlso previousDocument IsNot rptDocument Then
                previousDocument.Close()
                previousDocument.Dispose()
            End If
            cr.DisplayToolbar = False
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Finds the template in this order: the attachment stored for the item's AgrupacionId, then
    ''' the first attachment with that file name anywhere, then the embedded resource saved as a new
    ''' attachment. After that, the template and the item's XML are written under the temp
    ''' directory.
    ''' </summary>
    Private Sub GetActualRPTSource(ByVal MaestraInfo As CLS_gMaestraInfo)
        Try
            Dim mFileAttachInfo As New eBook.EntityObjects.CLS_FileAttachInfo
            Dim mFileAttach As New eBook.BusinessLayer.CLS_FileAttach
            mFileAttachInfo = mFileAttach.GetFileAttach("Template_Guardata_Facturas.rpt", MaestraInfo.AgrupacionId, True)
            If mFileAttachInfo Is Nothing OrElse mFileAttachInfo.Id = 0 Then
                Dim m_ListadoFiles As List(Of eBook.EntityObjects.CLS_FileAttachInfo) = mFileAttach.FindBy(New eBook.EntityObjects.CLS_FileAttachInfo With {.FileName = "Template_Guardata_Facturas.rpt"}, True)
                If m_ListadoFiles IsNot Nothing AndAlso m_ListadoFiles.Count > 0 Then
                    mFileAttachInfo = m_ListadoFiles(0)
                End If
            End If
            If mFileAttachInfo Is Nothing OrElse mFileAttachInfo.Id = 0 Then
                mFileAttachInfo = New eBook.EntityObjects.CLS_FileAttachInfo
                mFileAttachInfo.AttachDate = Now
                mFileAttachInfo.FileData = My.Resources.Template_Guardata_Facturas
                mFileAttachInfo.FileName = "Template_Guardata_Facturas.rpt"
                mFileAttach.Save(mFileAttachInfo)
            End If
            If mFileAttachInfo IsNot Nothing AndAlso mFileAttachInfo.Id > 0 Then
                If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                    Directory.CreateDirectory(gSystemConfig.TempDirectory)
                End If
                If Directory.Exists(gSystemConfig.TempDirectory) Then
                    RPTPath = Path.Combine(gSystemConfig.TempDirectory, mFileAttachInfo.FileName)
                    Dim dt As Byte()
                    ' The cached .rpt is written if it is missing. If it exists and FileSize is
                    ' above zero, a length mismatch causes a fresh copy to be fetched and written.
                    ' For example, a cached file of 10,000 bytes against a FileSize of 10,240 is
                    ' rewritten. When FileSize is 0, the cached file is used as it is.
                    If Not File.Exists(RPTPath) Then
                        dt = mFileAttachInfo.FileData
                        WriteFile(RPTPath, dt)
                    Else
                        If mFileAttachInfo.FileSize > 0 Then
                            dt = File.ReadAllBytes(RPTPath)

                            If dt IsNot Nothing AndAlso Not (dt.Length = mFileAttachInfo.FileSize) Then
                                dt = mFileAttach.GetFileData(mFileAttachInfo.Id)
                                WriteFile(RPTPath, dt)
                            End If
                        End If
                    End If
                    ' Every load overwrites the same GuardataPDF.xml file with the current item's
                    ' XML.
                    Dim xmlDoc As New Xml.XmlDocument
                    xmlDoc.LoadXml(MaestraInfo.XML)
                    xmlSourcePath = Path.Combine(gSystemConfig.TempDirectory, "GuardataPDF.xml")
                    xmlDoc.Save(xmlSourcePath)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Exports the document already in cr, so the PDF matches the item on screen. Errors are shown
    ''' here with a prefix instead of being passed on, so the caller's handler never sees them.
    ''' </summary>
    Private Sub ExportReport(ByVal ExportFormat As ExportFormatType, ByVal FileName As String)
        Try
            ReportDoc = cr.ReportSource
            Dim DiskOpts As DiskFileDestinationOptions = New DiskFileDestinationOptions()
            DiskOpts.DiskFileName = FileName
            With ReportDoc
                .ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                .ExportOptions.FormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions
                .ExportOptions.ExportFormatType = ExportFormat
                .ExportOptions.DestinationOptions = DiskOpts
                .Export()
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportReportToWord: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Adds "descuento" and "Moneda" to the Comprobante table when the XML lacks them. The new
    ''' descuento cells are left empty, and every existing row gets "MXN" as Moneda. If the DataSet
    ''' has tables but none named Comprobante, the exception from Columns is caught and shown in a
    ''' message box, and LoadRpt carries on.
    ''' </summary>
    Private Sub VerifyDsFields(ByRef Ds As System.Data.DataSet)
        Try
            If Not Ds Is Nothing AndAlso Not Ds.Tables Is Nothing AndAlso Ds.Tables.Count > 0 Then
                If Not Ds.Tables("Comprobante").Columns.Contains("descuento") Then
                    Dim IdColumn As New DataColumn("descuento", GetType(Double))
                    Ds.Tables("Comprobante").Columns.Add(IdColumn)
                End If
                If Not Ds.Tables("Comprobante").Columns.Contains("Moneda") Then
                    Dim dc As New DataColumn("Moneda", GetType(String))
                    Ds.Tables("Comprobante").Columns.Add(dc)
                    For Each row As DataRow In Ds.Tables("Comprobante").Rows
                        row("Moneda") = "MXN"
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
End Namespace
