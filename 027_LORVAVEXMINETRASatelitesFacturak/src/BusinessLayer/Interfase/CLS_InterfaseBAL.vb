' Runs a polling loop that never ends on its own and turns pipe-delimited invoice files registered
' in the database into saved operations and electronic tax documents, then delivers and files
' them. ProcessFacturas fetches the pending rows. For each one, GetInfoFromFile loads the database
' record and parses the header and detail files into a CLS_FileInfo, SetSerie resolves the series,
' and SetOperacionFromFile copies everything onto an operation that is then saved. Editable files
' stop after printing a pre-invoice; the others get a document generated or fetched, sent by mail
' or printer, and their files moved into a dated folder. On failure the files are moved to an
' error folder, and each outcome is written back through the shared _Dao field.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.ENTIDADES

Namespace BusinessLayer.Interfase
Public Class CLS_InterfaseBAL
    Implements IFacturakFilesInterfase
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CORE_ERROR_ENTITY As String = "CORE_ERROR_ENTITY"
    ''' <summary>
    ''' Appended after a backslash to the input directory to form the folder that receives files
    ''' whose processing failed.
    ''' </summary>
    Private Const ERROR_FOLDER_NAME As String = "ERROR_FOLDER_NAME"
    ''' <summary>
    ''' Shared by ProcessFacturas, GetInfoFromFile and SetSerie. GetInfoFromFile replaces it with a
    ''' new instance on every call, and SetSerie uses whichever instance was set last, so SetSerie
    ''' must run after one of the other two.
    ''' </summary>
    Private _Dao As CLS_InterfaseDAO

    ''' <summary>
    ''' Never returns normally: it polls pending files forever. An exception escapes only when it is
    ''' raised outside the per-file handler, such as a failure while fetching the pending list.
    ''' </summary>
    Public Sub ProcessFacturas() Implements IFacturakFilesInterfase.ProcessFacturas

        Try

            ' Sets the es-ES culture for this thread, which applies to culture-sensitive
            ' conversions and formatting done later here and in called code. Val is not affected,
            ' since it always reads a period as the decimal point.
            Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-Es")
            Dim _OpeBal As New CLS_OperacionBAL
            Dim _ComBal As New CLS_ComprobanteBAL
            _Dao = New CLS_InterfaseDAO
            Dim FileInfo As CLS_FileInfo = Nothing
            ' Each pass queries the pending list again, so files registered between passes are
            ' picked up on the next pass.
            Do
                For Each dr As DataRow In _Dao.GetFilesToProcesses.Rows
                    Try
                        ' A fresh CLS_FileInfo per row keeps one file's state out of the next. The
                        ' variable is declared outside the loop so the Catch and the Update after
                        ' it can still reach it.
                        FileInfo = New CLS_FileInfo
                        Dim Operation As New CLS_OperacionInfo
                        Dim Comprobante As New CLS_ComprobanteInfo
                        ' A null FILENAME becomes an empty string, and GetInfoFromFile then looks
                        ' the record up by this name.
                        FileInfo.FileName = IIf(IsDBNull(dr("FILENAME")) = False, dr("FILENAME"), String.Empty)

                        SetNewMensaje(FileInfo, 0, False, "Procesando archivo: ")
                        SetNewMensaje(FileInfo, 888, True, "Obteniendo información de archivos... ")

                        ' Fills the ID, paths, flags and folio from the database and then parses
                        ' the header and detail files; its return value is not checked here.
                        GetInfoFromFile(FileInfo)
                        SetNewMensaje(FileInfo, 888, True, "Obtención de información: OK ")

                        ' Must come before the save, because SetOperacionFromFile reads
                        ' FileInfo.Serie for the book id and Save receives the resolved series.
                        SetSerie(FileInfo)

                        Dim _Serie As CLS_SerieInfo = FileInfo.Serie
                        Dim OperationId As Integer

                        SetNewMensaje(FileInfo, 1, False, "Guardando en base de datos... ")

                        'visualizar y guardar la prefactura
                        SetOperacionFromFile(FileInfo, Operation)
                        ' Save returns the new operation id. It is stored back on the operation
                        ' and is later used to look up a document that is already stamped.
                        OperationId = _OpeBal.Save(_Serie, Operation)
                        Operation.Id = OperationId
                        Operation.Serie = FileInfo.Serie

                        SetNewMensaje(FileInfo, 1, True, "Datos guardados... ")

                        ' An editable file is marked processed and saved right away, and a
                        ' pre-invoice is printed. Continue For then skips document generation and
                        ' the Update after the Try, so the Update here is the only one on this
                        ' path.
                        If FileInfo.EsEditable = True Then
                            FileInfo.IsError = False
                            FileInfo.IsProcessed = True
                            _Dao.Update(FileInfo)

                            SetNewMensaje(FileInfo, 1, True, "Operación editable, termino el proceso... ")
                            _OpeBal.PrintPrefactura(Operation)
                            SetNewMensaje(FileInfo, 888, False)
                            Continue For

                        Else
                            SetNewMensaje(FileInfo, 2, False, "Generando factura... ")

                            ' Any status other than Timbrado gets a new document built from the
                            ' operation. A Timbrado file instead reuses the document stored for
                            ' this series and operation id and passes it to CancelaComprobante
                            ' with False.
                            If FileInfo.Estatus <> ELECTRONIC_DOC_STATUS.Timbrado Then
                                Comprobante = _OpeBal.CreateCfdWithLorvavexLibrary2(Operation)
                            Else
                                Comprobante = _ComBal.GetComprobante(_Serie.Serie, OperationId)
                                _ComBal.CancelaComprobante(Comprobante, False)
                            End If

                            ' These ids and the folio are what the Update after the Try persists,
                            ' linking the file record to its operation and document.
                            FileInfo.OperationID = Operation.Id
                            FileInfo.ComprobanteID = Comprobante.Id
                            FileInfo.FolioNumber = Comprobante.FolioNumber
                            FileInfo.IsGenerated = True

                            SetNewMensaje(FileInfo, 2, True, "Generación de documento... ")
                            SetNewMensaje(FileInfo, 3, False, "Enviando documento... ")

                            ' The document type picks the delivery settings. Ingreso uses the
                            ' invoice mail, printer and auxiliary printer settings; Egreso uses
                            ' the credit-note ones with no auxiliary printer; any other type
                            ' forces both mail and print on and uses the invoice printer.
                            Select Case New CLS_TipoComprobanteBAL().GetTipoComprobante(Comprobante.OperationType).TipoCfd
                                Case TypeCFD.Ingreso
                                    _ComBal.SendByMail3(Comprobante, Operation, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, String.Empty, String.Empty)
                                Case TypeCFD.Egreso
                                    _ComBal.SendByMail3(Comprobante, Operation, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, String.Empty, String.Empty, String.Empty)
                                Case Else
                                    _ComBal.SendByMail3(Comprobante, Operation, True, True, gSystemConfig.PrinterNameFacturas, String.Empty, String.Empty, String.Empty)
                            End Select

                            SetNewMensaje(FileInfo, 3, True, "Documento Enviado... ")

                            ' The source files are moved only after sending succeeded, so a send
                            ' failure leaves them in place for the error relocation in the Catch.
                            RelocateSourceFilesTo(FileInfo)

                            FileInfo.IsProcessed = True
                            FileInfo.IsError = False

                            SetNewMensaje(FileInfo, 888, False)

                        End If
                    Catch ex As Exception
                        ' IsError may already be true from the value loaded from the database in
                        ' GetInfoFromFile; in that case the files are not moved again and the
                        ' original exception message is kept. Otherwise the message is wrapped in
                        ' a CoreException and the files go to the error folder.
                        If Not FileInfo.IsError Then
                            ex = New CoreException(ex.Message)
                            Me.RelocateErrorFilesTo(FileInfo)
                        End If
                        FileInfo.IsError = True
                        SetNewMensaje(FileInfo, 999, True, ex.Message)

                    End Try

                    ' Persists the row's outcome, success or failure. Any error while saving it is
                    ' swallowed, so one bad record does not stop the rest of the pass.
                    Try
                        _Dao.Update(FileInfo)
                    Catch

                    End Try

                Next

                ' Waits five seconds between passes over the pending list.
                Threading.Thread.Sleep(5000)
            Loop
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns 1 when a database record with this file's name exists and both files were parsed,
    ''' and 0 when no record is found. Nulls in the flag and id columns become 0, and FolioNumber
    ''' goes through Val, so a blank or non-numeric value yields 0.
    ''' </summary>
    Public Function GetInfoFromFile(ByVal FileInfo As CLS_FileInfo) As Integer Implements IFacturakFilesInterfase.GetInfoFromFile
        Try

            _Dao = New CLS_InterfaseDAO
            Dim dt As DataTable = _Dao.GetFileInfoByName(FileInfo)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then

                    ' Only the first matching row is used if several rows match the name.
                    FileInfo.ID = dt.Rows(0).Item("ID")
                    FileInfo.FileName = dt.Rows(0).Item("FileName").ToString
                    FileInfo.FileEncabezado = dt.Rows(0).Item("FileEncabezado").ToString
                    FileInfo.FileDetalle = dt.Rows(0).Item("FileDetalle").ToString
                    FileInfo.IsProcessed = IIf(IsDBNull(dt.Rows(0).Item("IsProcessed")) = False, dt.Rows(0).Item("IsProcessed"), 0)
                    FileInfo.OperationID = IIf(IsDBNull(dt.Rows(0).Item("OperationID")) = False, dt.Rows(0).Item("OperationID"), 0)
                    FileInfo.ComprobanteID = IIf(IsDBNull(dt.Rows(0).Item("ComprobanteID")) = False, dt.Rows(0).Item("ComprobanteID"), 0)
                    FileInfo.IsError = IIf(IsDBNull(dt.Rows(0).Item("IsError")) = False, dt.Rows(0).Item("IsError"), 0)
                    FileInfo.FolioSerie = dt.Rows(0).Item("FolioSerie").ToString
                    FileInfo.FolioNumber = Val(dt.Rows(0).Item("FolioNumber").ToString)

                    ' The header must be parsed before the details, because detail amounts are
                    ' converted using the Moneda and Paridad that the header sets.
                    GetInfoHeaderFromFile(FileInfo)
                    GetInfoDetailsFromFile(FileInfo)
                    Return 1
                End If

            End If
            Return 0

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole header file as one pipe-delimited record, so line breaks do not separate
    ''' records, and trimmed fields lose any line-break characters around them. Field positions are
    ''' fixed: 1 is the type key, 2-3 the folio, 4 the branch, 6-14 payment and reference data,
    ''' 15-33 receiver and delivery data, 34-41 amounts, 42 the status, 43-52 free fields, and 53 an
    ''' optional editable flag. Fields 0 and 5 are not read.
    ''' </summary>
    Public Sub GetInfoHeaderFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoHeaderFromFile
        Dim sr As System.IO.StreamReader = Nothing
        Try
            sr = New System.IO.StreamReader(FileInfo.FileEncabezado, System.Text.Encoding.Default)
            Dim creationDate As Date
            creationDate = System.IO.File.GetCreationTime(FileInfo.FileEncabezado)
            Dim str_CreationDate As String = Format(creationDate, "dd-MM-yyyy")
            Dim Headers() As String = GetCSVHeaders(sr)
            ' Files with fewer than 53 fields are rejected before any field is read.
            If Headers.Length < 53 Then Throw New Exception(String.Format("La cantidad de columnas del archivo [{0}] no coincide con [{1}].", Headers.Length, 53))
            Dim SucursalBal As New CLS_SucursalBAL
            Dim _ExpedidoEn As CLS_SurcursalInfo

            If Headers Is Nothing = False Then

                If Headers.Length > 0 Then

                    Dim ClaveTipoComprobante As String = Headers(1).Trim
                    ' Folio values from the database take priority. The file's folio number is
                    ' used only when the stored one is 0, and its series only when the stored one
                    ' is blank, with the branch prefix from configuration as the last fallback.
                    FileInfo.FolioNumber = IIf(FileInfo.FolioNumber = 0, Val(Headers(2)), FileInfo.FolioNumber)
                    FileInfo.FolioSerie = IIf(FileInfo.FolioSerie.Trim = String.Empty, Headers(3).Trim, FileInfo.FolioSerie)

                    FileInfo.FolioSerie = IIf(FileInfo.FolioSerie.Trim = String.Empty, gSystemConfig.SucursalPrefix, FileInfo.FolioSerie)

                    ' A blank branch key falls back to 1.
                    Dim ClaveSucursal As String = IIf(Headers(4).Trim = "" Or Headers(4).Trim = String.Empty, 1, Headers(4).Trim)
                    ' The document date is the processing time, not any date in the file;
                    ' RelocateSourceFilesTo later builds its folder from it.
                    FileInfo.Fecha = Date.Now
                    FileInfo.FormaPago = Headers(6).Trim
                    FileInfo.CondicionesPago = Headers(7).Trim
                    FileInfo.MetodoPago = Headers(8).Trim
                    FileInfo.MotivoDescuento = Headers(9).Trim
                    FileInfo.Moneda = Headers(10).Trim
                    FileInfo.Paridad = Convert.ToDecimal(Val(Headers(11).Trim))
                    ' A missing or zero exchange rate becomes 1, so the currency conversion below
                    ' leaves amounts unchanged.
                    FileInfo.Paridad = IIf(FileInfo.Paridad = 0, 1, FileInfo.Paridad)
                    FileInfo.NumeroControl = Headers(12).Trim
                    FileInfo.NumeroOrden = Headers(13).Trim
                    FileInfo.NumeroRemision = Headers(14).Trim

                    ' The branch address is then copied field by field into FileInfo.Sucursal.
                    _ExpedidoEn = SucursalBal.GetSucursal(ClaveSucursal)

                    FileInfo.Sucursal.Nombre = _ExpedidoEn.Nombre
                    FileInfo.Sucursal.Calle = _ExpedidoEn.Calle
                    FileInfo.Sucursal.CodigoPostal = _ExpedidoEn.CodigoPostal
                    FileInfo.Sucursal.Colonia = _ExpedidoEn.Colonia
                    FileInfo.Sucursal.Estado = _ExpedidoEn.Estado
                    FileInfo.Sucursal.Localidad = _ExpedidoEn.Localidad
                    FileInfo.Sucursal.Municipio = _ExpedidoEn.Municipio
                    FileInfo.Sucursal.NoExterior = _ExpedidoEn.NoExterior
                    FileInfo.Sucursal.NoInterior = _ExpedidoEn.NoInterior
                    FileInfo.Sucursal.Pais = _ExpedidoEn.Pais
                    FileInfo.Sucursal.Referencia = _ExpedidoEn.Referencia

                    'receptor
                    FileInfo.Receptor.ClaveCliente = Headers(15).Trim
                    FileInfo.Receptor.Rfc = Headers(16).Trim
                    FileInfo.Receptor.NombreComercial = Headers(17).Trim
                    FileInfo.Receptor.RazonSocial = Headers(18).Trim

                    'Receptor domicilio fiscal
                    FileInfo.Receptor.DomicilioFical.Calle = Headers(19).Trim
                    FileInfo.Receptor.DomicilioFical.noExterior = Headers(20).Trim
                    FileInfo.Receptor.DomicilioFical.noInterior = Headers(21).Trim
                    FileInfo.Receptor.DomicilioFical.Referencia = Headers(22).Trim
                    FileInfo.Receptor.DomicilioFical.Colonia = Headers(23).Trim
                    FileInfo.Receptor.DomicilioFical.Localidad = Headers(24).Trim
                    FileInfo.Receptor.DomicilioFical.Municipio = Headers(25).Trim
                    FileInfo.Receptor.DomicilioFical.Estado = Headers(26).Trim
                    FileInfo.Receptor.DomicilioFical.Pais = Headers(27).Trim
                    FileInfo.Receptor.DomicilioFical.CodigoPostal = Headers(28).Trim
                    FileInfo.Receptor.Email = Headers(29).Trim

                    'Entregar a
                    FileInfo.EntregarA.NombreComercial = Headers(30).Trim
                    FileInfo.EntregarA.RazonSocial = Headers(31).Trim

                    'Entregar a domcilio
                    FileInfo.EntregarA.DomicilioFical.Colonia = Headers(32).Trim
                    FileInfo.EntregarA.DomicilioFical.Estado = Headers(33).Trim

                    'cantidades y porcentajes
                    FileInfo.Subtotal = Convert.ToDecimal(Val(Headers(34)))
                    FileInfo.DescuentoPorciento = Convert.ToDouble(Convert.ToDecimal(Val(Headers(35))))
                    FileInfo.Descuento = Convert.ToDouble(Convert.ToDecimal(Val(Headers(36))))
                    FileInfo.IvaRetenido = Convert.ToDecimal(Val(Headers(37)))
                    FileInfo.IsrRetenido = Convert.ToDecimal(Val(Headers(38)))
                    FileInfo.IvaPorciento = Convert.ToDecimal(Val(Headers(39)))
                    FileInfo.TotalIva = Convert.ToDecimal(Val(Headers(40)))
                    FileInfo.Total = Convert.ToDecimal(Val(Headers(41)))

                    ' Any currency other than MXN or MXP, compared ignoring case, has its amounts
                    ' multiplied by the exchange rate. For example, Moneda "USD" with Paridad 17.5
                    ' turns a Subtotal of 100 into 1750. Percentages are left as read.
                    If (String.Compare(FileInfo.Moneda.Trim(), "MXN", True) <> 0) Then
                        If (String.Compare(FileInfo.Moneda.Trim(), "MXP", True) <> 0) Then
                            FileInfo.Subtotal = FileInfo.Subtotal * FileInfo.Paridad
                            FileInfo.Descuento = FileInfo.Descuento * Convert.ToDouble(FileInfo.Paridad)
                            FileInfo.IvaRetenido = FileInfo.IvaRetenido * FileInfo.Paridad
                            FileInfo.IsrRetenido = FileInfo.IsrRetenido * FileInfo.Paridad
                            FileInfo.TotalIva = FileInfo.TotalIva * FileInfo.Paridad
                            FileInfo.Total = FileInfo.Total * FileInfo.Paridad
                        End If
                    End If

                    ' ProcessFacturas compares this with ELECTRONIC_DOC_STATUS.Timbrado to choose
                    ' between creating and reusing the document.
                    FileInfo.Estatus = Headers(42).Trim
                    FileInfo.Observaciones1 = Headers(43).Trim
                    FileInfo.Observaciones2 = Headers(44).Trim
                    FileInfo.Observaciones3 = Headers(45).Trim
                    FileInfo.Observaciones4 = Headers(46).Trim
                    FileInfo.Observaciones5 = Headers(47).Trim

                    FileInfo.ExtraNumerico1 = Val(Headers(48))
                    FileInfo.ExtraNumerico2 = Val(Headers(49))
                    FileInfo.ExtraNumerico3 = Val(Headers(50))
                    FileInfo.ExtraNumerico4 = Val(Headers(51))
                    FileInfo.ExtraNumerico5 = Val(Headers(52))

                    'get tipo comprobante
                    Dim tipoComprobanteBal As New CLS_TipoComprobanteBAL
                    Dim tipoComprobante As CLS_TipoComprobanteInfo = tipoComprobanteBal.GetTipoComprobanteByClave(ClaveTipoComprobante)
                    FileInfo.TipoComprobante = tipoComprobante
                    ' Copy counts are set only for Ingreso and Egreso; any other type keeps
                    ' whatever Impresiones already held.
                    Select Case FileInfo.TipoComprobante.TipoCfd
                        Case TypeCFD.Ingreso
                            FileInfo.Impresiones = gSystemConfig.NumberOfCopiesFactura
                        Case TypeCFD.Egreso
                            FileInfo.Impresiones = gSystemConfig.NumberOfCopiesNotas
                    End Select

                    'columna editable
                    If Headers.Length > 53 AndAlso IsNumeric(Headers(53).ToString.Trim) AndAlso CInt(Headers(53).ToString.Trim) = 1 Then
                        FileInfo.EsEditable = True
                    End If

                End If

            End If
            sr.Close()

        Catch ex As Exception
            Throw ex
        Finally
            If Not sr Is Nothing Then sr.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Reads the detail file line by line, and each nonblank line whose first character matches
    ''' NumFilas.Encabezados becomes one detail item; other lines are ignored. A matching line with
    ''' 13 fields or fewer throws, which aborts the whole file. Fields 2-13 fill the quantity, unit,
    ''' ids, description, amounts and remarks; fields 0 and 1 are not read.
    ''' </summary>
    Public Sub GetInfoDetailsFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoDetailsFromFile
        Try
            Using srd As New System.IO.StreamReader(FileInfo.FileDetalle, System.Text.Encoding.Default)
            Dim line As String
            Dim Datos() As String


            ' Clearing first keeps a repeated parse from doubling the item list.
            FileInfo.Detalle.Clear()

            Do While Not srd.EndOfStream
                line = srd.ReadLine
                Datos = line.Split("|")
                If Not Datos Is Nothing Then
                    If line.Trim <> String.Empty AndAlso line.Substring(0, 1) = NumFilas.Encabezados Then
                        If Datos.Length > 13 Then
                            Dim detalle As New CLS_OperacionDetalleInfo

                            With detalle
                                .Cantidad = Val(Datos(2))

                                .Unidades = Datos(3).Trim
                                .Identificacion = Datos(4).Trim
                                .Codigo = Datos(5).Trim
                                .Descripcion = Datos(6).Trim
                                .ValorUnitario = Val(Datos(7))

                                .DescuentoPorciento = Val(Datos(8))
                                .DescuentoImporte = Val(Datos(9))

                                .IvaPorciento = Val(Datos(10))
                                .IvaImporte = Val(Datos(11))

                                .Importe = Val(Datos(12))
                                .Observaciones = Datos(13).Trim

                                ' Applies the same currency rule as the header, so item amounts
                                ' and header totals end up in one currency. DescuentoPorciento and
                                ' IvaPorciento are not scaled.
                                If (String.Compare(FileInfo.Moneda.Trim(), "MXN", True) <> 0) Then
                                    If (String.Compare(FileInfo.Moneda.Trim(), "MXP", True) <> 0) Then
                                        .ValorUnitario = .ValorUnitario * FileInfo.Paridad
                                        .DescuentoImporte = .DescuentoImporte * FileInfo.Paridad
                                        .IvaImporte = .IvaImporte * FileInfo.Paridad
                                        .Importe = .Importe * FileInfo.Paridad
                                    End If
                                End If

                            End With
                            FileInfo.Detalle.Add(detalle)

                        Else
                            Throw New Exception("El archivo no contiene los datos suficiente en el detalle de la operación")
                        End If
                    End If
                End If
            Loop


            srd.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reads the foreign-trade complement file as one pipe-delimited record. When the record starts
    ''' with NumFilas.Encabezados, it adds a single CLS_ComercioExteriorInfo to FileInfo.CCE. Fields
    ''' 1-28 fill the version, operation data, issuer, receiver and recipient with address, and the
    ''' goods start at field 31.
    ''' </summary>
    Public Sub GetInfoCCEFromFile(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.GetInfoCCEFromFile
        Try
            Using srd As New System.IO.StreamReader(FileInfo.FileCCE, System.Text.Encoding.Default)
            Dim line As String
            Dim Datos() As String

            FileInfo.CCE.Clear()

            line = srd.ReadToEnd
            Datos = line.Split("|")
            If Not Datos Is Nothing Then
                If line.Trim <> String.Empty AndAlso line.Substring(0, 1) = NumFilas.Encabezados Then
                    Dim comercioExterior As New CLS_ComercioExteriorInfo

                    With comercioExterior
                        .Version = Datos(1).Trim
                        .TipoOperacion = Datos(2).Trim
                        .ClaveDePedimento = Datos(3).Trim
                        ' CertificadoOrigen and Subdivision are set only when present, and a
                        ' non-integer value makes Convert.ToInt32 throw.
                        If Not String.IsNullOrEmpty(Datos(4).Trim) Then
                            .CertificadoOrigen = Convert.ToInt32(Datos(4).Trim)
                        End If
                        .NumCertificadoOrigen = Datos(5).Trim
                        .NumeroExportadorConfiable = Datos(6).Trim
                        .Incoterm = Datos(7).Trim
                        If Not String.IsNullOrEmpty(Datos(8).Trim) Then
                            .Subdivision = Convert.ToInt32(Datos(8).Trim)
                        End If
                        .Observaciones = Datos(9).Trim
                        ' A blank exchange rate or total becomes 0. Otherwise Convert.ToDecimal
                        ' parses with the current thread culture, which ProcessFacturas sets to
                        ' es-ES.
                        .TipoCambioUSD = If(Not String.IsNullOrEmpty(Datos(10).Trim), Convert.ToDecimal(Datos(10).Trim), 0D)
                        .TotalUSD = If(Not String.IsNullOrEmpty(Datos(11).Trim), Convert.ToDecimal(Datos(11).Trim), 0D)

                        'emisor
                        .Emisor = New CLS_Emisor
                        .Emisor.Curp = Datos(12).Trim

                        'receptor
                        .Receptor = New CLS_Receptor
                        .Receptor.Curp = Datos(13).Trim
                        .Receptor.NumRegIdTrib = Datos(14).Trim

                        'destinatario
                        .Destinatario = New CLS_Destinatario
                        .Destinatario.NumRegIdTrib = Datos(15).Trim
                        .Destinatario.Rfc = Datos(16).Trim
                        .Destinatario.Curp = Datos(17).Trim
                        .Destinatario.Nombre = Datos(18).Trim

                        'destinatario domicilio
                        .Destinatario.Domicilio = New CLS_Domicilio
                        .Destinatario.Domicilio.Calle = Datos(19).Trim
                        .Destinatario.Domicilio.NumeroExterior = Datos(20).Trim
                        .Destinatario.Domicilio.NumeroInterior = Datos(21).Trim
                        .Destinatario.Domicilio.Colonia = Datos(22).Trim
                        .Destinatario.Domicilio.Localidad = Datos(23).Trim
                        .Destinatario.Domicilio.Referencia = Datos(24).Trim
                        .Destinatario.Domicilio.Municipio = Datos(25).Trim
                        .Destinatario.Domicilio.Estado = Datos(26).Trim
                        .Destinatario.Domicilio.Pais = Datos(27).Trim
                        .Destinatario.Domicilio.CodigoPostal = Datos(28).Trim

                        'mercancias
                        .Mercancias = New List(Of CLS_Mercancia)
                        ' Goods come in blocks of 12 fields starting at index 31, and the first 10
                        ' fields of each block are read. A block is read only while at least
                        ' indice + 10 fields exist. For example, with 43 fields the block at 31
                        ' reads fields 31 to 40, indice moves to 43, and 43 is less than 53, so
                        ' the loop ends with one item. Fields 29 and 30 and the last two fields of
                        ' each block are never read.
                        Dim indice As Integer = 31
                        While Datos.Count >= indice + 10
                            Dim mercancia As New CLS_Mercancia
                            mercancia.NoIdentificacion = Datos(indice).Trim
                            mercancia.FraccionArancelaria = Datos(indice + 1).Trim
                            ' A blank customs quantity, unit value or dollar value becomes 0.
                            mercancia.CantidadAduana = IIf(Not String.IsNullOrEmpty(Datos(indice + 2).Trim), Datos(indice + 2).Trim, 0)
                            mercancia.UnidadAduana = Datos(indice + 3).Trim
                            mercancia.ValorUnitarioAduana = IIf(Not String.IsNullOrEmpty(Datos(indice + 4).Trim), Datos(indice + 4).Trim, 0)
                            mercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(Datos(indice + 5).Trim), Datos(indice + 5).Trim, 0)
                            mercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)

                            ' Each good gets exactly one specific description, taken from its own
                            ' block.
                            Dim descripcion As New CLS_DescripcionEspecifica
                            descripcion.Marca = Datos(indice + 6).Trim
                            descripcion.Modelo = Datos(indice + 7).Trim
                            descripcion.SubModelo = Datos(indice + 8).Trim
                            descripcion.NumeroSerie = Datos(indice + 9).Trim
                            mercancia.DescripcionesEspecificas.Add(descripcion)

                            .Mercancias.Add(mercancia)
                            indice = indice + 12
                        End While

                    End With
                    FileInfo.CCE.Add(comercioExterior)
                End If
            End If

            srd.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Moves the header, detail and foreign-trade files into the error folder under the input
    ''' directory. It then points FileInfo at the new paths, even for files that did not exist.
    ''' </summary>
    Public Sub RelocateErrorFilesTo(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateErrorFilesTo
        Try

            Dim _sourceFile As String
            Dim _inputFolder As String = gSystemConfig.InputDirectory
            Dim _destinationFile As String
            Dim _destinationDetailsFile As String
            Dim _destinationCCEFile As String
            Const reemplazoSuffix As String = "reemplazo"

            ' The error folder is created on demand.
            _inputFolder &= "\" & ERROR_FOLDER_NAME
            If Not System.IO.Directory.Exists(_inputFolder) Then
                System.IO.Directory.CreateDirectory(_inputFolder)
            End If

            _sourceFile = FileInfo.FileEncabezado
            _destinationFile = _inputFolder & FileInfo.FileName & ".csv"
            Dim _destinationBackupFile As String = _inputFolder & FileInfo.FileName & reemplazoSuffix & ".csv"

            ' When the destination already exists and is a different path, File.Replace puts the
            ' source in its place and keeps the previous destination under the name with the
            ' reemplazo suffix.
            If System.IO.File.Exists(_sourceFile) Then
                If Not System.IO.File.Exists(_destinationFile) Then
                    System.IO.File.Move(_sourceFile, _destinationFile)
                Else

                    ' To move a file or folder to a new location:
                    If _sourceFile.Trim <> _destinationFile.Trim Then
                        System.IO.File.Replace(_sourceFile, _destinationFile, _destinationBackupFile)
                    End If

                End If
            End If

            _sourceFile = FileInfo.FileDetalle
            _destinationDetailsFile = _inputFolder & FileInfo.FileName & "-Detalle.csv"
            _destinationBackupFile = _inputFolder & FileInfo.FileName & reemplazoSuffix & "-Detalle.csv"
            If System.IO.File.Exists(_sourceFile) Then
                If Not System.IO.File.Exists(_destinationDetailsFile) Then
                    System.IO.File.Move(_sourceFile, _destinationDetailsFile)
                Else

                    ' To move a file or folder to a new location:
                    If _sourceFile.Trim <> _destinationDetailsFile.Trim Then
                        System.IO.File.Replace(_sourceFile, _destinationDetailsFile, _destinationBackupFile)
                    End If

                End If
            End If

            _sourceFile = FileInfo.FileCCE
            _destinationCCEFile = _inputFolder & FileInfo.FileName & "-CCE.csv"
            _destinationBackupFile = _inputFolder & FileInfo.FileName & reemplazoSuffix & "-CCE.csv"
            If System.IO.File.Exists(_sourceFile) Then
                If Not System.IO.File.Exists(_destinationCCEFile) Then
                    System.IO.File.Move(_sourceFile, _destinationCCEFile)
                Else

                    ' To move a file or folder to a new location:
                    If _sourceFile.Trim <> _destinationCCEFile.Trim Then
                        System.IO.File.Replace(_sourceFile, _destinationCCEFile, _destinationBackupFile)
                    End If

                End If
            End If

            'modificar la informacón del archivo
            FileInfo.FileEncabezado = _destinationFile
            FileInfo.FileDetalle = _destinationDetailsFile
            FileInfo.FileCCE = _destinationCCEFile

        Catch ex As Exception

            ex = New CoreException("No se puede reubicar el archivo " & FileInfo.FileName & ": " & ex.Message, CORE_ERROR_ENTITY)

        End Try
    End Sub

    ''' <summary>
    ''' Files a processed document's source files into a subfolder of the input directory. The
    ''' subfolder is named by the four-digit year and two-digit month of FileInfo.Fecha, then the
    ''' folio series; for example, series A and a month of 3 give a path ending in the year followed
    ''' by 03, then \A\. It uses the same move-or-replace rule as the error relocation, but failures
    ''' here propagate to the caller.
    ''' </summary>
    Public Sub RelocateSourceFilesTo(ByVal FileInfo As CLS_FileInfo) Implements IFacturakFilesInterfase.RelocateSourceFilesTo
        Dim _sourceFile As String
        Dim _inputFolder As String = gSystemConfig.InputDirectory
        'se realiza modificacion para mandar archivos a una nueva estructura de carpetas anio/mes/sucursal en la carpeta de INPUT
        _inputFolder &= "\" & Format(Year(FileInfo.Fecha), "0000") & Format(Month(FileInfo.Fecha), "00") & "\" & FileInfo.FolioSerie & "\"
        Dim _destinationFile As String
        Dim _destinationDetailsFile As String
        Dim _destinationCCEFile As String
        Const reemplazoSuffix As String = "reemplazo"
        If Not System.IO.Directory.Exists(_inputFolder) Then
            System.IO.Directory.CreateDirectory(_inputFolder)
        End If

        _sourceFile = FileInfo.FileEncabezado
        _destinationFile = _inputFolder & FileInfo.FileName & ".csv"
        Dim _destinationBackupFile As String = _inputFolder & FileInfo.FileName & reemplazoSuffix & ".csv"

        If System.IO.File.Exists(_sourceFile) Then
            If Not System.IO.File.Exists(_destinationFile) Then
                System.IO.File.Move(_sourceFile, _destinationFile)
            Else

                ' To move a file or folder to a new location:
                If _sourceFile.Trim <> _destinationFile.Trim Then
                    ' Only the header replacement passes True to ignore metadata errors; the
                    ' detail and foreign-trade replacements use the default.
                    System.IO.File.Replace(_sourceFile, _destinationFile, _destinationBackupFile, True)
                End If

            End If
        End If

        _sourceFile = FileInfo.FileDetalle
        _destinationDetailsFile = _inputFolder & FileInfo.FileName & "-Detalle.csv"
        _destinationBackupFile = _inputFolder & FileInfo.FileName & reemplazoSuffix & "-Detalle.csv"
        If System.IO.File.Exists(_sourceFile) Then
            If Not System.IO.File.Exists(_destinationDetailsFile) Then
                System.IO.File.Move(_sourceFile, _destinationDetailsFile)
            Else

                If _sourceFile.Trim <> _destinationDetailsFile.Trim Then
                    System.IO.File.Replace(_sourceFile, _destinationDetailsFile, _destinationBackupFile)
                End If

            End If
        End If

        _sourceFile = FileInfo.FileCCE
        _destinationCCEFile = _inputFolder & FileInfo.FileName & "-CCE.csv"
        _destinationBackupFile = _inputFolder & FileInfo.FileName & reemplazoSuffix & "-CCE.csv"
        If System.IO.File.Exists(_sourceFile) Then
            If Not System.IO.File.Exists(_destinationCCEFile) Then
                System.IO.File.Move(_sourceFile, _destinationCCEFile)
            Else

                If _sourceFile.Trim <> _destinationCCEFile.Trim Then
                    System.IO.File.Replace(_sourceFile, _destinationCCEFile, _destinationBackupFile)
                End If

            End If
        End If
        'modificar la informacón del archivo
        FileInfo.FileEncabezado = _destinationFile
        FileInfo.FileDetalle = _destinationDetailsFile
        FileInfo.FileCCE = _destinationCCEFile

    End Sub

    ''' <summary>
    ''' Returns every pipe-separated field of the remaining stream content, or Nothing when no
    ''' reader is given. An empty file yields a single empty field, which the 53-field check in the
    ''' caller then rejects.
    ''' </summary>
    Private Function GetCSVHeaders(ByVal sr As System.IO.StreamReader) As String()
        If sr Is Nothing Then Return Nothing
        Dim Datos() As String = Nothing
        Dim rawdatos = sr.ReadToEnd
        If rawdatos IsNot Nothing Then Datos = rawdatos.Split("|")
        Return Datos
    End Function

    ''' <summary>
    ''' Looks up the series by the trimmed FolioSerie and stores both the series code and its record
    ''' on FileInfo; an unknown or inactive series throws. When FolioNumber is 0, the record is also
    ''' saved at once through _Dao, and the result of that save is not used.
    ''' </summary>
    Private Sub SetSerie(ByVal FileInfo As CLS_FileInfo)
        Try
            Dim _SerieBal As New CLS_SerieBAL
            Dim _Folio As CLS_SerieInfo

            _Folio = _SerieBal.GetSeriesBySerie(FileInfo.FolioSerie.Trim)
            If Not _Folio Is Nothing Then
                If FileInfo.FolioNumber = 0 Then
                    If Not _Folio Is Nothing Then
                        FileInfo.FolioSerie = _Folio.Serie
                        FileInfo.Serie = _Folio
                        If _Dao.Update(FileInfo) > 0 Then

                        End If
                    End If
                Else
                    FileInfo.FolioSerie = _Folio.Serie
                    FileInfo.Serie = _Folio
                End If
            Else
                Throw New Exception(String.Format("La serie {0} no existe o se encuentra inactiva", FileInfo.FolioSerie))
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies header data, totals, receiver, detail list and type from FileInfo onto the operation
    ''' before it is saved. It reads FileInfo.Serie, so SetSerie must run first.
    ''' </summary>
    Private Sub SetOperacionFromFile(ByVal FileInfo As CLS_FileInfo, ByVal Operacion As CLS_OperacionInfo)

        Operacion.FolioSerie = FileInfo.FolioSerie
        Operacion.FolioNumber = FileInfo.FolioNumber
        Operacion.InvoiceDate = FileInfo.Fecha
        Operacion.FechaFactura = FileInfo.Fecha
        Operacion.FormaPago = FileInfo.FormaPago
        Operacion.CondicionesPago = FileInfo.CondicionesPago
        Operacion.MetodoPago = FileInfo.MetodoPago
        Operacion.MotivoDescuento = FileInfo.MotivoDescuento
        Operacion.Moneda = FileInfo.Moneda
        Operacion.Paridad = FileInfo.Paridad

        Operacion.NumeroOrden = FileInfo.NumeroOrden
        Operacion.NumeroControl = FileInfo.NumeroControl
        Operacion.NumeroRemision = FileInfo.NumeroRemision

        Operacion.ExpedidoEn = FileInfo.Sucursal

        Operacion.Receptor = FileInfo.Receptor
        Operacion.EntregarA = FileInfo.EntregarA

        Operacion.Impresiones = FileInfo.Impresiones

        Operacion.Subtotal = FileInfo.Subtotal
        Operacion.DescuentoPorciento = FileInfo.DescuentoPorciento
        Operacion.DescuentoImporte = FileInfo.Descuento
        Operacion.IvaRetenido = FileInfo.IvaRetenido
        Operacion.IsrRetenido = FileInfo.IsrRetenido
        Operacion.TasaIva = FileInfo.IvaPorciento
        Operacion.TotalIva = FileInfo.TotalIva
        Operacion.TotalImporte = FileInfo.Total

        Operacion.Observaciones1 = FileInfo.Observaciones1
        Operacion.Observaciones2 = FileInfo.Observaciones2
        Operacion.Observaciones3 = FileInfo.Observaciones3
        Operacion.Observaciones4 = FileInfo.Observaciones4
        Operacion.Observaciones5 = FileInfo.Observaciones5

        Operacion.ExtraNumerico1 = FileInfo.ExtraNumerico1
        Operacion.ExtraNumerico2 = FileInfo.ExtraNumerico2
        Operacion.ExtraNumerico3 = FileInfo.ExtraNumerico3
        Operacion.ExtraNumerico4 = FileInfo.ExtraNumerico4
        Operacion.ExtraNumerico5 = FileInfo.ExtraNumerico5

        Operacion.Detalle = FileInfo.Detalle

        'validacion para establecer tasa Iva desde la interfase
        If Not String.IsNullOrEmpty(CONFIG.LicenseCode) AndAlso CInt(CONFIG.LicenseCode.Trim) = 161 Then
            GetTasaIvaFromDetalle(Operacion)
        End If

        Operacion.TipoComprobante = FileInfo.TipoComprobante

        ' set impuestos

        Dim impuesto As New CLS_ImpuestoInfo

        impuesto.Tasa = FileInfo.IvaPorciento
        impuesto.Importe = FileInfo.TotalIva
        Operacion.Impuestos.Add(impuesto)
        Operacion.BookId = FileInfo.Serie.BookId

        'Correo predeterminado
        If String.IsNullOrEmpty(Operacion.Receptor.Email) Then
            Operacion.Receptor.Email = gSystemConfig.DefaultMail
        Else
            Operacion.Receptor.Email = String.Format("{0};{1}", Operacion.Receptor.Email, gSystemConfig.DefaultMail)
        End If


    End Sub

    ''' <summary>
    ''' Picks the first detail line whose VAT rate is exactly 11 or 16 and uses it as the operation
    ''' rate. If no line matches, or there are no lines, the rate is 0. For example, rates 0, 16, 11
    ''' give 16.
    ''' </summary>
    Private Sub GetTasaIvaFromDetalle(ByVal Operacion As CLS_OperacionInfo)

        Try
            Dim TasaIva As Double
            Dim TasaIvaDetalle As Decimal

            For Each detalle In Operacion.Detalle

                TasaIvaDetalle = detalle.IvaPorciento

                Select Case TasaIvaDetalle

                    Case 11
                        TasaIva = 11
                        Exit For
                    Case 16
                        TasaIva = 16
                        Exit For
                    Case Else
                        TasaIva = 0

                End Select
            Next

            Operacion.TasaIva = TasaIva

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

End Class
End Namespace
