' Reconciles a table of imported comprobante files with the file system and the database. Each
' row's XML is loaded and pruned of addenda and complemento children. The stored comprobante,
' looked up by folio fiscal, then names the output file, and the row's OmitirFactura and
' HoraLiberacion flags decide whether its PDF, XML and original files are moved into a processed
' folder or deleted. NewPathXmlTarget is written back on each row, and m_ImportCFDXMLDAO.Update
' persists the whole table once after the loop. Helper members copy files, mark invalid rows for
' deletion, add a serie and create the import table.
Imports System.IO
Imports System.Linq
Imports System.Xml
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Data.Microsoft
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Billing

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL

    ''' <summary>
    ''' Edits ComprobanteInfo.CFDXML in place and writes the re-serialized document back to it.
    ''' Returns True only when a TimbreFiscalDigital child was found under a complemento node;
    ''' otherwise it returns False. Any failure, including the two guard exceptions below, is
    ''' rethrown as a new Exception with a common prefix.
    ''' </summary>
    Public Function RemoveComplementosNode(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Dim _ret As Boolean
        Dim _noNode As XmlNode
        Try
            ' A Nothing comprobante or an empty CFDXML goes to the Else branch and throws; no XML
            ' is parsed.
            If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                Dim _xmlDoc As New XmlDocument()
                _xmlDoc.LoadXml(ComprobanteInfo.CFDXML)
                Dim _root As XmlElement = _xmlDoc.DocumentElement
                If (_root IsNot Nothing) Then
                    ' Only direct children of the root are scanned. Matching is by substring on
                    ' the upper-cased qualified name, so the namespace prefix does not matter.
                    For Each _noNode In _root.ChildNodes
                        ' InStr is 1-based and returns 0 when the text is absent. For example,
                        ' "cfdi:Complemento" upper-cases to "CFDI:COMPLEMENTO", InStr gives 6, and
                        ' the branch is taken.
                        If (InStr(_noNode.Name.ToString().ToUpper(), "COMPLEMENTO") > 0) Then
                            If (_noNode.HasChildNodes) Then
                                Dim _xmlNode As XmlNode
                                ' The child list is copied with ToList before the loop, so
                                ' removing children of _noNode does not disturb the enumeration.
                                For Each _xmlNode In _noNode.ChildNodes.Cast(Of XmlNode)().ToList()
                                    ' A timbre child is kept and sets the return value.
                                    ' AcuseRecibo and Donatarias children are also kept, and every
                                    ' other child of the complemento is removed, for example
                                    ' "pago10:Pagos".
                                    If (InStr(_xmlNode.Name.ToString().ToUpper(), "TIMBREFISCALDIGITAL") > 0) Then
                                        _ret = True
                                    ElseIf (InStr(_xmlNode.Name.ToString().ToUpper(), "ACUSERECIBO") > 0 Or InStr(_xmlNode.Name.ToString().ToUpper(), "DONATARIAS") > 0) Then
                                    Else
                                        _noNode.RemoveChild(_xmlNode)
                                    End If
                                Next
                            End If
                        ElseIf (InStr(_noNode.Name.ToString().ToUpper(), "CFDIRELACIONADOS") > 0 AndAlso _noNode.HasChildNodes) Then
                            ' Children of a CfdiRelacionados node are also iterated from a copied
                            ' list, because matching entries are removed from _noNode while the
                            ' loop runs.
                            Dim _xmlNode As XmlNode
                            For Each _xmlNode In _noNode.ChildNodes.Cast(Of XmlNode)().ToList()
                                If (InStr(_xmlNode.Name.ToString().ToUpper(), "CFDIRELACIONADO") > 0 AndAlso _xmlNode.Attributes IsNot Nothing) Then
                                    Dim _attNode As XmlNode
                                    For Each _attNode In _xmlNode.Attributes
                                        ' Attributes holds the element's attributes, so the
                                        ' entry is removed when an attribute whose name contains
                                        ' UUID is found.
                                        If (InStr(_attNode.Name.ToString().ToUpper(), "UUID") > 0) Then
                                            ' Exit For is required because _xmlNode has just been
                                            ' detached, and its attribute loop must not continue.
                                            _noNode.RemoveChild(_xmlNode)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End If

                    Next


                Else
                    Throw New Exception("Elemento ROOT no enciontrado!")
                End If

                ' The StringWriter collects the whole document, including any edits, and that text
                ' replaces CFDXML.
                Dim _tw As New StringWriter()
                Dim _xw As New XmlTextWriter(_tw)
                _xmlDoc.WriteTo(_xw)
                ComprobanteInfo.CFDXML = _tw.ToString()
            Else
                Throw New Exception("No es un comprobante valido")
            End If
        Catch _ex As Exception
            ' The original exception is not kept as an inner exception; only its Message is copied
            ' into the new one.
            Dim _err As String = String.Format("No se pudo procesar la cadena del XmlString: {0}", _ex.Message)
            Console.WriteLine(_err)
            Throw New Exception(_err)
        End Try
        ' The flag is read only when no exception occurred, because every error path throws.
        Return _ret
    End Function


    ''' <summary>
    ''' Processes every row of ImportCFDXMLTable independently. An exception in one row is handled
    ''' in that row's Catch, and the loop continues with the next row. NewPathXmlTarget records
    ''' where each row's files ended up, and the changes are saved with a single Update after the
    ''' loop.
    ''' </summary>
    Public Function SaveAndFinishSesion() As Boolean
        Dim _ret As Boolean
        Dim _pathPdfDestination As String = String.Empty
        Dim _pathXmlSource As String = String.Empty
        Dim _newXmlSourcePath As String = String.Empty
        Dim _newNameAction As String = String.Empty
        Dim newSourcePath As String = String.Empty
        Dim newFolder As String = String.Empty
        Dim _ds As DataSet = New DataSet("ds_ComprobanteInfo")
        Dim _blogBAL As New CLS_Bitacora

        ' With a Nothing or empty table, nothing is processed and Update is not called.
        If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
            Dim _row As DataRow
            For Each _row In ImportCFDXMLTable.Rows
                Try
                    ' Default an unset Inserted before any other step, because the catch block
                    ' reads Inserted to decide whether to delete the files and where the row points.
                    If IsDBNull(_row(CLS_ImportCFDXMLFields._Inserted)) Then
                        _row(CLS_ImportCFDXMLFields._Inserted) = False
                    End If
                    ' The Position column is created on the first row that lacks it, so later rows
                    ' find it already present.
                    If (Not _row.Table.Columns.Contains(CLS_ImportCFDXMLFields._Position) = True) Then
                        _row.Table.Columns.Add(CLS_ImportCFDXMLFields._Position, GetType(Integer))
                    End If

                    _row(CLS_ImportCFDXMLFields._Position) = False
                    ' The path is trimmed and lower-cased, so the ".jpg" replacements below match
                    ' regardless of the file's original casing. For example, "C:\In\A.JPG" becomes
                    ' "c:\in\a.jpg", its PDF twin is "c:\in\a.pdf", and the XML twin used later is
                    ' "c:\in\a.xml".
                    _pathXmlSource = _row.Item(CLS_ImportCFDXMLFields._NewPathXmlSource).ToString().Trim().ToLower()
                    _pathPdfDestination = _pathXmlSource.Replace(".jpg", ".pdf")

                    Dim _nameAction As String = _row.Item(CLS_ImportCFDXMLFields._Name).ToString().ToLower()
                    _nameAction.Replace(".jpg", ".pdf")

                    Dim _dal As New CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
                    Dim _Comprobante As New CLS_ComprobanteInfo()
                    ' The file is read and cleaned of addenda and complementos.
                    ' RemoveComplementosNode throws on an empty or invalid XML, which sends the
                    ' row to the Catch block.
                    _Comprobante.CFDXML = ReadTextFile(_pathXmlSource, Nothing)
                    Dim _RemoveAddenda As New CLS_AddendaBAL()
                    _RemoveAddenda.RemoveAddendaNode(_Comprobante)
                    RemoveComplementosNode(_Comprobante)

                    ' The record used from here on for naming and PDF generation is the stored
                    ' comprobante, looked up by the row's folio fiscal with FacturasEmitidas.
                    _Comprobante = _dal.GetComprobante(_row.Item(CLS_ComprobanteFields._ComprobanteFolioFiscal).ToString(), CFDDirections.FacturasEmitidas)
                    _ds = _dal.GetComprobanteDataSource(_Comprobante)

                    ' The configured output-name pattern is filled from the comprobante's data
                    ' set. An empty result falls back to the Serie/Folio/RFC names below.
                    _newXmlSourcePath = _dal.ReplaceVariables(_ds, gGeneralConfig.FormatOutputName)

                    If CONFIG.LicenseSerial = "MG312907D92" Or CONFIG.LicenseSerial = "VMA00P80216" Then
                        ' For the two listed license serials, the fallback name adds the first
                        ' five characters of the folio fiscal. For example, serie "A", folio "15",
                        ' RFC "XAXX010101000" and folio fiscal "1b2c3d…" give
                        ' "A_15_XAXX010101000_1b2c3". A folio fiscal shorter than five characters
                        ' makes Substring throw.
                        _newXmlSourcePath = String.Format("{0}", IIf(_newXmlSourcePath <> String.Empty, _newXmlSourcePath, String.Format("{0}_{1}_{2}_{3}", _row(CLS_ComprobanteFields._ComprobanteSerie).ToString(), _row(CLS_ComprobanteFields._ComprobanteFolioNwId).ToString(), _row(CLS_ComprobanteFields._ReceptorRfc).ToString(), _row(CLS_ComprobanteFields._ComprobanteFolioFiscal).ToString().Substring(0, 5))))
                    Else
                        _newXmlSourcePath = String.Format("{0}", IIf(_newXmlSourcePath <> String.Empty, _newXmlSourcePath, String.Format("{0}_{1}_{2}", _row(CLS_ComprobanteFields._ComprobanteSerie).ToString(), _row(CLS_ComprobanteFields._ComprobanteFolioNwId).ToString(), _row(CLS_ComprobanteFields._ReceptorRfc).ToString())))
                    End If

                    ' Keeping the original name overrides both the pattern and the fallback with
                    ' the row's lower-cased Name.
                    If (gGeneralConfig.ConservaNombreOriginal) Then
                        _newXmlSourcePath = _nameAction
                    End If

                    newSourcePath = _newXmlSourcePath.Replace(".jpg", ".pdf")

                    ' Despite its name, _rfc holds the subfolder key. It starts as the serie and
                    ' is changed below by the configured sort mode.
                    Dim _rfc As String = _row.Item(CLS_ComprobanteFields._ComprobanteSerie).ToString().Trim()
                    Dim _fecha As String = Format(_row.Item(CLS_ComprobanteFields._ComprobanteFecha), "dd-MMM-yyyy")

                    ' Sorting by date clears the key. Fecha_x_Rfc_x_Serie also switches the date
                    ' folder to the "dd/MMM/yyyy" format instead of "dd-MMM-yyyy".
                    If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.Serie_Folio Then
                        _rfc = _row.Item(CLS_ComprobanteFields._ComprobanteSerie).ToString().Trim()
                    ElseIf gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.Nombre_del_Cliente Then
                        _rfc = _row.Item(CLS_ComprobanteFields._ReceptorNombre).ToString().Trim()
                    ElseIf gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.Fecha Then
                        _rfc = String.Empty
                    ElseIf gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ImportProcessSortBy = CLS_GeneralConfigInfo.eImportProcessSortBy.Fecha_x_Rfc_x_Serie Then
                        _rfc = String.Empty
                        _fecha = Format(_row.Item(CLS_ComprobanteFields._ComprobanteFecha), "dd/MMM/yyyy")
                    End If

                    ' First branch: the row is flagged OmitirFactura, so its files are moved under
                    ' ProcessedDirectory rather than deleted.
                    If (Not IsDBNull(_row.Item(CLS_ImportCFDXMLFields._OmitirFactura)) AndAlso CType(_row.Item(CLS_ImportCFDXMLFields._OmitirFactura), Boolean)) Then

                        If CONFIG.LicenseSerial = "MG312907D92" Or CONFIG.LicenseSerial = "VMA00P80216" Then
                            ' Other licenses nest the folder as direction, then the key (only for
                            ' FacturasRecibidas), then the date. Path.Combine skips the empty
                            ' middle segment.
                            newFolder = IO.Path.Combine(ProcessedDirectory, String.Format(Constants.cnstFolderCFDProcessedFormat, CFDDirection.ToString, Format(_row.Item(CLS_ComprobanteFields._ComprobanteFecha), "dd/MMM/yyyy")))
                        Else
                            newFolder = IO.Path.Combine(ProcessedDirectory, CFDDirection.ToString)
                            newFolder = IO.Path.Combine(newFolder, CStr(IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, _rfc, String.Empty)))
                            newFolder = IO.Path.Combine(newFolder, _fecha)
                        End If

                        ' A generic PDF is generated only when the PDF does not exist yet. The FTP
                        ' copy goes to a "PDF\<key>" folder beside it, and only when generation
                        ' actually produced the file.
                        If (gGeneralConfig.GenericPDF) Then
                            If (Not File.Exists(_pathPdfDestination)) Then
                                GenericPDF(_Comprobante, CFDDirection, _pathPdfDestination)
                                If ActivarFTP = True Then
                                    Dim _ftpPDF = IO.Path.Combine(IO.Path.GetDirectoryName(_pathPdfDestination), "PDF", _rfc)
                                    If File.Exists(_pathPdfDestination) Then
                                        CopyFileToDirectory(_pathPdfDestination.ToUpper(), _ftpPDF)
                                    End If
                                End If
                            End If
                        End If

                        _blogBAL.PushBitacora(99, 6, "Moviviendo archivo JPG")
                        ' Moves run in a fixed order: PDF, then the XML twin, then the original
                        ' file. Each call overwrites _newNameAction, so the row records the
                        ' original file's destination.
                        _newNameAction = MoveToFolder(_pathPdfDestination, newSourcePath, newFolder)

                        _blogBAL.PushBitacora(99, 6, "Moviviendo archivo XML")
                        _newNameAction = MoveToFolder(_pathPdfDestination.Replace(".pdf", ".xml"), newSourcePath.Replace(".pdf", ".xml"), newFolder)

                        _blogBAL.PushBitacora(99, 6, "Moviviendo archivo ORIGNAL")
                        _newNameAction = MoveToFolder(_pathXmlSource, _newXmlSourcePath, newFolder)

                        _row.Item(CLS_ImportCFDXMLFields._NewPathXmlTarget) = _newNameAction
                    ElseIf ((Not IsDBNull(_row.Item(CLS_ImportCFDXMLFields._OmitirFactura)) AndAlso Not _row.Item(CLS_ImportCFDXMLFields._OmitirFactura)) OrElse (Not IsDBNull(_row.Item(CLS_ImportCFDXMLFields._HoraLiberacion)) AndAlso Not _row.Item(CLS_ImportCFDXMLFields._HoraLiberacion))) Then

                        ' Second branch: OmitirFactura or HoraLiberacion is explicitly False. A
                        ' serie containing the marker text is moved like the first branch, using
                        ' the second folder format. Any other serie has its three files deleted.
                        If (_row.Item(CLS_ImportCFDXMLFields._ComprobanteSerie).ToString().Contains("PromoPCHippo")) Then
                            If CONFIG.LicenseSerial = "MG312907D92" Or CONFIG.LicenseSerial = "VMA00P80216" Then
                                newFolder = IO.Path.Combine(ProcessedDirectory, String.Format(Constants.cnstFolderCFDProcessedFormat, CFDDirection.ToString, Format(_row.Item(CLS_ComprobanteFields._ComprobanteFecha), "dd/MMM/yyyy")))
                            Else
                                newFolder = IO.Path.Combine(ProcessedDirectory, String.Format(Constants.cnstFolderCFDProcessedFormat2, CFDDirection.ToString, IIf(CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, _rfc, String.Empty), Format(_row.Item(CLS_ComprobanteFields._ComprobanteFecha), "dd-MMM-yyyy")))
                            End If

                            _blogBAL.PushBitacora(99, 6, "Moviviendo archivo PDF")
                            _newNameAction = MoveToFolder(_pathPdfDestination, newSourcePath, newFolder)

                            _blogBAL.PushBitacora(99, 6, "Moviviendo archivo XML")
                            _newNameAction = MoveToFolder(_pathPdfDestination.Replace(".pdf", ".xml"), newSourcePath.Replace(".pdf", ".xml"), newFolder)

                            _blogBAL.PushBitacora(99, 6, "Moviviendo archivo ORIGINAL")
                            _newNameAction = MoveToFolder(_pathXmlSource, _newXmlSourcePath, newFolder)

                            _row.Item(CLS_ImportCFDXMLFields._NewPathXmlTarget) = _newNameAction
                        Else

                            ' For the two listed licenses, RecursiveDelete also receives the
                            ' comprobante date as "dd/MMM/yyyy", or an empty string when the date
                            ' is DBNull.
                            If CONFIG.LicenseSerial = "MG312907D92" Or CONFIG.LicenseSerial = "VMA00P80216" Then
                                _blogBAL.PushBitacora(99, 6, "Eliminando archivo JPG")
                                RecursiveDelete(_pathXmlSource, Format(IIf(IsDBNull(_row.Item(CLS_ComprobanteFields._ComprobanteFecha)), String.Empty, _row.Item(CLS_ComprobanteFields._ComprobanteFecha)), "dd/MMM/yyyy"))
                                RecursiveDelete(_pathPdfDestination, Format(IIf(IsDBNull(_row.Item(CLS_ComprobanteFields._ComprobanteFecha)), String.Empty, _row.Item(CLS_ComprobanteFields._ComprobanteFecha)), "dd/MMM/yyyy"))
                                RecursiveDelete(_pathPdfDestination.Replace(".pdf", ".xml"), Format(IIf(IsDBNull(_row.Item(CLS_ComprobanteFields._ComprobanteFecha)), String.Empty, _row.Item(CLS_ComprobanteFields._ComprobanteFecha)), "dd/MMM/yyyy"))
                            Else
                                RecursiveDelete(_pathXmlSource)
                                RecursiveDelete(_pathPdfDestination)
                                RecursiveDelete(_pathPdfDestination.Replace(".pdf", ".xml"))
                            End If

                            newFolder = IO.Path.Combine(ProcessedDirectory, String.Format(Constants.cnstFolderCFDDeleteFailedFormat, CFDDirection.ToString, _pathXmlSource))
                            ' The row is pointed at the delete-failed folder path, built from the
                            ' source file's name only, not its full path.
                            _row.Item(CLS_ImportCFDXMLFields._NewPathXmlTarget) = IO.Path.Combine(ProcessedDirectory, String.Format(Constants.cnstFolderCFDDeleteFailedFormat, CFDDirection.ToString, IO.Path.GetFileName(_pathXmlSource)))
                        End If
                    End If

                Catch _ex As Exception
                    ' The marker serie under the first listed license is only logged. Its files
                    ' are kept and its target path is not changed.
                    If _row.Item(CLS_ImportCFDXMLFields._ComprobanteSerie).ToString().Contains("PromoPCHippo") AndAlso CONFIG.LicenseSerial = "MG312907D92" Then
                        _blogBAL.PushBitacora(99, 6, "Excepcion encontrada PromoPCHippo -> MG312907D92")
                    Else
                        If CONFIG.LicenseSerial = "MG312907D92" Or CONFIG.LicenseSerial = "VMA00P80216" Then
                            _blogBAL.PushBitacora(99, 6, "Eliminando archivos erroneos")
                            RecursiveDelete(_pathXmlSource, Format(IIf(IsDBNull(_row.Item(CLS_ComprobanteFields._ComprobanteFecha)), String.Empty, _row.Item(CLS_ComprobanteFields._ComprobanteFecha)), "dd/MMM/yyyy"))
                            RecursiveDelete(_pathPdfDestination, Format(IIf(IsDBNull(_row.Item(CLS_ComprobanteFields._ComprobanteFecha)), String.Empty, _row.Item(CLS_ComprobanteFields._ComprobanteFecha)), "dd/MMM/yyyy"))
                            RecursiveDelete(_pathPdfDestination.Replace(".pdf", ".xml"), Format(IIf(IsDBNull(_row.Item(CLS_ComprobanteFields._ComprobanteFecha)), String.Empty, _row.Item(CLS_ComprobanteFields._ComprobanteFecha)), "dd/MMM/yyyy"))
                        ElseIf (Not (Not String.IsNullOrWhiteSpace(_row.Item(CLS_ImportCFDXMLFields._Inserted).ToString()) AndAlso CType(_row.Item(CLS_ImportCFDXMLFields._Inserted), Boolean))) Then
                            RecursiveDelete(_pathXmlSource)
                            RecursiveDelete(_pathPdfDestination)
                            RecursiveDelete(_pathPdfDestination.Replace(".pdf", ".xml"))
                        End If

                        ' The failed-folder path is set first and then replaced by the untouched
                        ' source path for inserted rows, so inserted rows keep pointing at their
                        ' existing file.
                        _row.Item(CLS_ImportCFDXMLFields._NewPathXmlTarget) = IO.Path.Combine(ProcessedDirectory, CFDDirection.ToString(), Constants.cnstFolderCFDFailed, IO.Path.GetFileName(_pathXmlSource))

                        If (Not String.IsNullOrWhiteSpace(_row.Item(CLS_ImportCFDXMLFields._Inserted).ToString()) AndAlso (CType(_row.Item(CLS_ImportCFDXMLFields._Inserted), Boolean))) Then
                            _row.Item(CLS_ImportCFDXMLFields._NewPathXmlTarget) = _pathXmlSource

                        End If
                    End If
                End Try
            Next
            ' Runs after every row, including rows that failed, so their target paths and flags
            ' are persisted.
            m_ImportCFDXMLDAO.Update()
        End If

    End Function

    ''' <summary>
    ''' Handles rows whose IsValid is 0 by marking them OmitirFactura, moving their current target
    ''' file to the delete area, and pointing NewPathXmlTarget at the delete-format path for the
    ''' row's Name.
    ''' </summary>
    Public Function DeleteInvalid() As Boolean
        Dim _ret As Boolean
        If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 Then
            Dim _rows() As DataRow
            ' DataViewRowState.CurrentRows skips deleted rows. The filter compares IsValid
            ' numerically with 0.
            _rows = ImportCFDXMLTable.Select(CLS_ImportCFDXMLFields._IsValid & "=0", String.Empty, DataViewRowState.CurrentRows)
            For indice = 0 To _rows.Length - 1
                Dim _row As DataRow = _rows(indice)
                _row.Item(CLS_ImportCFDXMLFields._OmitirFactura) = True
                ' The sign is flipped on every call, for example 3 becomes -3. A row still marked
                ' IsValid=0 on a second call flips back to 3. A DBNull SubTipoCFD throws, which
                ' ends the loop before m_ImportCFDXMLDAO.Update.
                _row.Item(CLS_ImportCFDXMLFields._SubTipoCFD) = Convert.ToInt32(_row.Item(CLS_ImportCFDXMLFields._SubTipoCFD)) * -1

                ' The move uses the row's previous target before it is overwritten on the next
                ' line.
                MoveToDeleteFolder(_row.Item(CLS_ImportCFDXMLFields._NewPathXmlTarget).ToString().Trim())
                Dim _targetName As String = IO.Path.Combine(ProcessedDirectory, String.Format(Constants.cnstFolderCFDDeleteFormat, CFDDirection.ToString, _row.Item(CLS_ImportCFDXMLFields._Name).ToString()))
                _row.Item(CLS_ImportCFDXMLFields._NewPathXmlTarget) = IO.Path.Combine(ProcessedDirectory, String.Format(Constants.cnstFolderCFDDeleteFormat, CFDDirection.ToString, _row.Item(CLS_ImportCFDXMLFields._Name).ToString()))
            Next
            ' Saved once after all matching rows, and also when no row matched the filter.
            m_ImportCFDXMLDAO.Update()
        End If
    End Function
    Public Function InportComprobanteCBB(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Dim _ret As Integer

        Return _ret
    End Function
    ''' <summary>
    ''' Passes the UUID straight to the data layer's table query.
    ''' </summary>
    Public Function GetImportCFDtable(UUID As String) As DataTable
        Return m_ImportCFDXMLDAO.GetImportCFDtable(UUID)
    End Function
    ''' <summary>
    ''' Copies a file into TargetDirectory under the same name and creates the folder when needed.
    ''' An empty target or a missing source makes this a silent no-op, and any IO error is rethrown
    ''' with a prefixed message.
    ''' </summary>
    Public Sub CopyFileToDirectory(FileName As String, TargetDirectory As String)
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso File.Exists(FileName) Then
                Dim _fi As New FileInfo(FileName)
                If (Not Directory.Exists(TargetDirectory)) Then
                    Directory.CreateDirectory(TargetDirectory)
                End If
                Dim _targetFileName As String = IO.Path.Combine(TargetDirectory, _fi.Name)
                ' The case-insensitive comparison skips copying a file onto itself; otherwise the
                ' delete below would remove the source.
                If (String.Compare(FileName, _targetFileName, True) <> 0) Then
                    If (File.Exists(_targetFileName)) Then
                        File.Delete(_targetFileName)
                    End If
                    File.Copy(FileName, _targetFileName)
                End If
            End If
        Catch _ex As Exception
            Dim _err As String = String.Format("CopyFileToDirectory: No se puede copiar el archivo : {0}!", _ex.Message)
            Console.WriteLine(_err)
            Throw New Exception(_err)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new active serie for the company's RFC, using tipo comprobante 1 for the operation
    ''' type and retention flag. It saves the serie, reports the outcome in a message box, and
    ''' rethrows any error with a prefixed message.
    ''' </summary>
    Public Sub CreateNewSerieForCFDExt(Serie As String, OmitirFactura As Boolean, TimbraFactura As Boolean)
        Try

            Dim _tipoComprobB As New CLS_TipoComprobanteBAL()
            Dim _tipoComprobI As New CLS_TipoComprobanteInfo()
            Dim _serieB As New CLS_SerieBAL()
            _tipoComprobI = _tipoComprobB.GetTipoComprobante(1)

            ' Both folio counters start at 1, approval month and year come from the current clock,
            ' and TimbraFactura is stored as "S" or "N".
            Dim _serieInfo As New CLS_SerieInfo With {
                .Active = True,
                .ApprovalNumber = Now.Month,
                .ApprovalYear = Now.Year,
                .FirstFolio = 1,
                .IsRetencion = _tipoComprobI.IsRetencion,
                .NextFolio = 1,
                .OmitirFactura = OmitirFactura,
                .OperationType = _tipoComprobI.Id,
                .Rfc = New CLS_CompaniaBAL().GetCompaniaInfo().Rfc,
                .SerialKey = String.Empty,
                .Serie = UCase(Serie),
                .TimbraFactura = If(TimbraFactura = True, "S", "N"),
                .XmlFolios = String.Empty
            }

            ' A positive result from Save counts as success; zero or negative shows the failure
            ' message.
            If (_serieB.Save(_serieInfo, False) > 0) Then
                Dim _generalConfigBAL As New CLS_GeneralConfigBAL()
                Dim _generalConfig As CLS_GeneralConfigInfo = _generalConfigBAL.LoadGeneralConfiguracion()
                ' The books are updated only when the loaded configuration is CFD version 3.3, and
                ' they receive a freshly created Form.
                If (_generalConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDV33) Then
                    Dim cfdimaster As New CLS_CFDIMaster
                    cfdimaster.ActualizarBooksCFDI33(New Windows.Forms.Form)
                End If

                MessageBox.Show("Se agrego el numero de serie correctamente!", "Facturacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No se agrego el numero de serie correctamente!", "Facturacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            Dim _message As String = String.Format("No se puede crear el serie {0}", ex.Message)
            Console.WriteLine(_message)
            Throw New Exception(_message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared, so it can be called without an instance; it delegates to the data layer.
    ''' </summary>
    Public Shared Function CreateImportCFDXMLTable() As Boolean
        Return CLS_ImportCFDXMLDAO.CreateImportCFDXMLTable()
    End Function
End Class
End Namespace
