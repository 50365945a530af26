' Polls a database list of pending header and detail text-file pairs and turns each pair into an
' invoice or credit-note operation. ProcessFacturas drives every pass. GetInfoFromFile loads the
' stored record and parses the fixed-width header, the detail lines and the addenda fields.
' AsignarSerieYFolio and FillOperacion then prepare the operation, which is saved and turned into
' a CFD that is mailed or printed. The pair is then moved into a dated archive folder, or into an
' Errores folder when anything fails. The class field de is created by ProcessFacturas and reused
' by AsignarSerieYFolio. Header parsing must come before detail parsing, because the document type
' it sets decides how each detail line is read.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataObjects.Complemento.Pagos._10
Imports LORVAVEX.MINETRA.Satelites.Facturak.PdfReader
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.IO
Imports System.Math
Imports System.Windows.Forms

Namespace BusinessLayer.Soldenia

    ''' <summary>
    ''' One instance holds the DAO in the field de between ProcessFacturas and AsignarSerieYFolio;
    ''' the other methods get their state from the CLS_FileInfo argument and the global
    ''' gSystemConfig.
    ''' </summary>
    Public Class CLS_SoldeniaInterfaseBAL
        Implements IFacturakFilesInterfase
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const cImpuesto_IEPS As String = "cImpuesto_IEPS"
        ''' <summary>
        ''' Each constant's value is its own name; DeterminaDetalle writes them into
        ''' CLS_ImpuestoInfo.Impuesto to label IVA and IEPS tax entries.
        ''' </summary>
        Private Const cImpuesto_IVA As String = "cImpuesto_IVA"
        ''' <summary>
        ''' Created at the start of ProcessFacturas and reused for every file; AsignarSerieYFolio
        ''' calls Update on it through Me.de, so it must be set before that method runs.
        ''' </summary>
        Private de As CLS_InterfaseDAO

        ''' <summary>
        ''' Runs without end: each pass fetches the pending file rows and handles each row in its
        ''' own Try, so one failing file does not stop the rest, then sleeps five seconds. Only an
        ''' exception outside the per-row handler, for example from GetFilesToProcesses, ends the
        ''' loop, after it is logged and shown in a message box.
        ''' </summary>
        Sub ProcessFacturas() Implements IFacturakFilesInterfase.ProcessFacturas
            Dim dtTable As DataTable
            Dim row As DataRow
            Dim _factura As CLS_OperacionInfo
            Dim eComprobante As CLS_ComprobanteInfo
            Dim leComprobante As CLS_ComprobanteBAL
            Dim eOperacion As CLS_SoldeniaOperacionBAL
            Dim _FileInfo As CLS_FileInfo = Nothing
            Dim _Serie As CLS_SerieInfo
            Dim _clienteBAL As CLS_ClienteBAL
            Dim _ProductoBAL As CLS_ProductoBAL

            Try

                CLS_EventLog.WriteToEventLog("ProcessFacturas", "CLS_SoldeniaInterfaseBAL", System.Diagnostics.EventLogEntryType.Information, LORVAVEX.EVRERA.BusinessLayer.Constants.CONASERIES)
                ' Set on the worker thread before any parsing, so culture-sensitive conversions
                ' made later on this thread follow es-MX for the whole run.
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

                eOperacion = New CLS_SoldeniaOperacionBAL
                eOperacion.ConnectionString = CONFIG.SystemConnectionString
                leComprobante = New CLS_ComprobanteBAL


                ' Assigns the class field rather than a local, because AsignarSerieYFolio reads
                ' Me.de.
                de = New CLS_InterfaseDAO
                _clienteBAL = New CLS_ClienteBAL
                _ProductoBAL = New CLS_ProductoBAL

                While (True)
                    'Leeremos los archivos a procesar en nuestro directorio de entrada
                    dtTable = de.GetFilesToProcesses()

                    For Each row In dtTable.Rows
                        Try

                            ' A new file record, operation and comprobante for each row keep
                            ' values from the previous row from carrying over.
                            _FileInfo = New CLS_FileInfo
                            _factura = New CLS_OperacionInfo
                            eComprobante = New CLS_ComprobanteInfo

                            ' Only the name comes from the pending row; GetInfoFromFile reloads
                            ' the full record by this name. A DBNull name becomes an empty string
                            ' before that lookup.
                            _FileInfo.FileName = IIf(Not IsDBNull(row("FileName")), row("FileName"), String.Empty)
                            SetNewMensaje(_FileInfo, 0, False, "GetInfoFromFile")
                            CLS_EventLog.WriteToEventLog("GetInfoFromFile", "CLS_SoldeniaInterfaseBAL", System.Diagnostics.EventLogEntryType.Information, LORVAVEX.EVRERA.BusinessLayer.Constants.CONASERIES)
                            SetNewMensaje(_FileInfo, 888, True, "Posición de archivos")
                            ' The return value is not checked here, so processing goes on whether
                            ' or not a stored record matched the name.
                            GetInfoFromFile(_FileInfo)
                            SetNewMensaje(_FileInfo, 888, True, "Mover archivos")

                            ' Must follow GetInfoFromFile: the serie lookup uses the client key,
                            ' document type and folio that parsing filled in, and FillOperacion
                            ' later reads FileInfo.Serie for BookId.
                            AsignarSerieYFolio(_FileInfo)
                            _Serie = _FileInfo.Serie

                            SetNewMensaje(_FileInfo, 1, False, "Guardar Operaciones")
                            CLS_EventLog.WriteToEventLog("Guardar Operaciones", "CLS_SoldeniaInterfaseBAL", System.Diagnostics.EventLogEntryType.Information, LORVAVEX.EVRERA.BusinessLayer.Constants.CONASERIES)

                            FillOperacion(_FileInfo, _factura)

                            'Guardamos la operacion
                            Dim id As Integer = eOperacion.SaveOperacion(_Serie, _factura)
                            ' The id returned by SaveOperacion is stored on the operation and
                            ' later written to the file record as OperationID.
                            _factura.Id = id
                            _factura.Serie = _Serie
                            SetNewMensaje(_FileInfo, 1, True, String.Empty)


                            'actualizacion del prodcutos y clientes                    
                            If gSystemConfig.AutoSaveClients Then
                                Call _clienteBAL.SaveToFillCatalogByClave(_factura.Receptor)
                            End If


                            If gSystemConfig.AutoSaveProducts Then
                                Call _ProductoBAL.SaveToFillCatalog(_factura.Detalle)
                            End If


                            'Creacion del CFD
                            SetNewMensaje(_FileInfo, 2, False, "Crear CFD")
                            CLS_EventLog.WriteToEventLog("Crear CFD", "CLS_SoldeniaInterfaseBAL", System.Diagnostics.EventLogEntryType.Information, LORVAVEX.EVRERA.BusinessLayer.Constants.CONASERIES)
                            ' The first addenda registered for the receptor's RFC, or Nothing when
                            ' none is configured.
                            Dim _addenda As CLS_AddendaInfo = GetAddendaToOperacion(_factura)
                            eComprobante = eOperacion.CreateCfdWithLorvavexLibrary2(_factura, _
                                                                                _addenda, _
                                                                                True, _
                                                                                True, _
                                                                                True, _
                                                                                True)
                            SetNewMensaje(_FileInfo, 2, True, String.Empty)


                            'Envio del CFD
                            SetNewMensaje(_FileInfo, 3, False, "Envio CFD")
                            CLS_EventLog.WriteToEventLog("Envio CFD", "CLS_SoldeniaInterfaseBAL", System.Diagnostics.EventLogEntryType.Information, LORVAVEX.EVRERA.BusinessLayer.Constants.CONASERIES)
                            ' The CFD kind comes from the comprobante's own operation type, not
                            ' from FileInfo.TypeOperacion, and it decides which mail and printer
                            ' settings apply.
                            Dim _Tipo As TypeCFD = (New CLS_TipoComprobanteBAL()).GetTipoComprobante(eComprobante.OperationType).TipoCfd()


                            Select Case _Tipo
                                ' Invoices use the factura mail and print switches and both the
                                ' main and the auxiliary factura printers.
                                Case TypeCFD.Ingreso
                                    leComprobante.SendByMail3(eComprobante, _
                                                              _factura, _
                                                              gSystemConfig.AutomaticSendToMailFactura, _
                                                              gSystemConfig.AutomaticSendToPrinterFactura, _
                                                              gSystemConfig.PrinterNameFacturas, _
                                                              gSystemConfig.PrinterNameFacturasAux, _
                                                              String.Empty, _
                                                              String.Empty)
                                ' Credit notes use the nota switches and only the main nota
                                ' printer.
                                Case TypeCFD.Egreso
                                    leComprobante.SendByMail3(eComprobante, _
                                                              _factura, _
                                                              gSystemConfig.AutomaticSendToMailNota, _
                                                              gSystemConfig.AutomaticSendToPrinterNota, _
                                                              gSystemConfig.PrinterNameNotas, _
                                                              String.Empty, _
                                                              String.Empty, _
                                                              String.Empty)
                                ' Any other kind forces both mailing and printing on and uses the
                                ' factura printer.
                                Case Else
                                    leComprobante.SendByMail3(eComprobante, _
                                                              _factura, _
                                                              True, _
                                                              True, _
                                                              gSystemConfig.PrinterNameFacturas, _
                                                              String.Empty, _
                                                              String.Empty, _
                                                              String.Empty)
                            End Select


                            SetNewMensaje(_FileInfo, 3, True, String.Empty)


                            ' Files are archived only after the CFD was created and sent.
                            ' RelocateSourceFilesTo catches its own errors, so a failed move does
                            ' not stop the record update that follows.
                            RelocateSourceFilesTo(_FileInfo)
                            _FileInfo.OperationID = _factura.Id
                            _FileInfo.ComprobanteID = eComprobante.Id
                            _FileInfo.IsProcessed = True
                            _FileInfo.IsError = False
                            ' Stores the record as processed, linked to the new operation and
                            ' comprobante ids and to the archive paths written just above.
                            de.Update(_FileInfo)
                            SetNewMensaje(_FileInfo, 888, False, "Actualizar base de datos .......... OK!")
                            CLS_EventLog.WriteToEventLog("Actualizar base de datos .......... OK!", "CLS_SoldeniaInterfaseBAL", System.Diagnostics.EventLogEntryType.Information, LORVAVEX.EVRERA.BusinessLayer.Constants.CONASERIES)

                        Catch ex As Exception
                            ' IsError was loaded from the database by GetInfoFromFile, so a record
                            ' already flagged on an earlier pass is not moved again; only the
                            ' first failure wraps the exception and moves the files into Errores.
                            If Not _FileInfo.IsError Then
                                ex = New CoreException(ex.Message)
                                RelocateErrorFilesTo(_FileInfo)
                            End If
                            _FileInfo.IsError = True
                            ' Each failure adds a new line to the message instead of replacing it.
                            _FileInfo.ErrorMessage += vbCrLf & ex.Message
                            ' Saved even on failure, so the error flag and any moved paths
                            ' persist.
                            de.Update(_FileInfo)
                            Call SetNewMensaje(_FileInfo, 999, True, ex.Message)
                        End Try
                    Next

                    ' Five-second pause between passes, also after passes that found nothing.
                    Threading.Thread.Sleep(5000)
                End While

            Catch ex As Exception
                ' Reached only when something outside the per-row Try fails; after logging and the
                ' message box the method returns and polling stops.
                CLS_EventLog.WriteToEventLog(ex.Message, "CLS_SoldeniaInterfaseBAL", EventLogEntryType.Error, LORVAVEX.EVRERA.BusinessLayer.Constants.CONASERIES)
                MessageBox.Show("CLS_SoldeniaInterfaseBAL tronó con la petada: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reads a 1-based fixed-width numeric field with Mid and Val. It returns 0, the Function
        ''' default, when the line is Nothing, does not reach past the start column, or the slice is
        ''' not numeric, so a blank field gives 0 rather than an error. Example: 0001599 at columns
        ''' 112-118 gives 1599, which FillDetailToFactura divides by 100 to get 15.99. Conversion
        ''' errors are rethrown with the field name in the message.
        ''' </summary>
        Function GetDecimalValue(ByVal LineChain As String, ByVal InitialPosition As Integer, ByVal Length As Integer, ByVal FieldName As String) As Decimal
            Try
                If Not LineChain Is Nothing AndAlso LineChain.Length > InitialPosition AndAlso IsNumeric(Mid(LineChain, InitialPosition, Length)) Then
                    Return Val(Mid(LineChain, InitialPosition, Length))
                End If
            Catch ex As Exception
                Dim error_message As String = String.Format("Al leer el campo [{0}]: {1}", FieldName, ex.Message)
                Console.WriteLine(error_message)
                Throw New Exception(error_message)
            End Try
        End Function

        ''' <summary>
        ''' Registers file pairs found in the input directory: each .txt header with a .log file of
        ''' the same base name is saved as a new unprocessed CLS_FileInfo record, and both files
        ''' stay where they are. An error for one file is reported and the scan continues; a missing
        ''' configuration or input directory throws, with this method's name added.
        ''' </summary>
        Private Sub _SeekAndDestroy()
            Try
                If Not gSystemConfig Is Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim fileName As String = String.Empty
                        Dim files() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                        If Not files Is Nothing Then
                            If files.Length > 0 Then
                                For Each file As String In files
                                    Dim fi As FileInfo = New FileInfo(file)
                                    Dim str_enc As StreamReader = Nothing
                                    Dim str_det As StreamReader = Nothing

                                    Try

                                        ' The wildcard search can also return extensions that only
                                        ' start with txt, so each hit is compared exactly,
                                        ' ignoring case, so A.TXT still qualifies.
                                        If String.Compare(fi.Extension, ".txt", True) = 0 Then
                                            Dim fname_enc As String = fi.FullName
                                            ' Replace swaps every occurrence of the extension text
                                            ' in the full path, so F001.txt becomes F001.log and
                                            ' the detail file shares the header's base name.
                                            Dim fname_det As String = Replace(fi.FullName, fi.Extension, ".log")
                                            ' A header without its detail file is skipped and will
                                            ' be checked again on the next scan.
                                            If IO.File.Exists(fname_enc) AndAlso IO.File.Exists(fname_det) Then
                                                Dim _FileInfo As CLS_FileInfo = New CLS_FileInfo()
                                                ' FileName is the base name without extension; the
                                                ' relocation methods later build .txt and .det names
                                                ' from it.
                                                _FileInfo.FileName = fi.Name.Replace(fi.Extension, String.Empty)
                                                _FileInfo.FileEncabezado = fname_enc
                                                _FileInfo.FileDetalle = fname_det
                                                _FileInfo.IsProcessed = False
                                                _FileInfo.OperationID = 0
                                                _FileInfo.ComprobanteID = 0
                                                _FileInfo.Fecha = DateTime.Now
                                                Dim f As New CLS_FileInfoBAL()
                                                ' Only the record is saved here; the file contents
                                                ' are not read at this point.
                                                f.Save(_FileInfo)
                                            End If
                                        End If

                                    Catch ex As Exception
                                        If Not str_enc Is Nothing Then
                                            str_enc.Close()
                                            str_enc.Dispose()
                                        End If
                                        If Not str_det Is Nothing Then
                                            str_det.Close()
                                            str_det.Dispose()
                                        End If

                                        ' Per-file failure: the name is reported through the
                                        ' CoreException helpers and SetNewMensaje, and the loop
                                        ' goes on with the next file.
                                        Dim error_message As String = String.Format("Al mover el archivo {0} con errores: {1}", fi.Name, ex.Message)
                                        ex = New CoreException(ex.Message, error_message)
                                        CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, fileName)
                                        CoreException.CoreException_EnviarCorreoError(String.Format("Se movieron los archivos {0} a la carpeta de Errores", fi.Name), String.Empty)
                                        SetNewMensaje(error_message)
                                    End Try
                                Next
                            End If
                        End If

                    Else
                        Throw New Exception("No se ha configurado el directorio de archivos a procesar.")
                    End If
                Else
                    Throw New Exception("La configuración del Sistema no está disponible.")
                End If

            Catch ex As Exception
                ' Configuration errors and directory-listing failures end the scan and are
                ' rethrown with the method name prefixed.
                Dim error_message As String = String.Format("Error en [CLS_SoldeniaInterfaseBAL::_SeekAndDestroy] :: {0}", ex.Message)
                Console.WriteLine(error_message)
                Throw New Exception(error_message)
            End Try
        End Sub

        ''' <summary>
        ''' Loads the stored record for FileInfo's name into the same object, then parses the
        ''' header, the detail lines and the addenda fields from the paths it holds. Returns 1 when
        ''' a record was found and parsed, and 0 when the lookup gives no table or no rows; parse
        ''' errors reach the caller.
        ''' </summary>
        Function GetInfoFromFile(ByVal FileInfo As CLS_FileInfo) As Integer Implements IFacturakFilesInterfase.GetInfoFromFile
            Dim dt As DataTable
            Dim row As DataRow
            ' This local DAO shadows the class field, so the lookup does not depend on
            ' ProcessFacturas having created de.
            Dim de As CLS_InterfaseDAO

            Try
                de = New CLS_InterfaseDAO()
                dt = de.GetFileInfoByName(FileInfo)

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        row = dt.Rows(0)

                        FileInfo.ID = row("ID")
                        FileInfo.FileName = row("FileName").ToString()
                        FileInfo.FileEncabezado = row("FileEncabezado").ToString()
                        FileInfo.FileDetalle = row("FileDetalle").ToString()
                        ' Nullable columns default to 0 (False for the flags), so a partly filled
                        ' record still loads.
                        FileInfo.IsProcessed = IIf(Not IsDBNull(row("IsProcessed")), row("IsProcessed"), 0)
                        FileInfo.OperationID = IIf(Not IsDBNull(row("OperationID")), row("OperationID"), 0)
                        FileInfo.ComprobanteID = IIf(Not IsDBNull(row("ComprobanteID")), row("ComprobanteID"), 0)
                        FileInfo.IsError = IIf(Not IsDBNull(row("IsError")), row("IsError"), 0)
                        FileInfo.FolioSerie = row("FolioSerie").ToString()
                        ' Val gives 0 for an empty or non-numeric folio, and AsignarSerieYFolio
                        ' treats 0 as no folio assigned yet.
                        FileInfo.FolioNumber = Val(row("FolioNumber").ToString())

                        ' Order matters: the header sets TypeOperacion and Observaciones4, which
                        ' decide how GetInfoDetailsFromFile and FillDetailToFactura read each
                        ' detail line. FillAdendas runs last and may overwrite Observaciones4
                        ' after the items were built.
                        GetInfoHeaderFromFile(FileInfo)
                        GetInfoDetailsFromFile(FileInfo)
                        FillAdendas(FileInfo)

                        'Para las notas de crédito, el Folio es el mismo de la nota de devolución que trajo el archivo
                        If FileInfo.TypeOperacion = TypeCFD.Egreso Then
                            ' Observaciones1 holds columns 7-12 of the first header line, so a
                            ' credit note takes that number as its folio; when it converts to a
                            ' non-zero number, AsignarSerieYFolio keeps it instead of drawing one
                            ' from the serie.
                            FileInfo.FolioNumber = FileInfo.Observaciones1
                        End If
                        Return 1
                    End If
                End If

                Return 0
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Parses the header file by line index and 1-based column: dats(0) is the customer record,
        ''' dats(2) carries the time, dats(4) the totals, dats(5) the delivery text, and dats(7) and
        ''' dats(8) optional notes and alternate totals. Money fields are integers in hundredths, so
        ''' Val(...)/100 turns 0000012345 into 123.45. The document-type text in dats(0) chooses
        ''' credit note or invoice, and each uses its own totals layout.
        ''' </summary>
        Sub GetInfoHeaderFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoHeaderFromFile
            Dim str As StreamReader = Nothing
            Dim dats() As String
            Dim cli As String = ""
            Dim dt As String = ""
            Dim row As String
            Dim Entrega As String = ""
            Dim Obs16 As String = ""
            Dim fileTimestamp As String

            Dim SolicitudFecha As Date = New DateTime(2009, 5, 6)
            Dim condPago As String = ""
            Dim tipoDocumento As String = String.Empty


            Try

                ' Opened before GetLinesFile reads all lines; the Finally block closes it even
                ' when parsing fails.
                str = File.OpenText(FileInfo.FileEncabezado)

                ' The header file's creation time, used below when the time field in the file is
                ' not valid.
                fileTimestamp = Format(IO.File.GetCreationTime(FileInfo.FileEncabezado), "HH:mm:ss")

                Dim SucursalExpide As New CLS_SucursalBAL()
                ' GetLinesFile returns one more element than the file has lines, so the Length
                ' checks below are one higher than the number of lines they need.
                dats = GetLinesFile(str)

                ' These indexes are read without a length check, so the header needs at least five
                ' lines; with exactly five, dats(5) is the trailing Nothing slot.
                cli = dats(0)
                row = dats(2)

                dt = dats(4)
                Entrega = dats(5)

                ' With exactly seven lines dats(7) is the trailing Nothing slot, which the later
                ' comparisons with String.Empty treat as empty.
                If dats.Length >= 8 Then
                    Obs16 = dats(7)

                End If

                If dats.Length >= 9 Then
                    condPago = dats(8)
                End If

                '
                ' Mod-Hora
                ' Use el timestamp del archivo cuando el campo contenga datos invalidos
                '
                Dim cadorden As String = Mid(cli, 178, 24)
                Dim hora As String = Mid(row, 1, 8)

                ' Keeps the time typed in the file when gfncIsTimeValid accepts it, otherwise the
                ' file's creation time.
                FileInfo.Hora = IIf(gfncIsTimeValid(hora, True), hora, fileTimestamp)
                ' Fecha is the processing moment, not a date read from the file;
                ' RelocateSourceFilesTo files the pair under its year and month.
                FileInfo.Fecha = Now
                FileInfo.NumeroControl = Mid(cli, 7, 6)
                FileInfo.CondicionesPago = Mid(cli, 202, 17)

                ' Read with the invoice column map for every document; the credit-note branch
                ' later overwrites it from its own column.
                FileInfo.Descuento = Val(Mid(dt, 86, 10)) / 100
                FileInfo.FormaPago = "FORMA_PAGO"
                FileInfo.MotivoDescuento = IIf(FileInfo.Descuento > 0, "OFERTAS", String.Empty)
                FileInfo.Moneda = "NACIONAL"
                FileInfo.Ruta = Mid(cli, 219, 6)
                FileInfo.AgenteClave = Mid(cli, 225, 2)
                FileInfo.AgenteNombre = Mid(cli, 227, 30)


                ' Beta ya no se valida la serie en el archivo debe ser configurado en BD explicitamente

                If cli.Length > 662 Then
                    FileInfo.MetodoPago = Mid(cli, 662, 30)
                End If
                ' A blank value or the placeholder NO_DEFINIDO both fall back to PUE.
                If FileInfo.MetodoPago.Trim() = String.Empty Or FileInfo.MetodoPago.Trim() = "NO_DEFINIDO" Then
                    FileInfo.MetodoPago = "PUE"
                End If

                If cli.Length > 632 Then
                    FileInfo.Observaciones5 = Mid(cli, 632, 30).Trim()
                End If

                If cli.Length > 692 Then
                    FileInfo.NumCtaPago = Mid(cli, 692, 4).Trim()
                End If

                ' The issuing branch is the one with id 1, copied field by field into
                ' FileInfo.Sucursal.
                Dim _Sucursal As CLS_SurcursalInfo = SucursalExpide.GetSucursal(1)
                FileInfo.Sucursal.Nombre = _Sucursal.Nombre
                FileInfo.Sucursal.Calle = _Sucursal.Calle
                FileInfo.Sucursal.CodigoPostal = _Sucursal.CodigoPostal
                FileInfo.Sucursal.Colonia = _Sucursal.Colonia
                FileInfo.Sucursal.Estado = _Sucursal.Estado
                FileInfo.Sucursal.Localidad = _Sucursal.Localidad
                FileInfo.Sucursal.Municipio = _Sucursal.Municipio
                FileInfo.Sucursal.NoExterior = _Sucursal.NoExterior
                FileInfo.Sucursal.NoInterior = _Sucursal.NoInterior
                FileInfo.Sucursal.Pais = _Sucursal.Pais
                FileInfo.Sucursal.Referencia = _Sucursal.Referencia

                FileInfo.Receptor.ClaveCliente = Mid(cli, 1, 6)
                FileInfo.Receptor.Rfc = Mid(cli, 163, 15).Trim()
                ' The legal name joins columns 13-42 untrimmed with columns 602-631 trimmed, so
                ' the first part keeps its padding.
                FileInfo.Receptor.RazonSocial = Mid(cli, 13, 30) + Mid(cli, 602, 30).Trim()
                FileInfo.Receptor.NombreComercial = Mid(cli, 43, 30).Trim()


                FileInfo.Receptor.DomicilioFical.Calle = Mid(cli, 73, 30).Trim()
                FileInfo.Receptor.DomicilioFical.CodigoPostal = Mid(cli, 592, 10).Trim()
                FileInfo.Receptor.DomicilioFical.Colonia = Mid(cli, 103, 30).Trim()
                FileInfo.Receptor.DomicilioFical.Estado = Mid(cli, 562, 30).Trim()
                FileInfo.Receptor.DomicilioFical.Municipio = Mid(cli, 133, 30).Trim()
                FileInfo.Receptor.DomicilioFical.Localidad = String.Empty
                FileInfo.Receptor.DomicilioFical.noExterior = "NO_DEFINIDO"
                FileInfo.Receptor.DomicilioFical.noInterior = "NO_DEFINIDO"
                FileInfo.Receptor.DomicilioFical.Pais = "MEXICO"

                ' The catalog lookup by customer key supplies mail, supplier key and invoice
                ' copies; when it returns Nothing those fields keep their defaults.
                Dim _clienteBAL As New CLS_ClienteBAL
                Dim _cliente As CLS_ClienteInfo = _clienteBAL.GetClienteByClave(FileInfo.Receptor.ClaveCliente)
                If Not _cliente Is Nothing Then
                    FileInfo.Receptor.Email = gSystemConfig.DefaultMail
                    ' Overwrites the value set just above: a customer with an e-mail gets that
                    ' address, a comma and the default address, and one without an e-mail gets an
                    ' empty string.
                    FileInfo.Receptor.Email = IIf(_cliente.Email <> String.Empty, _cliente.Email & "," & gSystemConfig.DefaultMail, String.Empty)
                    FileInfo.Receptor.ClaveProveedor = _cliente.ClaveProveedor
                End If


                FileInfo.EntregarNombre = String.Empty
                FileInfo.EntregarRazonSocial = String.Empty
                FileInfo.EntregarColonia = String.Empty
                FileInfo.EntregarEstado = String.Empty


                '
                ' Mod-Hora
                tipoDocumento = Trim(Mid(cli, 264, 24))
                '
                If tipoDocumento.ToUpper().Trim() = "DEVOLUCION" Or tipoDocumento.ToUpper().Trim() = "ENTRADAS" Then
                    FileInfo.TypeOperacion = TypeCFD.Egreso
                    ' Credit notes print NumberOfCopiesNotas whether or not the customer was
                    ' found.
                    FileInfo.Impresiones = gSystemConfig.NumberOfCopiesNotas
                    If Not _cliente Is Nothing Then
                        FileInfo.Impresiones = gSystemConfig.NumberOfCopiesNotas
                    End If

                    ' Credit-note totals use a different column map and go through Math.Abs, so
                    ' -0001234 becomes 12.34.
                    FileInfo.FalsoManejoPorciento = Math.Abs(Val(Mid(dt, 1, 6))) / 100
                    FileInfo.SumaHoja = Math.Abs(Val(Mid(dt, 7, 10))) / 100
                    FileInfo.FalsoManejo = Math.Abs(Val(Mid(dt, 17, 10))) / 100
                    FileInfo.CastigoPorciento = Math.Abs(Val(Mid(dt, 27, 6))) / 100
                    FileInfo.Castigo = Math.Abs(Val(Mid(dt, 33, 10))) / 100
                    FileInfo.Subtotal = Math.Abs(Val(Mid(dt, 43, 10))) / 100
                    FileInfo.DescuentoEspecial = Math.Abs(Val(Mid(dt, 53, 10))) / 100
                    FileInfo.Descuento = Math.Abs(Val(Mid(dt, 63, 10))) / 100
                    ' TotalIva and TotalIva15 are both read from columns 83-92.
                    FileInfo.TotalIva = Math.Abs(Val(Mid(dt, 83, 10))) / 100
                    FileInfo.TotalIva15 = Math.Abs(Val(Mid(dt, 83, 10))) / 100
                    FileInfo.Total = Math.Abs(Val(Mid(dt, 93, 10))) / 100
                    FileInfo.TotalGravable15 = Math.Abs(Val(Mid(dt, 115, 10))) / 100
                    FileInfo.TotalGravable00 = Math.Abs(Val(Mid(dt, 125, 10))) / 100
                    FileInfo.ExtraNumerico2 = Math.Abs(Val(Mid(dt, 135, 10))) / 100
                    FileInfo.ExtraNumerico3 = Math.Abs(Val(Mid(dt, 145, 10))) / 100

                    ' For credit notes columns 258-263 are the request number; for invoices the
                    ' same area starts the delivery name.
                    FileInfo.NumeroSolicitud = Mid(cli, 258, 6)

                    FileInfo.Observaciones1 = Mid(cli, 7, 6)
                    FileInfo.Observaciones2 = Mid(cli, 264, 24)
                    FileInfo.Observaciones3 = Mid(cli, 288, 30)
                    FileInfo.Observaciones4 = Mid(Entrega, 1, 30)

                    ' Se necesita capturar la entrega aquí porque es "Nota de Devolución"
                    FileInfo.EntregarEstado = Mid(Entrega, 1, 30)

                Else
                    FileInfo.TypeOperacion = TypeCFD.Ingreso
                    FileInfo.Impresiones = gSystemConfig.NumberOfCopiesFactura
                    If Not _cliente Is Nothing Then
                        ' A positive customer-specific copy count wins; otherwise the global
                        ' invoice setting applies.
                        FileInfo.Impresiones = IIf(_cliente.CopiasFactura > 0, _cliente.CopiasFactura, gSystemConfig.NumberOfCopiesFactura)
                    End If

                    FileInfo.TotalGravable00 = Val(Mid(dt, 6, 10)) / 100
                    FileInfo.TotalIva10 = Val(Mid(dt, 16, 10)) / 100
                    FileInfo.TotalGravable10 = Val(Mid(dt, 26, 10)) / 100
                    FileInfo.TotalIva15 = Val(Mid(dt, 36, 10)) / 100
                    FileInfo.TotalGravable15 = Val(Mid(dt, 46, 10)) / 100
                    FileInfo.Subtotal = Val(Mid(dt, 56, 10)) / 100
                    FileInfo.TotalIva = Val(Mid(dt, 66, 10)) / 100
                    ' IvaPorciento is 16 when the header's IVA total is positive and 0 otherwise.
                    FileInfo.IvaPorciento = IIf(FileInfo.TotalIva > 0, 16, 0)
                    FileInfo.GranTotal = Val(Mid(dt, 76, 10)) / 100
                    FileInfo.Descuento = Val(Mid(dt, 86, 10)) / 100
                    FileInfo.Total = Val(Mid(dt, 96, 10)) / 100
                    FileInfo.SumaOfertas = Val(Mid(dt, 106, 10)) / 100
                    FileInfo.IEPS = Val(Mid(dt, 116, 10)) / 100
                    ' A zero Total falls back to the grand total from columns 76-85.
                    FileInfo.Total = IIf(FileInfo.Total = 0, FileInfo.GranTotal, FileInfo.Total)


                    FileInfo.Observaciones1 = Mid(cli, 7, 6)
                    FileInfo.Observaciones2 = IIf(Obs16 = String.Empty, String.Empty, Obs16)
                    FileInfo.Observaciones3 = IIf(gSystemConfig.MessageToClient.Trim() = String.Empty, String.Empty, gSystemConfig.MessageToClient.Trim())

                    ' Takes up to 71 characters of dats(7) from column 71; the two labels checked
                    ' below match only when that slice equals them exactly.
                    FileInfo.Observaciones4 = IIf(Obs16 = String.Empty, String.Empty, Mid(Obs16, 71, 71))
                    FileInfo.Observaciones4 = IIf(FileInfo.Observaciones4.Trim() = String.Empty, String.Empty, FileInfo.Observaciones4)
                    ' For this label, dats(8) replaces subtotal, offers, discount, IVA and total,
                    ' each a 10-column field in hundredths; columns 41-60 are skipped.
                    If FileInfo.Observaciones4 = "DESCUENTO ESPECIAL" Then
                        FileInfo.Subtotal = Val(Mid(condPago, 1, 10)) / 100
                        FileInfo.SumaOfertas = Val(Mid(condPago, 11, 10)) / 100
                        FileInfo.Descuento = Val(Mid(condPago, 21, 10)) / 100
                        FileInfo.TotalIva = Val(Mid(condPago, 31, 10)) / 100
                        FileInfo.Total = Val(Mid(condPago, 61, 10)) / 100
                    End If
                    ' This label uses a second dats(8) layout: the list sum goes to SumaHoja, the
                    ' ordinary discount is zeroed and the special discount takes its place.
                    If FileInfo.Observaciones4 = "ESPECIAL/POLÍTICA" Then
                        FileInfo.SumaHoja = Val(Mid(condPago, 1, 10)) / 100
                        FileInfo.SumaOfertas = Val(Mid(condPago, 11, 10)) / 100
                        FileInfo.Descuento = 0
                        FileInfo.DescuentoEspecial = Val(Mid(condPago, 21, 10)) / 100
                        FileInfo.Subtotal = Val(Mid(condPago, 31, 10)) / 100
                        FileInfo.TotalIva = Val(Mid(condPago, 41, 10)) / 100
                        FileInfo.Total = Val(Mid(condPago, 51, 10)) / 100
                    End If


                    ' Importante definir la entrega aquí porque es "Factura"
                    FileInfo.EntregarNombre = IIf(Trim((Mid(cli, 258, 60))) <> String.Empty, Trim((Mid(cli, 258, 60))), String.Empty)
                    FileInfo.EntregarRazonSocial = IIf(Trim((Mid(cli, 318, 30))) <> String.Empty, Trim((Mid(cli, 318, 30))), String.Empty)
                    FileInfo.EntregarColonia = IIf(Trim((Mid(cli, 348, 30))) <> String.Empty, Trim((Mid(cli, 348, 30))), String.Empty)
                    FileInfo.EntregarEstado = IIf(Trim((Mid(cli, 378, 30))) <> String.Empty, Trim((Mid(cli, 378, 30))), String.Empty)
                End If

                str.Close()
                Return
            Catch ex As Exception
                Throw ex
            Finally
                If Not str Is Nothing Then
                    str.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds FileInfo.Detalle from every line of the detail file, with the layout chosen by
        ''' TypeOperacion, so the header must already be parsed. Marker lines change how all
        ''' following lines are treated: after BONIFICACION items are tagged as bonus, and in
        ''' invoices after CORTESIA lines go to FillDetailToFactura2. These flags are never reset
        ''' within a file.
        ''' </summary>
        Sub GetInfoDetailsFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoDetailsFromFile
            Dim str As StreamReader = Nothing
            Dim cad As String
            Dim _FileInfoDetail As CLS_OperacionDetalleInfo
            Dim IsBonificacion As Boolean = False
            Dim IsCortesia As Boolean = False
            Dim ClaveGrupo As String = String.Empty

            Try

                str = File.OpenText(FileInfo.FileDetalle)
                ' Clearing first makes a repeated call replace the items instead of adding
                ' duplicates.
                FileInfo.Detalle.Clear()
                While Not str.EndOfStream()
                    cad = str.ReadLine()

                    If FileInfo.TypeOperacion = TypeCFD.Ingreso Then
                        ' The invoice group key is the first 7 columns; the marker label is the
                        ' first 20, trimmed.
                        ClaveGrupo = Mid(cad, 1, 7)
                        Dim Etiqueta As String = Mid(cad, 1, 20).Trim()

                        ' DESCUENTO ESPECIAL is matched only so the line is skipped; it sets no
                        ' flag.
                        If Etiqueta = "BONIFICACION" OrElse Etiqueta = "CORTESIA" OrElse Etiqueta = "DESCUENTO ESPECIAL" Then
                            Select Case Etiqueta
                                Case "BONIFICACION"
                                    IsBonificacion = True
                                Case "CORTESIA"
                                    IsCortesia = True
                            End Select
                        ElseIf Not IsCortesia Then
                            FillDetailToFactura(FileInfo, cad, ClaveGrupo, IsBonificacion)
                        Else
                            FillDetailToFactura2(FileInfo, cad, ClaveGrupo, IsBonificacion)
                        End If

                    Else
                        ' Credit notes compare the raw 20-column prefix, so BONIFICACION matches
                        ' only when nothing follows the word within those columns; CORTESIA lines
                        ' are skipped without setting a flag.
                        ClaveGrupo = Mid(cad, 1, 20)
                        If ClaveGrupo <> "BONIFICACION" AndAlso Mid(ClaveGrupo, 1, 8) <> "CORTESIA" Then
                            _FileInfoDetail = New CLS_OperacionDetalleInfo()
                            ' Credit-note lines keep the product code at columns 21-26 and the
                            ' location at 27-32; unit price is 7 columns from 95 and amount 10
                            ' columns from 102, both in hundredths.
                            _FileInfoDetail.Cantidad = Val(Mid(cad, 45, 5))


                            _FileInfoDetail.Descripcion = Mid(cad, 55, 30)
                            _FileInfoDetail.Importe = Val(Mid(cad, 102, 10)) / 100

                            _FileInfoDetail.Identificacion = "PZ"
                            _FileInfoDetail.Unidades = "PIEZA"
                            _FileInfoDetail.ValorUnitario = Val(Mid(cad, 95, 7)) / 100
                            ' A credit-note bonus item is still included in the CFD unless its
                            ' quantity is zero.
                            _FileInfoDetail.ClaveGrupo = IIf(IsBonificacion = False, ClaveGrupo, "BONIFICACION")
                            _FileInfoDetail.Codigo = Mid(cad, 21, 6).Trim()
                            _FileInfoDetail.PrecioPublico = 0
                            _FileInfoDetail.MargenFarmacia = Val(Mid(cad, 34, 5)) / 100
                            _FileInfoDetail.Ubicacion = Mid(cad, 27, 6)

                            _FileInfoDetail.Obsequio = Mid(cad, 50, 5)
                            _FileInfoDetail.IvaPorciento = Val(Mid(cad, 85, 2))
                            _FileInfoDetail.Laboratorio = Mid(cad, 87, 8)


                            ' Zero-quantity lines stay in the list but are marked to be left out
                            ' of the CFD.
                            _FileInfoDetail.ExcluirDelCFD = IIf(_FileInfoDetail.Cantidad = 0, True, False)

                            FileInfo.Detalle.Add(_FileInfoDetail)

                        ElseIf ClaveGrupo = "BONIFICACION" Then
                            IsBonificacion = True
                        End If
                    End If
                End While
                str.Close()
            Catch ex As Exception
                Throw ex
            Finally
                If Not str Is Nothing Then
                    str.Close()
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Builds one invoice item from a fixed-width line and adds it to fileinfo.Detalle. The
        ''' return value is always Nothing, so callers rely only on that side effect. IVA and IEPS
        ''' amounts come from the line's own rates: an Importe of 100.00 with 16 at columns 85-86
        ''' and 08 at columns 138-139 gives IvaImporte 16.00, IepsImporte 8.00 and ExtraNumerico2
        ''' 124.00 less any DescuentoImporte.
        ''' </summary>
        Private Function FillDetailToFactura(ByVal fileinfo As CLS_FileInfo, ByVal cad As String, ByVal cadCod As String, ByVal IsBonif As Boolean) As CLS_OperacionDetalleInfo
            Try
                Dim _FileInfoDetail As CLS_OperacionDetalleInfo

                _FileInfoDetail = New CLS_OperacionDetalleInfo()
                _FileInfoDetail.Cantidad = Val(Mid(cad, 45, 5))
                _FileInfoDetail.Descripcion = Mid(cad, 55, 30)
                _FileInfoDetail.Importe = Val(Mid(cad, 102, 10)) / 100
                _FileInfoDetail.Identificacion = Mid(cad, 21, 6).Trim()  'Clave del producto (R10)
                _FileInfoDetail.Unidades = "PIEZA"
                _FileInfoDetail.ValorUnitario = Val(Mid(cad, 95, 7)) / 100
                _FileInfoDetail.ClaveGrupo = IIf(IsBonif = False, cadCod, "BONIFICACION")
                _FileInfoDetail.Codigo = Mid(cad, 8, 13).Trim() 'Código del producto
                ' The invoice layout differs from credit notes: public price sits at columns 27-33
                ' and location at 39-44.
                _FileInfoDetail.PrecioPublico = Val(Mid(cad, 27, 7)) / 100
                _FileInfoDetail.MargenFarmacia = Val(Mid(cad, 34, 5)) / 100
                _FileInfoDetail.Ubicacion = Mid(cad, 39, 6)
                _FileInfoDetail.Obsequio = Mid(cad, 50, 5)
                _FileInfoDetail.IvaPorciento = Val(Mid(cad, 85, 2)) 'Tasa de iva que aplica al producto (R1)
                _FileInfoDetail.Laboratorio = Mid(cad, 87, 8)
                _FileInfoDetail.Observaciones10 = Mid(cad, 141, 16)
                ' Offer and discount prices go through GetDecimalValue, so blank or non-numeric
                ' slices give 0 instead of a partial Val result.
                _FileInfoDetail.PrecioOferta = GetDecimalValue(cad, 112, 7, "PrecioOferta") / 100
                _FileInfoDetail.PrecioDescuento = GetDecimalValue(cad, 119, 7, "PrecioDescuento") / 100
                ' Bonus items and zero-quantity items are kept in the list but excluded from the
                ' CFD.
                _FileInfoDetail.ExcluirDelCFD = IIf(_FileInfoDetail.Cantidad = 0 Or IsBonif, True, False)

                ' For the special-policy invoice the unit value becomes the discounted price; the
                ' block further down repeats this and also moves the list price into
                ' MargenFarmacia.
                If fileinfo.Observaciones4 = "ESPECIAL/POLÍTICA" Then
                    _FileInfoDetail.ValorUnitario = _FileInfoDetail.PrecioDescuento
                End If

                ' The long description is read only when the line reaches past column 212.
                If cad.Length > 212 Then
                    _FileInfoDetail.DescripcionLarga = Mid(cad, 212, 100)
                End If

                ' Reads the rate again through GetDecimalValue, replacing the Val result above, so
                ' a non-numeric rate becomes 0.
                _FileInfoDetail.IvaPorciento = GetDecimalValue(cad, 85, 2, "Iva")
                _FileInfoDetail.IvaImporte = _FileInfoDetail.Importe * (_FileInfoDetail.IvaPorciento / 100)

                _FileInfoDetail.IepsPorcentaje = GetDecimalValue(cad, 138, 2, "Ieps")
                _FileInfoDetail.IepsImporte = _FileInfoDetail.Importe * (_FileInfoDetail.IepsPorcentaje / 100)

                'Nota de Crédito
                If fileinfo.Observaciones4 <> "DESCUENTO ESPECIAL" Then
                End If
                If fileinfo.Observaciones4 = "ESPECIAL/POLÍTICA" Then
                    _FileInfoDetail.ValorUnitario = GetDecimalValue(cad, 119, 7, "PrecioDescuento") / 100
                    _FileInfoDetail.MargenFarmacia = GetDecimalValue(cad, 95, 7, "PrecioLista") / 100
                End If
                ' Computed after the special-policy override, so it uses the discounted unit price
                ' when that applies: 3 units at 12.50 give 37.50.
                _FileInfoDetail.ExtraNumerico1 = _FileInfoDetail.ValorUnitario * _FileInfoDetail.Cantidad

                _FileInfoDetail.ExtraNumerico2 = _FileInfoDetail.Importe + _FileInfoDetail.IvaImporte + _FileInfoDetail.IepsImporte - _FileInfoDetail.DescuentoImporte

                fileinfo.Detalle.Add(_FileInfoDetail)
                ' IsEspecial only accumulates: once any item description contains either phrase,
                ' it stays True for the whole file.
                fileinfo.IsEspecial = fileinfo.IsEspecial Or IIf((InStr(_FileInfoDetail.Descripcion.Trim(), "DESCUENTO ESPECIAL") <> 0), True, False)
                fileinfo.IsEspecial = fileinfo.IsEspecial Or IIf((InStr(_FileInfoDetail.Descripcion.Trim(), "ESPECIAL POLITICA") <> 0), True, False)
            Catch ex As Exception
                Throw ex
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a courtesy entry from a line after the CORTESIA marker, with no price, IVA or
        ''' amount, unit MONEDAS and group CORTESIA. The entry is always excluded from the CFD and
        ''' is added to fileinfo.Detalle. The Select has only Case Else, so every line is handled
        ''' the same way, and the result is always Nothing.
        ''' </summary>
        Private Function FillDetailToFactura2(ByVal fileinfo As CLS_FileInfo, ByVal cad As String, ByVal cadCod As String, ByVal IsBonif As Boolean) As CLS_OperacionDetalleInfo
            Try
                Dim cadena As String = cad
                Dim _FileInfoDetail As CLS_OperacionDetalleInfo

                Select Case cadCod
                    Case Else
                        _FileInfoDetail = New CLS_OperacionDetalleInfo()
                        _FileInfoDetail.Cantidad = Val(Mid(cad, 45, 5))
                        _FileInfoDetail.Descripcion = Mid(cad, 8, 15)
                        _FileInfoDetail.Importe = 0
                        ' Identification comes from columns 55-70, and both code and description
                        ' come from columns 8-22.
                        _FileInfoDetail.Identificacion = Mid(cad, 55, 16).Trim()
                        _FileInfoDetail.Unidades = "MONEDAS"
                        _FileInfoDetail.ValorUnitario = 0
                        _FileInfoDetail.ClaveGrupo = "CORTESIA"
                        _FileInfoDetail.Codigo = Mid(cad, 8, 15).Trim()
                        _FileInfoDetail.PrecioPublico = 0
                        _FileInfoDetail.MargenFarmacia = 0
                        _FileInfoDetail.Ubicacion = String.Empty
                        _FileInfoDetail.Obsequio = String.Empty
                        _FileInfoDetail.IvaPorciento = 0
                        ' Replaces the empty Ubicacion set above with columns 75-84, the same text
                        ' stored in Observaciones.
                        _FileInfoDetail.Ubicacion = Mid(cad, 75, 10)
                        _FileInfoDetail.Observaciones = Mid(cad, 75, 10)
                        _FileInfoDetail.PrecioOferta = 0
                        _FileInfoDetail.PrecioDescuento = 0
                        _FileInfoDetail.ExcluirDelCFD = True

                        fileinfo.Detalle.Add(_FileInfoDetail)
                End Select
            Catch ex As Exception
                Throw ex
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Buscar el numero de remision en el archivo de encabezado
        ''' </summary>
        ''' <param name="fileinfo"></param>
        ''' <remarks></remarks>
        Private Function FillAdendas(ByVal fileinfo As CLS_FileInfo) As Boolean
            ' Reopens the header file and, for two specific receptor RFCs with a registered type-1
            ' addenda, copies extra header lines into the record. Returns True when it finishes;
            ' errors reach the caller. It runs after the detail lines were parsed, so a change it
            ' makes to Observaciones4 does not affect FillDetailToFactura.
            Dim str As StreamReader = Nothing
            Dim dats() As String
            Dim cadrfc As String
            Dim bal As CLS_AddendaBAL

            Try
                str = File.OpenText(fileinfo.FileEncabezado)

                dats = GetLinesFile(str)
                ' The same columns 163-177 of the first line that GetInfoHeaderFromFile stores as
                ' the receptor RFC.
                cadrfc = Mid(dats(0), 163, 15).Trim()
                bal = New CLS_AddendaBAL()

                Select Case cadrfc
                    Case "AUO920915FF1"
                        ' Extra fields for this RFC are read only when an addenda for it with
                        ' TipoComprobante 1 exists and the document is an invoice.
                        If bal.GetAddenda(New CLS_AddendaInfo() With {.Rfc = "AUO920915FF1", .TipoComprobante = 1}) IsNot Nothing Then
                            If fileinfo.TypeOperacion = TypeCFD.Ingreso Then
                                ' Because GetLinesFile returns one extra slot, Length >= 13 means
                                ' at least 12 lines, so dats(11) holds real text.
                                If dats.Length >= 13 Then
                                    fileinfo.NumeroRemision = dats(11).Trim()
                                End If

                                If dats.Length >= 9 Then
                                    ' Replaces the header's Observaciones4 with dats(8); it is
                                    ' reformatted as a date string below.
                                    fileinfo.Observaciones4 = dats(8).Trim()
                                End If

                                If dats.Length >= 11 Then
                                    fileinfo.Observaciones6 = dats(10).Trim()
                                End If

                                If dats.Length >= 12 Then
                                    ' Same line as NumeroRemision, converted to Int32. With
                                    ' exactly 11 lines dats(11) is the trailing Nothing and
                                    ' converts to 0; non-numeric text throws and sends the row to
                                    ' error handling.
                                    fileinfo.ExtraNumerico1 = Convert.ToInt32(dats(11))
                                End If

                                If dats.Length >= 14 Then
                                    fileinfo.Observaciones7 = dats(12).Trim()
                                End If

                                If dats.Length >= 15 Then
                                    fileinfo.Observaciones9 = dats(13).Trim()
                                End If

                                If dats.Length >= 16 Then
                                    fileinfo.Observaciones8 = dats(14).Trim()
                                End If

                                ' Reorders six characters as positions 5-6, 3-4 and 1-2, so abcdef
                                ' becomes ef/cd/ab; both values need at least six characters or
                                ' Substring throws.
                                fileinfo.Observaciones4 = String.Format("{0}/{1}/{2}", fileinfo.Observaciones4.Substring(4, 2), fileinfo.Observaciones4.Substring(2, 2), fileinfo.Observaciones4.Substring(0, 2))
                                fileinfo.Observaciones6 = String.Format("{0}/{1}/{2}", fileinfo.Observaciones6.Substring(4, 2), fileinfo.Observaciones6.Substring(2, 2), fileinfo.Observaciones6.Substring(0, 2))
                            End If
                        End If

                    Case "SPR971209GW5"
                        ' This RFC needs only the remission number, for any document type.
                        If bal.GetAddenda(New CLS_AddendaInfo() With {.Rfc = "SPR971209GW5", .TipoComprobante = 1}) IsNot Nothing Then
                            If dats.Length >= 13 Then
                                fileinfo.NumeroRemision = dats(11).Trim()
                            End If
                        End If
                End Select

                Return True

            Catch ex As Exception
                Throw ex
            Finally
                If Not str Is Nothing Then
                    str.Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Moves the header and detail files into an Errores subfolder of the input directory as
        ''' FileName.txt and FileName.det, and creates the folder when needed. An existing
        ''' destination is replaced, with the previous file kept as a backup. Exceptions are wrapped
        ''' into a CoreException that is not rethrown, so the caller goes on; the stored paths
        ''' change only when both steps complete.
        ''' </summary>
        Sub RelocateErrorFilesTo(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateErrorFilesTo
            Try
                Dim DirToCheck As String = gSystemConfig.InputDirectory
                Dim dirToPut As String

                dirToPut = DirToCheck & "\Errores"
                If Not IO.Directory.Exists(dirToPut) Then
                    IO.Directory.CreateDirectory(dirToPut)
                End If

                Dim sourceEncabezadoFileName As String = FileInfo.FileEncabezado
                Dim destinationEncabezadoFileName As String = dirToPut & "\" & FileInfo.FileName & ".txt"
                Dim destinationDetalleFileName As String
                Dim destinationEncabezadoFileNameBackup As String = dirToPut & "\" & FileInfo.FileName & ".txt.bak"

                'Archivo Encabezado
                If IO.File.Exists(sourceEncabezadoFileName) Then
                    ' A free destination takes a plain move; an existing one is replaced unless it
                    ' is the source path itself, as when the file is already in Errores.
                    If Not IO.File.Exists(destinationEncabezadoFileName) Then
                        IO.File.Move(sourceEncabezadoFileName, destinationEncabezadoFileName)
                    Else
                        If sourceEncabezadoFileName.Trim() <> destinationEncabezadoFileName.Trim() Then
                            ' The old Errores copy is kept as .another_bak, and True tells Replace
                            ' to ignore metadata merge errors.
                            IO.File.Replace(sourceEncabezadoFileName, destinationEncabezadoFileName, destinationEncabezadoFileName & ".another_bak", True)
                        End If
                    End If
                End If

                'Archivo Detalle
                sourceEncabezadoFileName = FileInfo.FileDetalle
                ' The detail file is renamed to .det here whatever its original extension was,
                ' such as the .log name that _SeekAndDestroy registers.
                destinationDetalleFileName = dirToPut & "\" & FileInfo.FileName & ".det"
                destinationEncabezadoFileNameBackup = dirToPut & "\" & FileInfo.FileName & ".det.bak"

                If IO.File.Exists(sourceEncabezadoFileName) Then
                    If Not IO.File.Exists(destinationDetalleFileName) Then
                        IO.File.Move(sourceEncabezadoFileName, destinationDetalleFileName)
                    Else
                        If sourceEncabezadoFileName.Trim() <> destinationDetalleFileName.Trim() Then
                            ' The replaced detail copy is kept as .det.bak.
                            IO.File.Replace(sourceEncabezadoFileName, destinationDetalleFileName, destinationEncabezadoFileNameBackup)
                        End If
                    End If
                End If

                ' Paths are updated even when a source file did not exist, so after a completed
                ' call the record points into Errores.
                FileInfo.FileEncabezado = destinationEncabezadoFileName
                FileInfo.FileDetalle = destinationDetalleFileName
            Catch ex As Exception
                ex = New CoreException("Error al mover el archivo " & FileInfo.FileName & ": " & ex.Message, "CoreException_MoverArchivosImportacion_AError")
            End Try
        End Sub

        ''' <summary>
        ''' Archives the processed pair under InputDirectory, then a yyyyMM folder, then a
        ''' FolioSerie folder, as FileName.txt and FileName.det. It uses the same move-or-replace
        ''' rule and backups as the error relocation. Errors are wrapped and not rethrown, so
        ''' ProcessFacturas still marks the record processed; the paths change only when both steps
        ''' complete.
        ''' </summary>
        Sub RelocateSourceFilesTo(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateSourceFilesTo
            Dim sourceEncabezadoFileName As String
            Dim destinationEncabezadoFileName As String
            Dim dirToPut As String

            Try
                Dim DirToCheck As String = gSystemConfig.InputDirectory
                ' Year and month come from FileInfo.Fecha, the processing time; FolioSerie A in
                ' the third month gives a folder named with the four-digit year followed by 03,
                ' with A inside it.
                dirToPut = DirToCheck & "\" & Format(Year(FileInfo.Fecha), "0000") & Format(Month(FileInfo.Fecha), "00") & "\" & FileInfo.FolioSerie & "\"
                If Not Directory.Exists(dirToPut) Then
                    Directory.CreateDirectory(dirToPut)
                End If

                sourceEncabezadoFileName = FileInfo.FileEncabezado
                destinationEncabezadoFileName = dirToPut & FileInfo.FileName & ".txt"

                Dim sourceEncabezadoFileNameBackup As String = dirToPut & FileInfo.FileName & ".txt.bak"

                If File.Exists(sourceEncabezadoFileName) Then
                    If Not IO.File.Exists(destinationEncabezadoFileName) Then
                        IO.File.Move(sourceEncabezadoFileName, destinationEncabezadoFileName)
                    Else
                        If sourceEncabezadoFileName.Trim() <> destinationEncabezadoFileName.Trim() Then
                            ' The earlier archived header copy is kept as .txt.bak.
                            IO.File.Replace(sourceEncabezadoFileName, destinationEncabezadoFileName, sourceEncabezadoFileNameBackup)
                        End If
                    End If
                End If

                sourceEncabezadoFileName = FileInfo.FileDetalle
                Dim destinationEncabezadoFileNameDet As String = dirToPut & FileInfo.FileName & ".det"
                sourceEncabezadoFileNameBackup = dirToPut & FileInfo.FileName & ".det.bak"
                If File.Exists(sourceEncabezadoFileName) Then
                    If Not IO.File.Exists(destinationEncabezadoFileNameDet) Then
                        IO.File.Move(sourceEncabezadoFileName, destinationEncabezadoFileNameDet)
                    Else
                        If sourceEncabezadoFileName.Trim() <> destinationEncabezadoFileNameDet.Trim() Then
                            IO.File.Replace(sourceEncabezadoFileName, destinationEncabezadoFileNameDet, sourceEncabezadoFileNameBackup)
                        End If
                    End If
                End If

                FileInfo.FileEncabezado = destinationEncabezadoFileName
                FileInfo.FileDetalle = destinationEncabezadoFileNameDet
            Catch ex As Exception
                ex = New CoreException("Error al mover el archivo " & FileInfo.FileName & ": " & ex.Message, "CoreException_MoverArchivosImportacion_AError")
            End Try
        End Sub

        ''' <summary>
        ''' Has an empty body, so calling it leaves FileInfo unchanged.
        ''' </summary>
        Sub GetInfoCCEFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoCCEFromFile

        End Sub

        ''' <summary>
        ''' Reads every line into a 31-slot buffer, so a file with more than 31 lines throws
        ''' IndexOutOfRangeException. The result has one element more than the number of lines read,
        ''' and the last element is Nothing: a 12-line file returns Length 13. The reader is not
        ''' closed here; callers close it.
        ''' </summary>
        Private Function GetLinesFile(ByVal str As StreamReader) As String()
            Dim i As Integer = 0
            Dim cad As String = String.Empty
            Dim dats(30) As String

            If str IsNot Nothing Then
                cad = str.ReadLine()
                While Not cad Is Nothing
                    dats(i) = cad
                    cad = str.ReadLine()
                    i += 1
                End While
            End If

            ' newDats(i) declares upper bound i, so it has i + 1 elements, and only indexes 0 to i
            ' - 1 are filled.
            Dim newDats(i) As String
            For j As Integer = 0 To i - 1
                newDats(j) = dats(j)
            Next

            Return newDats
        End Function

        ''' <summary>
        ''' Obtiene la serie y el folio del comprobante
        ''' </summary>
        ''' <param name="FileInfo"></param>
        ''' <remarks></remarks>
        Private Sub AsignarSerieYFolio(ByVal FileInfo As CLS_FileInfo)
            ' Looks up the serie for the customer, document type and current folio. With no folio
            ' yet (0) it takes the serie's next folio and saves the record through de. It advances
            ' the serie's counter only when that update changed a row, so the folio is stored on
            ' the file record before the counter moves. A non-zero folio, from an earlier attempt
            ' or a credit note's own number, is kept.
            Try
                Dim bo_ctl As New CLS_SerieBAL()
                Dim _info As CLS_SerieInfo = bo_ctl.GetSerieByCodeClient(FileInfo.Receptor.ClaveCliente, FileInfo.TypeOperacion, FileInfo.FolioNumber)

                If FileInfo.FolioNumber = 0 Then
                    If Not _info Is Nothing Then
                        FileInfo.FolioSerie = _info.Serie
                        FileInfo.FolioNumber = _info.NextFolio
                        FileInfo.Serie = _info
                        ' Depends on Me.de having been created by ProcessFacturas.
                        If Me.de.Update(FileInfo) > 0 Then
                            bo_ctl.SetNextFolio(_info)
                        End If
                    End If
                End If

                ' Serie and serie code are set whether or not a new folio was drawn, so a retried
                ' file keeps its stored folio.
                FileInfo.FolioSerie = _info.Serie
                FileInfo.FolioNumber = FileInfo.FolioNumber
                FileInfo.Serie = _info

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Copies the parsed file record into the operation that SaveOperacion and CFD creation
        ''' use, choosing the order number and tax totals by document type. Both branches add two
        ''' tax entries, rates 11 and 16 with TotalIva10 and TotalIva15, even when an amount is
        ''' zero. FileInfo.Serie must already be set by AsignarSerieYFolio, because BookId is read
        ''' from it.
        ''' </summary>
        Private Sub FillOperacion(ByVal FileInfo As CLS_FileInfo, ByVal OperacionInfo As CLS_OperacionInfo)

            OperacionInfo.FechaFactura = FileInfo.Fecha
            OperacionInfo.InvoiceDate = FileInfo.Fecha
            OperacionInfo.CondicionesPago = FileInfo.CondicionesPago
            OperacionInfo.DescuentoImporte = FileInfo.Descuento
            OperacionInfo.DescuentoPorciento = FileInfo.DescuentoPorciento
            OperacionInfo.DescuentoEspecialImporte = FileInfo.DescuentoEspecial
            OperacionInfo.FormaPago = FileInfo.FormaPago

            OperacionInfo.MetodoPago = FileInfo.MetodoPago
            OperacionInfo.MotivoDescuento = FileInfo.MotivoDescuento
            OperacionInfo.NumeroControl = FileInfo.NumeroControl
            ' Invoices use the control number kept in Observaciones1 (columns 7-12 of the header);
            ' credit notes use the request number from columns 258-263.
            OperacionInfo.NumeroOrden = IIf(FileInfo.TypeOperacion = TypeCFD.Ingreso, FileInfo.Observaciones1, FileInfo.NumeroSolicitud)
            OperacionInfo.NumeroRemision = FileInfo.NumeroRemision
            OperacionInfo.Ruta = FileInfo.Ruta
            OperacionInfo.Moneda = FileInfo.Moneda
            OperacionInfo.Paridad = FileInfo.Paridad
            OperacionInfo.AgenteClave = FileInfo.AgenteClave
            OperacionInfo.AgenteNombre = FileInfo.AgenteNombre
            OperacionInfo.Observaciones1 = FileInfo.Observaciones1
            OperacionInfo.Observaciones2 = FileInfo.Observaciones2
            OperacionInfo.Observaciones3 = FileInfo.Observaciones3
            OperacionInfo.Observaciones4 = FileInfo.Observaciones4
            OperacionInfo.Observaciones5 = FileInfo.Observaciones5
            OperacionInfo.Observaciones6 = FileInfo.Observaciones6
            OperacionInfo.Observaciones7 = FileInfo.Observaciones7
            OperacionInfo.Observaciones8 = FileInfo.Observaciones8
            OperacionInfo.Observaciones9 = FileInfo.Observaciones9
            OperacionInfo.Observaciones10 = FileInfo.Observaciones10
            OperacionInfo.ExtraNumerico1 = FileInfo.ExtraNumerico1
            OperacionInfo.ExtraNumerico2 = FileInfo.ExtraNumerico2
            OperacionInfo.ExtraNumerico3 = FileInfo.ExtraNumerico3
            OperacionInfo.ExtraNumerico4 = FileInfo.ExtraNumerico4
            OperacionInfo.ExtraNumerico5 = FileInfo.ExtraNumerico5
            OperacionInfo.ExtraNumerico6 = FileInfo.ExtraNumerico6
            OperacionInfo.ExtraNumerico7 = FileInfo.ExtraNumerico7
            OperacionInfo.ExtraNumerico8 = FileInfo.ExtraNumerico8
            OperacionInfo.ExtraNumerico9 = FileInfo.ExtraNumerico9
            OperacionInfo.ExtraNumerico10 = FileInfo.ExtraNumerico10
            OperacionInfo.NumCtaPago = FileInfo.NumCtaPago
            OperacionInfo.SumaOfertas = FileInfo.SumaOfertas
            OperacionInfo.SumaHoja = FileInfo.SumaHoja
            OperacionInfo.IsEspecial = FileInfo.IsEspecial
            OperacionInfo.ExpedidoEn = FileInfo.Sucursal
            OperacionInfo.Receptor = FileInfo.Receptor
            OperacionInfo.EntregarA.NombreComercial = FileInfo.EntregarNombre
            OperacionInfo.EntregarA.RazonSocial = FileInfo.EntregarRazonSocial
            OperacionInfo.EntregarA.DomicilioFical.Colonia = FileInfo.EntregarColonia
            OperacionInfo.EntregarA.DomicilioFical.Estado = FileInfo.EntregarEstado

            OperacionInfo.Impresiones = FileInfo.Impresiones
            OperacionInfo.Detalle = FileInfo.Detalle
            Dim bo As New CLS_TipoComprobanteBAL
            'Si se llegara a definir el tipo de factura que no fuera 3.2, aqui se capturaria el valor para ser cambiado
            Dim _info As CLS_TipoComprobanteInfo = bo.GetTipoComprobante(FileInfo.TypeOperacion)
            OperacionInfo.TipoComprobante = _info

            Dim impuestoToSave As CLS_ImpuestoInfo
            If FileInfo.TypeOperacion = TypeCFD.Ingreso Then

                OperacionInfo.Subtotal = FileInfo.Subtotal
                OperacionInfo.TotalImporte = FileInfo.Total   'Total

                OperacionInfo.TotalGravado0 = FileInfo.TotalGravable00
                OperacionInfo.TotalGravado10 = FileInfo.TotalGravable10  'TotalGrv10
                OperacionInfo.TotalGravado15 = FileInfo.TotalGravable15  'TotalGrv15

                OperacionInfo.TasaIva = FileInfo.IvaPorciento

                OperacionInfo.TotalIva10 = FileInfo.TotalIva10 'iva10
                OperacionInfo.TotalIva15 = FileInfo.TotalIva15 'iva15             

                OperacionInfo.TotalIva = FileInfo.TotalIva

                OperacionInfo.IepsImporte = FileInfo.IEPS
                OperacionInfo.DescuentoPorciento = FileInfo.DescuentoPorciento
                OperacionInfo.DescuentoImporte = FileInfo.Descuento
                OperacionInfo.DescuentoEspecialPorciento = FileInfo.DescuentoEspecialPorciento
                OperacionInfo.CastigoImporte = FileInfo.Castigo
                OperacionInfo.CastigoPorciento = FileInfo.CastigoPorciento
                OperacionInfo.FalsoManejoImporte = FileInfo.FalsoManejo
                OperacionInfo.FalsoManejoPorciento = FileInfo.FalsoManejoPorciento


                impuestoToSave = New CLS_ImpuestoInfo()
                impuestoToSave.Tasa = 11
                impuestoToSave.Importe = FileInfo.TotalIva10
                OperacionInfo.Impuestos.Add(impuestoToSave)

                impuestoToSave = New CLS_ImpuestoInfo()
                impuestoToSave.Tasa = 16
                impuestoToSave.Importe = FileInfo.TotalIva15
                OperacionInfo.Impuestos.Add(impuestoToSave)

                ' When items carry different positive IEPS rates the last one wins: rates 8 then 6
                ' leave 6.
                For Each _detalleToSearch As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                    If _detalleToSearch.IepsPorcentaje > 0 Then
                        OperacionInfo.IepsPorciento = _detalleToSearch.IepsPorcentaje
                    End If
                Next


            Else

                OperacionInfo.Subtotal = FileInfo.Subtotal
                OperacionInfo.TotalImporte = FileInfo.Total
                OperacionInfo.TotalGravado0 = FileInfo.TotalGravable00
                OperacionInfo.TotalGravado10 = FileInfo.TotalGravable10
                OperacionInfo.TotalGravado15 = FileInfo.TotalGravable15
                OperacionInfo.TotalIva10 = FileInfo.TotalIva10
                OperacionInfo.TotalIva15 = FileInfo.TotalIva15
                ' For credit notes the IVA total is the sum of the two buckets rather than the
                ' header's own total.
                OperacionInfo.TotalIva = FileInfo.TotalIva10 + FileInfo.TotalIva15
                OperacionInfo.DescuentoPorciento = FileInfo.DescuentoPorciento
                OperacionInfo.DescuentoImporte = FileInfo.Descuento
                OperacionInfo.DescuentoEspecialPorciento = FileInfo.DescuentoEspecialPorciento
                OperacionInfo.CastigoImporte = FileInfo.Castigo
                OperacionInfo.CastigoPorciento = FileInfo.CastigoPorciento
                OperacionInfo.FalsoManejoImporte = FileInfo.FalsoManejo
                OperacionInfo.FalsoManejoPorciento = FileInfo.FalsoManejoPorciento


                impuestoToSave = New CLS_ImpuestoInfo()
                impuestoToSave.Tasa = 11
                impuestoToSave.Importe = FileInfo.TotalIva10
                OperacionInfo.Impuestos.Add(impuestoToSave)

                impuestoToSave = New CLS_ImpuestoInfo()
                impuestoToSave.Tasa = 16
                impuestoToSave.Importe = FileInfo.TotalIva15
                OperacionInfo.Impuestos.Add(impuestoToSave)

            End If
            ' BookId, serie code and folio number all come from what AsignarSerieYFolio set.
            OperacionInfo.BookId = FileInfo.Serie.BookId
            OperacionInfo.FolioSerie = FileInfo.FolioSerie
            OperacionInfo.FolioNumber = FileInfo.FolioNumber
        End Sub

        ''' <summary>
        ''' Recomputes an operation's taxable bases, IVA, IEPS, discount and total from its items,
        ''' and adds tax entries labeled with the IVA and IEPS constants. Items are grouped by
        ''' IvaPorciento: 10, 11, 15 and 16 each get their own sum, while 0 and any other rate count
        ''' as untaxed.
        ''' </summary>
        Private Sub DeterminaDetalle(ByVal OperacionInfo As CLS_OperacionInfo)
            Dim impu10 As Decimal = 0
            Dim impu15 As Decimal = 0
            Dim gr10 As Decimal = 0
            Dim gr15 As Decimal = 0
            Dim gr6 As Decimal = 0
            Dim gr16 As Decimal = 0
            Dim IepsPorcentaje As Decimal = 0
            Dim ieps As Decimal = 0
            Dim impuestoToSave As CLS_ImpuestoInfo
            Dim OferDererminada As Decimal = Nothing

            For Each _detalle As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                Dim DPorciento As Double = _detalle.IvaPorciento
                If DPorciento = 0 Then
                    gr6 += _detalle.Importe
                Else
                    Select Case DPorciento
                        Case 10
                            gr10 += _detalle.Importe
                        Case 11
                            impu10 += _detalle.Importe
                        Case 15
                            gr15 += _detalle.Importe
                        Case 16
                            gr16 += _detalle.Importe
                        Case Else
                            gr6 += _detalle.Importe
                    End Select
                End If
                impu15 += _detalle.Importe


                ' Keeps the last positive IEPS rate seen, while IEPS amounts are summed over all
                ' items.
                IepsPorcentaje = IIf(_detalle.IepsPorcentaje > 0, _detalle.IepsPorcentaje, IepsPorcentaje)
                ieps += _detalle.IepsImporte

            Next

            Dim iva10, iva11, iva15, iva16 As Decimal
            With OperacionInfo
                ' Each bucket's IVA is its base times the rate, computed in Double and stored as
                ' Decimal: a 16% base of 250.00 gives 40.00.
                iva10 = Convert.ToDouble(gr10) * 0.1
                iva11 = Convert.ToDouble(impu10) * 0.11
                iva15 = Convert.ToDouble(gr15) * 0.15
                iva16 = Convert.ToDouble(gr16) * 0.16


                .TotalGravado0 = gr6
                ' The 10 and 11 bases share TotalGravado10, and the 15 and 16 bases share
                ' TotalGravado15.
                .TotalGravado10 = gr10 + impu10
                .TotalGravado15 = gr15 + gr16
                .IepsPorciento = IepsPorcentaje
                .IepsImporte = ieps


                ' IVA totals are rebuilt from the items only when there is no offer sum or the
                ' operation is a DESCUENTO ESPECIAL; otherwise the existing TotalIva10 and
                ' TotalIva15 are kept and SumaOfertas is added to the discount below.
                If .SumaOfertas = 0 Or .Observaciones4.Trim() = "DESCUENTO ESPECIAL" Then
                    .TotalIva10 = iva10 + iva11
                    .TotalIva15 = iva15 + iva16
                    OferDererminada = 0
                Else
                    OferDererminada = .SumaOfertas
                End If

                ' For any trimmed branch prefix other than RE720-2, one entry is added per
                ' non-zero IVA bucket plus one for IEPS; for that prefix all IVA is reported as a
                ' single 16% entry taken from TotalIva.
                If gSystemConfig.SucursalPrefix.Trim() <> "RE720-2" Then
                    If .TotalIva10 <> 0 Then

                        impuestoToSave = New CLS_ImpuestoInfo()
                        impuestoToSave.Impuesto = cImpuesto_IVA
                        impuestoToSave.Tasa = 11
                        impuestoToSave.Importe = .TotalIva10
                        .Impuestos.Add(impuestoToSave)

                    End If

                    If .TotalIva15 <> 0 Then
                        impuestoToSave = New CLS_ImpuestoInfo()
                        impuestoToSave.Impuesto = cImpuesto_IVA
                        impuestoToSave.Tasa = 16
                        impuestoToSave.Importe = .TotalIva15
                        .Impuestos.Add(impuestoToSave)
                    End If

                    If ieps > 0 Then
                        impuestoToSave = New CLS_ImpuestoInfo()
                        impuestoToSave.Impuesto = cImpuesto_IEPS
                        impuestoToSave.Tasa = .IepsPorciento
                        impuestoToSave.Importe = .IepsImporte
                        .Impuestos.Add(impuestoToSave)
                    End If
                Else
                    .TotalIva10 = 0
                    ' All IVA moves into the 16% bucket, so TotalIva keeps its value when it is
                    ' recomputed as the sum below.
                    .TotalIva15 = .TotalIva

                    impuestoToSave = New CLS_ImpuestoInfo()
                    impuestoToSave.Impuesto = cImpuesto_IVA
                    impuestoToSave.Tasa = 16
                    impuestoToSave.Importe = .TotalIva
                    .Impuestos.Add(impuestoToSave)
                End If


                .Subtotal = .TotalGravado0 + .TotalGravado10 + .TotalGravado15
                ' Every discount-like amount is added as an absolute value: discount 10, special
                ' discount -5 and offers 2 give 17.
                .DescuentoImporte = Math.Abs(.DescuentoImporte) + Math.Abs(.DescuentoEspecialImporte) + Math.Abs(OferDererminada) + Math.Abs(.FalsoManejoImporte) + Math.Abs(.CastigoImporte)

                ' The reported rate is 16 when the 15/16 side has IVA, else 11 when the 10/11 side
                ' has IVA, else 0.
                .TasaIva = IIf(.TotalIva15 <> 0, 16, IIf(.TotalIva10 <> 0, 11, 0))
                .TotalIva = .TotalIva10 + .TotalIva15
                ' Example: subtotal 100.00, discount 17.00, IVA 13.28 and no IEPS give 96.28.
                .TotalImporte = .Subtotal - Math.Abs(.DescuentoImporte) + .TotalIva + .IepsImporte
                .SumaOfertas = .SumaOfertas
            End With
        End Sub

        ''' <summary>
        ''' Searches addendas by the receptor's RFC only and returns the first one FindBy lists, or
        ''' Nothing when the list is Nothing or empty; ProcessFacturas passes the result to CFD
        ''' creation.
        ''' </summary>
        Protected Function GetAddendaToOperacion(OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
            Dim info As New CLS_AddendaInfo()
            info.Rfc = OperacionInfo.Receptor.Rfc

            Dim bol As New CLS_AddendaBAL()
            Dim list As List(Of CLS_AddendaInfo)
            list = bol.FindBy(info)
            If Not list Is Nothing Then
                If list.Count >= 1 Then
                    Return list(0)
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Fills header tax totals from the items wherever the header left them at zero, and sets
        ''' IvaPorciento from the rates present. Only items at 16, 11 or 0 percent feed the grouped
        ''' sums, while every item's IVA feeds totalIvaDetalle.
        ''' </summary>
        Private Sub ForceIVA16PorcientoOnDifference(ByRef FileInfo As CLS_FileInfo)
            'PATCH: ASIGNAR IVA Y BASES PARA LA CADENA ORIGINAL
            Dim _FileInfoDetail As CLS_OperacionDetalleInfo
            Dim total As Decimal = 0
            Dim totalIva As Decimal = 0
            Dim totalIvaDetalle As Decimal = 0
            Dim totalIva10 As Decimal = 0
            Dim totalGravable0 As Decimal = 0
            Dim totalGravable10 As Decimal = 0
            Dim makeIva16 As Boolean = False
            Dim makeIva11 As Boolean = False
            For Each _FileInfoDetail In FileInfo.Detalle
                ' 16% items add to totalIva and to the 16% base kept in total.
                If _FileInfoDetail.IvaPorciento = 16 Then
                    makeIva16 = True
                    totalIva += _FileInfoDetail.IvaImporte
                    total += _FileInfoDetail.Importe
                End If
                ' 11% items also add their IVA to totalIva, and their base goes to
                ' totalGravable10.
                If _FileInfoDetail.IvaPorciento = 11 Then
                    makeIva11 = True

                    totalIva += _FileInfoDetail.IvaImporte
                    totalGravable10 += _FileInfoDetail.Importe
                End If
                If _FileInfoDetail.IvaPorciento = 0 Then
                    totalIva += _FileInfoDetail.IvaImporte
                    totalGravable0 += _FileInfoDetail.Importe
                End If
                totalIvaDetalle += _FileInfoDetail.IvaImporte
            Next

            ' A header total is replaced only when it is zero, so values read from the file take
            ' precedence over the item sums.
            If IsDBNull(FileInfo.TotalIva) Or FileInfo.TotalIva = 0 Then
                FileInfo.TotalIva = totalIvaDetalle
            End If
            If IsDBNull(FileInfo.TotalIva10) Or FileInfo.TotalIva10 = 0 Then
                FileInfo.TotalIva10 = totalIva10
            End If
            If IsDBNull(FileInfo.TotalIva15) Or FileInfo.TotalIva15 = 0 Then
                FileInfo.TotalIva15 = totalIva
            End If
            If IsDBNull(FileInfo.TotalGravable00) Or FileInfo.TotalGravable00 = 0 Then
                FileInfo.TotalGravable00 = totalGravable0
            End If
            If IsDBNull(FileInfo.TotalGravable10) Or FileInfo.TotalGravable10 = 0 Then
                FileInfo.TotalGravable10 = totalGravable10
            End If
            If IsDBNull(FileInfo.TotalGravable15) Or FileInfo.TotalGravable15 = 0 Then
                FileInfo.TotalGravable15 = total
            End If

            ' Rate priority: any 16% item gives 16, else any 11% item gives 11, else 0.
            If makeIva16 Then
                FileInfo.IvaPorciento = 16
            Else
                If makeIva11 Then
                    FileInfo.IvaPorciento = 11
                Else
                    FileInfo.IvaPorciento = 0
                End If
            End If
        End Sub

    End Class

End Namespace
