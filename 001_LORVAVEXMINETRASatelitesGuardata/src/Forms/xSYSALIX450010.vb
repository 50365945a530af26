' Imports CFDI XML documents, with their PDFs when configured, from an external SQL Server table
' into the application. A toolbar search, or the form load when IsAutomatic is set, starts
' ImportXML on a background thread through CallBack. ImportXML reads the server and column-binding
' configuration and counts the unprocessed rows. It then works in batches: it writes each XML to a
' temp folder, hands the files to CLS_IoXMLBAL for bulk import and writes a status back to the
' source table. Progress travels as CLS_BackgroundResponseInfo events keyed by StepCustom, which
' CallBack_GralCallBack turns into splash captions, grid rows and final messages, while
' bEnableEvents is cleared during a run and restored on ERROR or FINISHED.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core

Namespace Forms
Public Class xSYSALIX450010

#Region " Declarations "

    ''' <summary>
    ''' Runs ImportXML on a separate thread and relays its StepCustom events to
    ''' CallBack_GralCallBack, which is wired up at load.
    ''' </summary>
    Private CallBack As CLS_BackgroundCallBack
    Private LoadingSplash As CTRL_LoadingSplash
    ''' <summary>
    ''' Grid data source, rebuilt empty by CreateSourceTable at load and again at the START event of
    ''' each run.
    ''' </summary>
    Private ResultImport As DataTable
    ''' <summary>
    ''' Built from the loaded server config at the start of every import and reused for every query
    ''' and status update in that run.
    ''' </summary>
    Private ExternalConnectionString As String
    Private bitacoraExterna As Multiempresa.CLS_BitacoraMultiempresa_BAL

    ''' <summary>
    ''' When True, loading the form starts an import at once, and the NEWROW handling keeps only the
    ''' latest row in the grid instead of appending.
    ''' </summary>
    Public Property IsAutomatic As Boolean = False

#End Region

#Region " xSYSALIX450010 Form Events "

#Region " Form Events "

    ''' <summary>
    ''' Everything the import relies on (callback, splash, result table) is created here before any
    ''' import can begin.
    ''' </summary>
    Private Sub xSYSALIX450010_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = MyBase.Name
        CallBack = New CLS_BackgroundCallBack
        AddHandler CallBack.GralCallBack, AddressOf CallBack_GralCallBack
        LoadingSplash = New LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Spring, DevExpress.Utils.HorzAlignment.Default)
        CreateSourceTable()

        If IsAutomatic Then
            ' PerformClick goes through the same handler as a manual search, so an automatic run
            ' uses whatever the date editors hold at load time.
            SearchBarButtonItem.PerformClick()
        End If
    End Sub

#End Region

#Region " Toolbar Events "

    ''' <summary>
    ''' Dates are passed on only when both editors have a value; if either is empty, both strings
    ''' stay empty and ImportXML applies no date filter.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        Try
            Dim finicial As String = String.Empty
            Dim ffinal As String = String.Empty

            If Not FInicialDateEdit.EditValue Is Nothing AndAlso Not FFinalDateEdit.EditValue Is Nothing Then
                ' Date.Parse reads the editor text in the current culture, and the result is
                ' rewritten as yyyy-MM-dd because that string goes straight into the SQL filter.
                finicial = Date.Parse(FInicialDateEdit.Text).ToString("yyyy-MM-dd")
                ffinal = Date.Parse(FFinalDateEdit.Text).ToString("yyyy-MM-dd")
            End If

            CallBack.RunMethod(New System.Threading.Thread(Sub() ImportXML(finicial, ffinal)))
        Catch ex As Exception
            MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

#End Region

#Region " CallBack "

    ''' <summary>
    ''' Runs off the UI thread and reports only through CallBack.FireEvent, except for the
    ''' MessageBox calls. Both config checks return before START, so a missing configuration never
    ''' shows the splash or clears bEnableEvents.
    ''' </summary>
    Private Sub ImportXML(finicial As String, ffinal As String)
        Try
            Dim externalInfo As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_ExternalTable_Info = New CLS_ExternalTable_Info()
            Dim external As CLS_ExternalTable_InfoServerConfig = xSYSALIX460010.LoadConfig()
            Dim cfdiBindings As List(Of CLS_ExternalTable_InfoBindingFieldsField) = xSYSALIX460010.LoadFieldsConfig()

            If external Is Nothing Then
                MessageBox.Show("No se encontró la configuración de conexión", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            If cfdiBindings Is Nothing OrElse cfdiBindings.Count <= 0 Then
                MessageBox.Show("No se encontró la configuración de las columnas", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                .StepCustom = "START"
            })

            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                    .StepCustom = "MESSAGESPLASH",
                    .MssgGral = "Por favor espere un momento..",
                    .MssgDet = "Obteniendo numero de comprobantes"
            })

            ExternalConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(external.Server, external.UserName, external.Password, external.DataBaseName)
            Dim XMLAccess As New CLS_InterfazSql_BAL
            ' Find returns Nothing when no binding has that FieldName, and later lines read
            ' BindingFieldName from these results directly.
            Dim CFDIProcesadoColumn = cfdiBindings.Find(Function(x) x.FieldName = "Procesado")
            Dim CFDIFechaColumn = cfdiBindings.Find(Function(x) x.FieldName = "Fecha")
            Dim CFDIXMLColumn = cfdiBindings.Find(Function(x) x.FieldName = "XML")
            Dim CFDIXMLNameColumn = cfdiBindings.Find(Function(x) x.FieldName = "XMLName")
            Dim CFDIFechaTimbradoColumn = cfdiBindings.Find(Function(x) x.FieldName = "Fecha")
            Dim CFDIPdfColumn = cfdiBindings.Find(Function(x) x.FieldName = "PDF")
            Dim CFDIPdfNameColumn = cfdiBindings.Find(Function(x) x.FieldName = "PDFName")
            Dim CFDIestatusColumn = cfdiBindings.Find(Function(x) x.FieldName = "Procesado")

            'Filtro del query
            Dim filter As String = String.Format("ISNULL({0}, 0) = 0", CFDIProcesadoColumn.BindingFieldName)

            If Not String.IsNullOrEmpty(finicial) AndAlso Not String.IsNullOrEmpty(ffinal) Then
                ' dateadd/datediff truncates both bounds to midnight; the upper bound is midnight of
                ' the day after the final day, so every row of the final day is included. The dates
                ' are placed into the SQL text as yyyy-MM-dd strings.
                filter &= String.Format(" AND {0} >= dateadd(dd, datediff(dd, 0, '{1}'), 0) AND {0} < dateadd(dd, datediff(dd, 0, '{2}') + 1, 0)",
                                 CFDIFechaTimbradoColumn.BindingFieldName,
                                 finicial,
                                 ffinal)
            End If

            ' Counts the rows that match the same filter the batches use. A count of zero takes
            ' the Else branch, which shows a message and fires FINISHED without creating any
            ' files.
            Dim totalCount As Integer = XMLAccess.GetTotalCFDI(external.TableName, filter, ExternalConnectionString)
            Dim i As Integer = 0

            ' With i still 0, this is simply a test for totalCount > 0.
            If i < totalCount Then
                'Write XML to temp or into database
                Dim XMLIO As New CLS_IoXMLBAL
                ' All three dates begin as the run's start time; only FechaTerminacion is set at
                ' the end, in the Finally block.
                XMLIO.BitacoraInfo = New CLS_BitacoraMultiempresa_Info()
                XMLIO.BitacoraInfo.FechaEjecucion = Date.Now
                XMLIO.BitacoraInfo.FechaFin = Date.Now
                XMLIO.BitacoraInfo.FechaInicio = Date.Now
                XMLIO.BitacoraDetails = New List(Of CLS_BitacoraMultiempresa_Info.detailsInfo)
                XMLIO.GuardarBitacora = False
                Dim FilesProcessed As New List(Of String)
                Dim FilesError As New List(Of String)

                Try
                    'Copy First X XML files like temp files
                    Do While i < totalCount
                        'Importat XML Files
                        Dim listfiles As New List(Of FileInfo)
                        CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                            .StepCustom = "MESSAGESPLASH",
                            .MssgGral = "Por favor espere un momento..",
                            .MssgDet = "Obteniendo Comprobantes"
                        })

                        ' Builds the SELECT column list: XML and XMLName always, plus PDF and
                        ' PDFName when both have binding names. For example, it gives "Xml,
                        ' XmlName,Pdf, PdfName".
                        Dim cfdiFields As String = String.Format("{0}, {1}", CFDIXMLColumn.BindingFieldName, CFDIXMLNameColumn.BindingFieldName)

                        If Not String.IsNullOrEmpty(CFDIPdfColumn.BindingFieldName) AndAlso Not String.IsNullOrEmpty(CFDIPdfNameColumn.BindingFieldName) Then
                            cfdiFields &= String.Format(",{0}, {1}", CFDIPdfColumn.BindingFieldName, CFDIPdfNameColumn.BindingFieldName)
                        End If

                        'Obtener el XML
                        Dim CFDIXMLTable As DataTable = XMLAccess.GetXMLCFDIByRange(external.TableName, 0, 1000, cfdiFields, filter, CFDIFechaColumn.BindingFieldName, ExternalConnectionString)

                        ' An empty result ends the loop even when i is still below totalCount, so
                        ' rows that drop out of the filter between the count and the fetch cannot
                        ' stall it.
                        If CFDIXMLTable IsNot Nothing AndAlso CFDIXMLTable.Rows.Count > 0 Then
                            ' The For Each runs over every returned row, and the Do condition is
                            ' only checked between passes. With totalCount 2500 and full batches
                            ' of 1000, i reads 1000, 2000 and then up to 3000.
                            For Each item As DataRow In CFDIXMLTable.Rows
                                'Se maneja el Try adentro para siempre aumentar el contador i así NO provoco un ciclo infinito
                                'Get XML File
                                Try
                                    If Not Directory.Exists("Temp") Then
                                        Directory.CreateDirectory("Temp")
                                    End If

                                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                        .StepCustom = "MESSAGESPLASH",
                                        .MssgGral = String.Format("Obteniendo {0} de {1}", i + 1, totalCount)
                                    })

                                    ' The file name comes from the XMLName column when that
                                    ' binding exists; otherwise it is a timestamp followed by the
                                    ' running counter i.
                                    Dim ImportedFileName As String = CStr(IIf(CFDIXMLNameColumn IsNot Nothing, item(CFDIXMLNameColumn.BindingFieldName), String.Format("{0}{1}.xml", DateTime.Now.ToString("yyyyMMddhhmmss"), i)))
                                    Dim XMLFileName As String = Path.GetFullPath(GetFile(CStr(item(CFDIXMLColumn.BindingFieldName)), ImportedFileName))

                                    ' The PDF is written only when the fetched table really
                                    ' contains the PDF column, so configurations without PDF
                                    ' bindings skip this step.
                                    If CFDIXMLTable.Columns.Contains(CFDIPdfColumn.BindingFieldName) AndAlso Not IsDBNull(CFDIPdfColumn.BindingFieldName) AndAlso Not String.IsNullOrEmpty(CFDIPdfColumn.BindingFieldName) Then
                                        Dim pdfFile As String = GetFilePDF(item(CFDIPdfColumn.BindingFieldName), ImportedFileName)
                                        Dim pdfFileName As String = If(Not String.IsNullOrEmpty(pdfFile), Path.GetFullPath(pdfFile), String.Empty)
                                    End If

                                    ' Only XML files that exist on disk are queued for import; a
                                    ' failed write is just echoed to the console and is not added
                                    ' to FilesError.
                                    If File.Exists(XMLFileName) Then
                                        listfiles.Add(New FileInfo(XMLFileName))
                                    Else
                                        Console.WriteLine(XMLFileName)
                                    End If

                                Catch xmlException As Exception
                                    Console.WriteLine(xmlException.Message)
                                    FilesError.Add(xmlException.Message)
                                Finally
                                    i += 1
                                End Try
                            Next
                        Else
                            Exit Do
                        End If

                        ' Reset before each bulk import, so the two status updates below cover
                        ' only this batch's files.
                        XMLIO.ListXMLImport = New List(Of String)()
                        XMLIO.ListXMLError = New List(Of String)()

                        If listfiles IsNot Nothing AndAlso listfiles.Count > 0 Then
                            ' ImportarXMLBULK is expected to fill ListXMLImport and ListXMLError,
                            ' which decide the status written back for each file.
                            XMLIO.ImportarXMLBULK(CallBack, listfiles, True, Not IsAutomatic)
                        End If

                        If XMLIO.ListXMLImport IsNot Nothing AndAlso XMLIO.ListXMLImport.Count > 0 Then
                            ' Marks the imported files with status "1", matching rows on the
                            ' XMLName column.
                            XMLAccess.UpdateStatuImport(external.TableName, XMLIO.ListXMLImport, CFDIestatusColumn.BindingFieldName, CStr(IIf(CFDIXMLNameColumn IsNot Nothing, CFDIXMLNameColumn.BindingFieldName, "")), "1", ExternalConnectionString)
                            XMLIO.XMLImportados = String.Empty
                        End If

                        If XMLIO.ListXMLError IsNot Nothing AndAlso XMLIO.ListXMLError.Count > 0 Then
                            ' Marks the failed files with status "-1"; like "1", it takes them out
                            ' of the unprocessed filter for later runs.
                            XMLAccess.UpdateStatuImport(external.TableName, XMLIO.ListXMLError, CFDIestatusColumn.BindingFieldName, CStr(IIf(CFDIXMLNameColumn IsNot Nothing, CFDIXMLNameColumn.BindingFieldName, "")), "-1", ExternalConnectionString)
                            XMLIO.XLMErrorImport = String.Empty
                        End If
                    Loop
                Catch ex As Exception
                    ' Wraps the error and rethrows, after the Finally below has saved the log, so
                    ' that the outer Catch turns it into an ERROR event.
                    Throw New Exception(String.Format("Error Durante la Importación: {0}", ex.Message))
                Finally
                    Dim bitacoraExterna As New Multiempresa.CLS_BitacoraMultiempresa_BAL
                    XMLIO.BitacoraInfo.FechaTerminacion = Date.Now
                    ' Saved on both success and failure, using a new log service instance each
                    ' time.
                    bitacoraExterna.Save(XMLIO.BitacoraInfo)
                End Try

                ' Only per-row exceptions are collected here; if any occurred, the run ends with
                ' ERROR listing all of them instead of FINISHED.
                If FilesError.Count > 0 Then
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                            .StepCustom = "ERROR",
                            .MssgError = String.Format("ImportXML: {0}", String.Join(vbCrLf, FilesError))
                    })
                Else
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                            .StepCustom = "FINISHED"
                    })
                End If
            Else
                MessageBox.Show("No se encontrarón registros para importar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                        .StepCustom = "FINISHED"
                })
            End If
        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                        .StepCustom = "ERROR",
                        .MssgError = String.Format("ImportXML: {0}", ex.Message)
            })
        End Try
    End Sub

    ''' <summary>
    ''' Writes the XML text under the temp folder and returns the relative path, or an empty string
    ''' if the write reports failure. Any exception, including a name that escapes the folder, is
    ''' rethrown with a GetFile prefix and caught per row by ImportXML.
    ''' </summary>
    Private Function GetFile(XML As String, FileName As String) As String
        Try
            Dim newFileName As String = String.Format("temp/{0}", FileName, DateTime.Now.ToString("yyyyMMddHHmmss"))
            If Not IsInsideTempFolder(newFileName) Then
                Throw New Exception(String.Format("Nombre de archivo no válido: {0}", FileName))
            End If
            If CLS_FileAccess.WriteTextFile(newFileName, XML) Then
                Return newFileName
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("GetFile: {0}", ex.Message))
        End Try
    End Function

    Private Function GetFilePDF(PDF As Object, FileName As String) As String
        Try
            ' PDF is typed Object, so Length is resolved at run time against the column value.
            If Not IsDBNull(PDF) AndAlso Not PDF Is Nothing AndAlso PDF.Length > 0 Then
                ' The PDF is named after the XML file, lowercased, with ".xml" replaced by ".pdf";
                ' "A1.XML" becomes "temp/a1.pdf".
                Dim newFileName As String = String.Format("temp/{0}", FileName.ToLower.Replace(".xml", ".pdf"), DateTime.Now.ToString("yyyyMMddHHmmss"))
                ' Unlike GetFile, a name outside the temp folder does not raise an error here; the
                ' PDF is simply skipped.
                If Not IsInsideTempFolder(newFileName) Then
                    Return String.Empty
                End If
                If CLS_FileAccess.WriteFile(newFileName, CType(PDF, Byte())) Then
                    Return newFileName
                End If
            End If

            Return String.Empty
        Catch ex As Exception
            ' Errors are shown to the user and then swallowed, so a PDF failure never marks the
            ' row as failed.
            MessageBox.Show(String.Format("GetFilePDF: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Resolves both paths to absolute form before comparing, so a name such as "../x.xml" becomes
    ''' "temp/../x.xml", resolves to the parent folder and is rejected.
    ''' </summary>
    Private Function IsInsideTempFolder(relativePath As String) As Boolean
        ' The trailing separator stops sibling folders from passing: a path in "temp2" begins with
        ' "temp" but not with "temp\".
        Dim baseFolder As String = Path.GetFullPath("temp").TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(relativePath)
        ' OrdinalIgnoreCase also lets the "Temp" folder created in ImportXML match the lowercase
        ' "temp" base.
        Return fullPath.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Replaces ResultImport with a new table rather than clearing it, so a grid bound to the old
    ''' table must be rebound, as START does. Columns created from a name alone are of type String.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        ResultImport = New DataTable

        Dim ColumnsList() As String = New String() {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie",
                                                    "RFCEmisor", "RFCReceptor",
                                                    "RazonSocialEmisor", "RazonSocialReceptor",
                                                    "Subtotal", "FullFileName", "Iva", "Total",
                                                    "XML", "Folio", "TipoComprobante", "ResultMessage", "FileName", "IdBitacora",
                                                    "Anio", "Mes", "Moneda", "TipoCambio", "Sucursal", "Version", "FormaDePago",
                                                    "MetodoDePago", "IdgMaestra"}

        For Each col As String In ColumnsList
            Dim NewColumn As New System.Data.DataColumn(col)
            ResultImport.Columns.Add(NewColumn)
        Next

        Return ResultImport
    End Function

    ''' <summary>
    ''' Each StepCustom value fired by ImportXML is handled here; the empty cases do nothing and
    ''' unknown values are ignored.
    ''' </summary>
    Private Sub CallBack_GralCallBack(ByVal sender As Object, ByVal e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "START"
                    bEnableEvents = False
                    CreateSourceTable()
                    ValidatedFilesGridControl.DataSource = ResultImport
                Case "NEWROW"
                    Dim dr As DataRow = DirectCast(e.Response.Obj, DataRow)
                    ' In automatic mode the first row is overwritten in place, so the grid shows
                    ' only the most recent document instead of growing.
                    If IsAutomatic AndAlso ResultImport.Rows.Count > 0 Then
                        ResultImport.Rows(0).ItemArray = dr.ItemArray
                    Else
                        ResultImport.Rows.Add(dr.ItemArray)
                    End If
                    ResultImport.AcceptChanges()
                Case "UPDATEROW"
                    ' UPDATEROW always targets the last row, so it relies on the matching NEWROW
                    ' arriving first; with an empty table this index is -1 and the error goes to
                    ' the Catch below.
                    ResultImport.Rows(ResultImport.Rows.Count - 1)("IsValid") = e.Response.StrValue
                    ResultImport.Rows(ResultImport.Rows.Count - 1)("ResultMessage") = e.Response.MssgGral
                    ResultImport.AcceptChanges()
                    ValidateFilesGridView.FocusedRowHandle = ResultImport.Rows.Count - 1
                Case "FOCUSROW"

                Case "MESSAGESPLASH"
                    ' The splash is shown lazily on the first message, and only the non-empty
                    ' caption or description parts are updated.
                    If Not LoadingSplash.Visible Then
                        LoadingSplash.Show()
                    End If

                    If Not String.IsNullOrEmpty(e.Response.MssgGral) Then
                        LoadingSplash.SetCaption(e.Response.MssgGral)
                    End If

                    If Not String.IsNullOrEmpty(e.Response.MssgDet) Then
                        LoadingSplash.SetDescription(e.Response.MssgDet)
                    End If
                Case "SHOWLOADING"

                Case "HIDELOADING"

                Case "CAPTIONFORM"
                    Text = e.Response.MssgGral
                Case "ERROR"
                    ' Re-enables the log report button and hides the splash before showing the
                    ' error, so the form is usable after the message closes.
                    bEnableEvents = True
                    If LoadingSplash.Visible Then
                        LoadingSplash.Hide()
                    End If
                    MessageBox.Show(e.Response.MssgError, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case "UPDATESTATUS"

                Case "FINISHED"
                    bEnableEvents = True
                    LoadingSplash.Hide()
                    MessageBox.Show("Proceso finalizado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

    Private Sub ReporteBitacoraBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReporteBitacoraBarButtonItem.ItemClick
        Try
            ' The report opens only while no import is running, since bEnableEvents is cleared at
            ' START.
            If bEnableEvents Then
                Dim BitacoraBAL As New Multiempresa.CLS_BitacoraMultiempresa_BAL
                Dim SubsetInfo As CLS_SubsetInfo = BitacoraBAL.GetOrCreateSubsetGenericBitacoraMultiempresa()
                Dim SubsetBAL As New CLS_SubSet
                Dim Subset As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Subset

                ' Opens the log subset by its id with an empty parameter table.
                Subset.PerformSubSet(SubsetInfo.Id, New Hashtable, True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Restores the default cursor whether or not the report opened.
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExcelBarButtonItem.ItemClick
        ' Exports the rows currently shown in the results grid and opens the file.
        LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
    End Sub
End Class
End Namespace
