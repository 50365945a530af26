' Imports comma-separated text layouts from the configured input directory and turns them into
' operations that are inserted one at a time. Each header file, whose name holds "_1", is paired
' by name with a detail file ("_2") and an optional customs file ("_3"). Every header line becomes
' one operation, detail lines join it by folio, and customs rows are then attached to its detail
' lines. A file's operations are inserted only after all its header lines have been built, and
' then the files are moved into a subfolder named after the current minute. A failure inside one
' file is reported and the loop moves on to the next file, while a missing configuration ends the
' whole run.
Imports System.IO
Imports System.Collections.Generic

Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.FacturaK.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.FacturaK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.FacturaK.LogicLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA

Namespace DataLayer.Interfaces
Partial Public Class CLS_TordeLixDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>Importa las operaciones en layout</summary>
    Public Sub ImportDocuments()

        ' There are two levels of handling. The outer block catches configuration and
        ' directory-listing errors and rethrows them with a wrapped message. The inner block, one
        ' per file, keeps one bad file from stopping the others.
        Try
            ' gSystemConfig is shared state that must be loaded before this method is called;
            ' without it the run stops in the outer handler before any file is touched.
            If gSystemConfig Is Nothing Then
                Throw New System.Exception("No se ha cargado la configuración del sistema, Contacte al administrador.")
            Else
                ' This is checked first because Directory.GetFiles below needs a usable path, so
                ' an empty or null setting is rejected with a readable message instead of a
                ' framework argument error.
                If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Throw New System.Exception("No se ha definido el directorio de importación de pedidos para el sistema, Contacte al administrador.")
                End If
            End If

            Dim oConfigInfo As New CLS_ConfiguracionInfo
            Dim oConfigBAL As New CLS_ConfiguracionBAL

            ' This is assigned only once a file has been parsed and inserted. A file that fails
            ' before that step therefore hands the error handler the folder computed for an
            ' earlier file, or an empty string when no file has reached it yet.
            Dim sDirectorioDestino As String = String.Empty

            Dim FilePath As String = ""
            Dim FilePathDetalle As String = ""
            Dim FilePathPedimentos As String = ""

            Dim filesEncabezadoSplited() As String
            Dim filesPedimentosSplited() As String

            Dim FileInfoEnc As FileInfo
            ' Declared outside the file loop. It is reset for each customs row, and -1 means no
            ' detail line matched.
            Dim indice As Decimal

            'Leer archivos txt del directorio 
            Dim archivosTxt As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.TXT")
            ' GetFiles lists only the top directory, so the dated subfolders that processed files
            ' are moved into are not read again.
            If archivosTxt IsNot Nothing AndAlso archivosTxt.Length > 0 Then
                For Each filePed As String In archivosTxt

                    FilePath = filePed
                    ' FileInfoEnc is set before the inner Try because the Catch block reads its
                    ' Name.
                    FileInfoEnc = (New FileInfo(FilePath))

                    Try

                        Dim operationImportedInfo As CLS_InterfaseGenericOperationInfo

                        ' GetFiles with a three-letter extension pattern also returns longer
                        ' extensions that start with TXT. This exact, case-insensitive check drops
                        ' them, and only header files, whose names contain "_1", are read here.
                        If String.Compare(FileInfoEnc.Extension, ".TXT", True) = 0 AndAlso FileInfoEnc.Name.Contains("_1") Then

                            FilePath = FileInfoEnc.FullName
                            ' Replace swaps every "_1" in the full path, case-sensitively.
                            ' FAC_1.TXT pairs with FAC_2.TXT and FAC_3.TXT, but LOTE_10_1.TXT maps
                            ' to LOTE_20_2.TXT, and a "_1" in a folder name is changed as well.
                            FilePathDetalle = Replace(FileInfoEnc.FullName, "_1", "_2")
                            FilePathPedimentos = Replace(FileInfoEnc.FullName, "_1", "_3")

                            If System.IO.File.Exists(FilePath) Then

                                ' Without a detail file no header line is parsed or inserted, yet
                                ' the block that moves the files further down still runs.
                                If System.IO.File.Exists(FilePathDetalle) Then
                                    ' Both files are read whole into memory as UTF-8 before
                                    ' parsing, and the detail lines are rescanned in full for each
                                    ' header line.
                                    filesEncabezadoSplited = File.ReadAllLines(FilePath, System.Text.Encoding.UTF8)
                                    Dim FilePathDetalleContent As String() = File.ReadAllLines(FilePathDetalle, System.Text.Encoding.UTF8)

                                    If System.IO.File.Exists(FilePathPedimentos) Then
                                        Dim FilePathPedimentosContent As String() = File.ReadAllLines(FilePathDetalle, System.Text.Encoding.UTF8)
                                    End If

                                    If filesEncabezadoSplited IsNot Nothing And filesEncabezadoSplited.Length > 0 Then
                                        Dim operacionesArchivo As New List(Of CLS_InterfaseGenericOperationInfo)
                                        ' Each header line yields exactly one operation, collected
                                        ' in operacionesArchivo. An exception on any line abandons
                                        ' the whole list, so nothing from this file reaches
                                        ' Insert.
                                        For Each fileLine As String In filesEncabezadoSplited

                                            ' This is a plain comma split with no quote handling.
                                            ' A quoted field that contains a comma shifts every
                                            ' later column, and GetCellValue only strips the quote
                                            ' characters afterwards.
                                            Dim qry As String() = fileLine.Split(",")

                                            'Llenado de los objetos 
                                            operationImportedInfo = New CLS_InterfaseGenericOperationInfo
                                            ' The issuer RFC is looked up again for every header
                                            ' line, each time through a new company business
                                            ' object.
                                            operationImportedInfo.RfcEmisor = GetRFCEmpresa()
                                            operationImportedInfo.Version = "3.3"

                                            ' The sign of column 4 chooses the kind of document:
                                            ' -150.00 gives "Descuento" with serie "NC", and
                                            ' 150.00 gives "Ingreso" with "FT". The Descuento
                                            ' branch then multiplies header and detail amounts by
                                            ' -1. CDbl throws on a non-numeric cell, which fails
                                            ' the file.
                                            operationImportedInfo.TipoComprobante.Descripcion = IIf(CDbl(GetCellValue(qry, 4)) < 0, "Descuento", "Ingreso")
                                            ' This is a provisional folio, used only to match
                                            ' detail lines on their column 1; it is replaced right
                                            ' after the detail loop.
                                            operationImportedInfo.FolioNumber = CStr(GetDecimalValue(qry, 2))
                                            operationImportedInfo.FolioSerie = IIf(CDbl(GetCellValue(qry, 4)) < 0, "NC", "FT")

                                            operationImportedInfo.Sucursal.Id = 1

                                            operationImportedInfo.FormaPago = "01" '220124
                                            operationImportedInfo.CondicionesPago = String.Empty

                                            operationImportedInfo.MetodoPago = "PUE"
                                            operationImportedInfo.MotivoDescuento = String.Empty

                                            ' The text "NO IDENT" in column 33 falls back to MXN;
                                            ' any other text is taken as the currency code as it
                                            ' stands.
                                            operationImportedInfo.Moneda = IIf(GetCellValue(qry, 33) = "NO IDENT", "MXN", GetCellValue(qry, 33))
                                            ' A zero exchange rate in column 43 becomes 1, so the
                                            ' inversion below never divides by zero.
                                            operationImportedInfo.Paridad = IIf(GetDecimalValue(qry, 43) = 0, 1, GetDecimalValue(qry, 43))

                                            ' A USD rate below 1 is inverted, so 0.05 becomes 20.
                                            ' A rate of 1 or more, or any other currency, is kept
                                            ' as read.
                                            If operationImportedInfo.Moneda = "USD" AndAlso operationImportedInfo.Paridad < 1 Then
                                                operationImportedInfo.Paridad = 1 / operationImportedInfo.Paridad
                                            End If

                                            ' This holds the same value as the provisional folio
                                            ' but is never overwritten, so the customs rows are
                                            ' matched against it after FolioNumber has changed.
                                            operationImportedInfo.NumeroControl = CStr(GetDecimalValue(qry, 2))
                                            operationImportedInfo.NumeroOrden = GetCellValue(qry, 2)
                                            operationImportedInfo.NumeroRemision = GetCellValue(qry, 1)

                                            'Agregar datos en Nodos Globales
                                            operationImportedInfo.TipoRelacionCFDIRelacionado = String.Empty
                                            operationImportedInfo.UUIDCFDIRelacionado = String.Empty

                                            'Datos sujeto fiscal
                                            operationImportedInfo.Receptor.Rfc = GetCellValue(qry, 21)
                                            ' Column 22 fills both the trade name and the legal
                                            ' name. The receiver data spans columns 21 to 32, and
                                            ' column 23 is not read.
                                            operationImportedInfo.Receptor.NombreComercial = GetCellValue(qry, 22)
                                            operationImportedInfo.Receptor.RazonSocial = GetCellValue(qry, 22)

                                            operationImportedInfo.Receptor.DomicilioFical.Calle = GetCellValue(qry, 24)
                                            operationImportedInfo.Receptor.DomicilioFical.noExterior = GetCellValue(qry, 25)
                                            operationImportedInfo.Receptor.DomicilioFical.noInterior = GetCellValue(qry, 26)
                                            operationImportedInfo.Receptor.DomicilioFical.Referencia = String.Empty
                                            operationImportedInfo.Receptor.DomicilioFical.Colonia = GetCellValue(qry, 27)
                                            operationImportedInfo.Receptor.DomicilioFical.Localidad = String.Empty
                                            operationImportedInfo.Receptor.DomicilioFical.Municipio = GetCellValue(qry, 28)
                                            operationImportedInfo.Receptor.DomicilioFical.Estado = GetCellValue(qry, 29)

                                            operationImportedInfo.Receptor.DomicilioFical.Pais = GetCellValue(qry, 30)
                                            operationImportedInfo.Receptor.DomicilioFical.CodigoPostal = GetCellValue(qry, 31)

                                            operationImportedInfo.Receptor.Email = GetCellValue(qry, 32)

                                            operationImportedInfo.EntregarA.NombreComercial = String.Empty
                                            operationImportedInfo.EntregarA.RazonSocial = String.Empty

                                            operationImportedInfo.EntregarA.DomicilioFical.Calle = String.Empty
                                            operationImportedInfo.EntregarA.DomicilioFical.Estado = String.Empty
                                            operationImportedInfo.EntregarA.DomicilioFical.Pais = String.Empty

                                            'Datos para facturar al extranjero OK
                                            operationImportedInfo.ResidenciaFiscal = String.Empty
                                            operationImportedInfo.NumRegIdTrib = String.Empty
                                            operationImportedInfo.UsoCFDI = "G01"

                                            'IMPORTES
                                            operationImportedInfo.Subtotal = IIf(operationImportedInfo.TipoComprobante.Descripcion = "Descuento", GetDecimalValue(qry, 4) * -1, GetDecimalValue(qry, 4))
                                            operationImportedInfo.DescuentoPorciento = 0
                                            operationImportedInfo.DescuentoImporte = 0
                                            operationImportedInfo.IepsPorciento = 0
                                            operationImportedInfo.IepsImporte = 0
                                            operationImportedInfo.ISHPorciento = 0
                                            operationImportedInfo.ISHImporte = 0
                                            operationImportedInfo.IvaRetenido = 0
                                            operationImportedInfo.IsrRetenido = 0
                                            ' Column 6 is scaled by 100, so a rate given as a
                                            ' fraction such as 0.16 is stored as 16. Detail column
                                            ' 15 is treated the same way.
                                            operationImportedInfo.TasaIva = GetDecimalValue(qry, 6) * 100
                                            ' Like the subtotal, the IVA from column 7 and the
                                            ' total from column 20 change sign only when the
                                            ' document is a Descuento.
                                            operationImportedInfo.TotalIva = IIf(operationImportedInfo.TipoComprobante.Descripcion = "Descuento", GetDecimalValue(qry, 7) * -1, GetDecimalValue(qry, 7))
                                            operationImportedInfo.TotalImporte = IIf(operationImportedInfo.TipoComprobante.Descripcion = "Descuento", GetDecimalValue(qry, 20) * -1, GetDecimalValue(qry, 20))

                                            operationImportedInfo.Observaciones1 = GetCellValue(qry, 3)
                                            operationImportedInfo.Observaciones2 = GetCellValue(qry, 41)
                                            operationImportedInfo.Observaciones3 = String.Empty
                                            operationImportedInfo.Observaciones4 = String.Empty
                                            operationImportedInfo.Observaciones5 = String.Empty
                                            operationImportedInfo.Observaciones6 = String.Empty
                                            operationImportedInfo.Observaciones7 = String.Empty
                                            operationImportedInfo.Observaciones8 = String.Empty
                                            operationImportedInfo.Observaciones9 = String.Empty
                                            operationImportedInfo.Observaciones10 = String.Empty

                                            operationImportedInfo.ExtraNumerico1 = 0
                                            operationImportedInfo.ExtraNumerico2 = 0
                                            operationImportedInfo.ExtraNumerico3 = 0
                                            operationImportedInfo.ExtraNumerico4 = 0
                                            operationImportedInfo.ExtraNumerico5 = 0
                                            operationImportedInfo.ExtraNumerico6 = 0
                                            operationImportedInfo.ExtraNumerico7 = 0
                                            operationImportedInfo.ExtraNumerico8 = 0
                                            operationImportedInfo.ExtraNumerico9 = 0
                                            operationImportedInfo.ExtraNumerico10 = 0

                                            operationImportedInfo.esEditable = False
                                            operationImportedInfo.NumCtaPago = String.Empty

                                            operationImportedInfo.SerieFolioFiscalOriginal = String.Empty
                                            operationImportedInfo.FolioFiscalOriginal = String.Empty
                                            operationImportedInfo.MontoFolioFiscalOriginal = 0
                                            operationImportedInfo.FechaFolioFiscalOriginal = CDate("12/30/1899")
                                            operationImportedInfo.MontoCFDisRelacionados = CStr(0)

                                            ' Only the header file's name is recorded on the
                                            ' operation, not the names of the detail or customs
                                            ' files.
                                            operationImportedInfo.FacturakFileNameTXT = FileInfoEnc.Name

                                            Dim qryDetalle2 As String()
                                            ' The whole detail file is scanned for each header
                                            ' line. A detail line joins every header line whose
                                            ' folio text equals its column 1, and detail lines
                                            ' whose folio appears in no header are ignored.
                                            For Each fileDetalleLine As String In FilePathDetalleContent
                                                qryDetalle2 = Strings.Split(fileDetalleLine, ",")

                                                ' Blank or whitespace-only detail lines are skipped
                                                ' before any column is read, so they never reach the
                                                ' column check in GetCellValue.
                                                If fileDetalleLine.Trim <> String.Empty Then
                                                    If qryDetalle2 IsNot Nothing Then

                                                        ' This is a text comparison: CStr of the header's
                                                        ' column 2 value must read exactly like the trimmed,
                                                        ' unquoted column 1 of the detail line.
                                                        If operationImportedInfo.FolioNumber = GetCellValue(qryDetalle2, 1) Then
                                                            Dim newOperationDetail As New CLS_OperacionDetalleInfo

                                                            newOperationDetail.ClaveProdServ = GetCellValue(qryDetalle2, 14)
                                                            ' Quantity, IVA and importe flip sign for a
                                                            ' Descuento, while the unit value from column 10 is
                                                            ' kept as read.
                                                            newOperationDetail.Cantidad = IIf(operationImportedInfo.TipoComprobante.Descripcion = "Descuento", GetDecimalValue(qryDetalle2, 4) * -1, GetDecimalValue(qryDetalle2, 4))
                                                            ' Column 5 fills both the unit key and the units
                                                            ' text.
                                                            newOperationDetail.ClaveUnidad = GetCellValue(qryDetalle2, 5)
                                                            newOperationDetail.Unidades = GetCellValue(qryDetalle2, 5)
                                                            newOperationDetail.Identificacion = GetCellValue(qryDetalle2, 6)
                                                            newOperationDetail.Codigo = GetCellValue(qryDetalle2, 7)

                                                            newOperationDetail.Descripcion = GetCellValue(qryDetalle2, 8)

                                                            newOperationDetail.ValorUnitario = GetDecimalValue(qryDetalle2, 10)
                                                            newOperationDetail.DescuentoPorciento = 0
                                                            newOperationDetail.DescuentoImporte = 0
                                                            newOperationDetail.IvaPorciento = GetDecimalValue(qryDetalle2, 15) * 100

                                                            newOperationDetail.IvaImporte = IIf(operationImportedInfo.TipoComprobante.Descripcion = "Descuento", GetDecimalValue(qryDetalle2, 16) * -1, GetDecimalValue(qryDetalle2, 16))

                                                            newOperationDetail.IepsPorcentaje = 0
                                                            newOperationDetail.IepsImporte = 0
                                                            newOperationDetail.Importe = IIf(operationImportedInfo.TipoComprobante.Descripcion = "Descuento", GetDecimalValue(qryDetalle2, 11) * -1, GetDecimalValue(qryDetalle2, 11))

                                                            newOperationDetail.IVARetPorcentaje = 0
                                                            newOperationDetail.IVARetImporte = 0
                                                            newOperationDetail.ISRRetPorcentaje = 0
                                                            newOperationDetail.ISRRetImporte = 0

                                                            newOperationDetail.Pedimento = String.Empty
                                                            newOperationDetail.FhaPedimento = String.Empty
                                                            newOperationDetail.AduanaPedimento = String.Empty

                                                            newOperationDetail.Observaciones = String.Empty
                                                            newOperationDetail.Observaciones2 = String.Empty
                                                            newOperationDetail.Observaciones3 = String.Empty
                                                            newOperationDetail.Observaciones4 = String.Empty
                                                            newOperationDetail.Observaciones5 = String.Empty
                                                            newOperationDetail.Observaciones6 = String.Empty
                                                            newOperationDetail.Observaciones7 = String.Empty
                                                            newOperationDetail.Observaciones8 = String.Empty
                                                            newOperationDetail.Observaciones9 = String.Empty
                                                            newOperationDetail.Observaciones10 = String.Empty

                                                            ' Column 3 is kept as the key that customs rows
                                                            ' match with their column 4. Column 12 is the value
                                                            ' that becomes the operation's folio after this
                                                            ' loop.
                                                            newOperationDetail.ExtraNumerico1 = GetDecimalValue(qryDetalle2, 3)
                                                            newOperationDetail.ExtraNumerico2 = GetDecimalValue(qryDetalle2, 12)
                                                            newOperationDetail.ExtraNumerico3 = 0
                                                            newOperationDetail.ExtraNumerico4 = 0
                                                            newOperationDetail.ExtraNumerico5 = 0
                                                            newOperationDetail.ExtraNumerico6 = 0
                                                            newOperationDetail.ExtraNumerico7 = 0
                                                            newOperationDetail.ExtraNumerico8 = 0
                                                            newOperationDetail.ExtraNumerico9 = 0
                                                            newOperationDetail.ExtraNumerico10 = 0

                                                            newOperationDetail.ExcluirDelCFD = False
                                                            newOperationDetail.ExcluirDeImpresion = False

                                                            ' Lines are added in detail-file order. That order
                                                            ' decides which line supplies the final folio and
                                                            ' which line a customs row attaches to when several
                                                            ' lines share a key.
                                                            operationImportedInfo.Detalle.Add(newOperationDetail)

                                                        End If
                                                    End If
                                                End If
                                            Next

                                            ' This must run after the detail loop, because the
                                            ' loop matches lines on the original FolioNumber. The
                                            ' folio becomes column 12 of the first matched line.
                                            ' With no matched line, Item(0) throws, and no header
                                            ' line from this file is inserted.
                                            operationImportedInfo.FolioNumber = CStr(operationImportedInfo.Detalle.Item(0).ExtraNumerico2)


                                            ' The customs file is read again for each header line.
                                            ' When it is absent, every detail line keeps an empty
                                            ' Pedimento.
                                            If System.IO.File.Exists(FilePathPedimentos) Then
                                                filesPedimentosSplited = File.ReadAllLines(FilePathPedimentos, System.Text.Encoding.UTF8)

                                                Dim qryPedimento2 As String()
                                                For Each fileDetalleLine As String In filesPedimentosSplited
                                                    qryPedimento2 = Strings.Split(fileDetalleLine, ",")

                                                    ' A customs row belongs to this operation when its
                                                    ' column 2 equals NumeroControl. Among the
                                                    ' operation's detail lines, only the first whose
                                                    ' ExtraNumerico1 equals the row's column 4 receives
                                                    ' it.
                                                    If qryPedimento2 IsNot Nothing AndAlso qryPedimento2.Count > 0 AndAlso operationImportedInfo.NumeroControl = GetCellValue(qryPedimento2, 2) Then
                                                        Dim contador As Integer = 0
                                                        indice = -1
                                                        For Each newOperationDetail3 As CLS_OperacionDetalleInfo In operationImportedInfo.Detalle
                                                            If newOperationDetail3.ExtraNumerico1 = GetDecimalValue(qryPedimento2, 4) Then
                                                                indice = contador
                                                                Exit For
                                                            End If
                                                            contador = contador + 1
                                                        Next
                                                        ' A row whose key matches no detail line is skipped,
                                                        ' and the remaining customs rows are still examined.
                                                        If indice < 0 Then Continue For

                                                        Dim operationDetailObject As CLS_OperacionDetalleInfo =
                                                                operationImportedInfo.Detalle.Item(CInt(indice))
                                                        Dim existe As Boolean = False

                                                        ' This is the list of customs numbers already on the
                                                        ' line. An empty Pedimento splits into a single
                                                        ' empty entry, which never equals the formatted
                                                        ' number, because that number always holds dashes.
                                                        Dim listaPedimentosExistentes As Object = Strings.Split(operationDetailObject.Pedimento, ",")
                                                        Dim pedimentoAgregar As String =
                                                                Replace(GetCellValue(qryPedimento2, 6), """", String.Empty)
                                                        ' Values without a dash get dashes inserted at
                                                        ' positions 2, 6 and 12, counted on the growing
                                                        ' string, so 123456789012345 becomes
                                                        ' 12-345-67890-12345. A value shorter than ten
                                                        ' characters makes Insert throw and fails the file.
                                                        ' A value that already holds any dash is kept
                                                        ' unchanged.
                                                        If Not pedimentoAgregar.Contains("-") Then
                                                            pedimentoAgregar = pedimentoAgregar.Insert(2, "-")
                                                            pedimentoAgregar = pedimentoAgregar.Insert(6, "-")
                                                            pedimentoAgregar = pedimentoAgregar.Insert(12, "-")
                                                        End If

                                                        ' The new number is checked against every number
                                                        ' already stored on the line, so a customs number
                                                        ' repeated across rows is kept only once.
                                                        For Each pedimentoValidar As String In listaPedimentosExistentes
                                                            If pedimentoAgregar = pedimentoValidar Then
                                                                existe = True
                                                            End If
                                                        Next

                                                        ' A duplicate leaves the list unchanged, and a new
                                                        ' number is appended after a comma or stands alone
                                                        ' if the list was empty. Rows carrying A, then B,
                                                        ' then A give "A,B".
                                                        If existe Then
                                                            pedimentoAgregar = operationDetailObject.Pedimento
                                                        Else
                                                            If Not String.IsNullOrEmpty(operationDetailObject.Pedimento) Then
                                                                pedimentoAgregar =
                                                                        operationDetailObject.Pedimento & "," & pedimentoAgregar
                                                            End If
                                                        End If

                                                        ' Column 5 is appended to Observaciones for every
                                                        ' matching row, without the duplicate check used for
                                                        ' Pedimento. Two rows with the same customs number
                                                        ' therefore store the number once but add two
                                                        ' observation entries.
                                                        Dim observacionesPedimento As String =
                                                                operationDetailObject.Observaciones
                                                        If String.IsNullOrEmpty(observacionesPedimento) Then
                                                            observacionesPedimento = observacionesPedimento & GetCellValue(qryPedimento2, 5)
                                                        Else
                                                            observacionesPedimento =
                                                                    observacionesPedimento & "," & GetCellValue(qryPedimento2, 5)
                                                        End If

                                                        operationDetailObject.Observaciones = observacionesPedimento
                                                        operationDetailObject.Pedimento = pedimentoAgregar
                                                        operationDetailObject = Nothing

                                                    End If

                                                Next
                                            End If
                                            ' The operation is only queued here; nothing from the
                                            ' file reaches Insert until every header line has been
                                            ' built.
                                            operacionesArchivo.Add(operationImportedInfo)
                                        Next
                                        'Importar las operación.
                                        For Each operacionArchivo As CLS_InterfaseGenericOperationInfo In operacionesArchivo
                                            ' Insertion runs one operation at a time. If one
                                            ' Insert throws, the rest of the list is not inserted,
                                            ' the files are not moved to the processed folder, and
                                            ' control passes to the per-file handler.
                                            Insert(operacionArchivo)
                                        Next
                                    End If
                                End If
                            End If

                            ' The folder name has minute resolution, so all files processed within
                            ' the same minute land in one folder.
                            sDirectorioDestino = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM-dd-HH-mm"))
                            If Not System.IO.Directory.Exists(sDirectorioDestino) Then
                                System.IO.Directory.CreateDirectory(sDirectorioDestino)
                            End If

                            ' Destination names come from the header file's name with the same
                            ' "_1" replacement used to find the sources, applied here to the file
                            ' name only.
                            Dim FilePathProcessed As String = Path.Combine(sDirectorioDestino, FileInfoEnc.Name)
                            Dim FilePathProcessedDetalle As String = Path.Combine(sDirectorioDestino, Replace(FileInfoEnc.Name, "_1", "_2"))
                            Dim FilePathProcessedPedimentos As String = Path.Combine(sDirectorioDestino, Replace(FileInfoEnc.Name, "_1", "_3"))

                            ' File.Move without an overwrite option throws when the target exists,
                            ' so any earlier copy with the same name is deleted first.
                            If File.Exists(FilePathProcessed) Then
                                File.Delete(FilePathProcessed)
                            End If

                            If File.Exists(FilePathProcessedDetalle) Then
                                File.Delete(FilePathProcessedDetalle)
                            End If

                            If System.IO.File.Exists(FilePathProcessedPedimentos) Then
                                File.Delete(FilePathProcessedPedimentos)
                            End If

                            ' The header moves first. If the detail file does not exist, the next
                            ' Move throws FileNotFoundException after the header has already been
                            ' moved, and the per-file handler takes over.
                            File.Move(FilePath, FilePathProcessed)
                            File.Move(FilePathDetalle, FilePathProcessedDetalle)

                            ' The customs file is optional, so it is moved only when present.
                            If System.IO.File.Exists(FilePathPedimentos) Then
                                File.Move(FilePathPedimentos, FilePathProcessedPedimentos)
                            End If

                        End If
                    Catch ex As Exception
                        ' The message names the file and carries the underlying exception text.
                        ' After reporting, the loop continues with the next file.
                        Dim sErrorMsg As String = "Error al intentar procesar el archivo " & FileInfoEnc.Name & ":" & vbCrLf & ex.Message
                        Dim oException As New CoreException(ex.Message, sErrorMsg)

                        ' Only the header file's name is passed to these two calls. The second
                        ' call gets the short text without ex.Message, which instead reaches
                        ' SetNewMensaje as part of sErrorMsg.
                        CoreException.CoreException_MoverArchivosImportacion_AError(FileInfoEnc.Name, sDirectorioDestino)
                        CoreException.CoreException_EnviarCorreoError("Error al intentar procesar el archivo " & FileInfoEnc.Name, String.Empty)

                        Call SetNewMensaje(sErrorMsg)
                    End Try
                Next
            End If

        Catch ex As Exception

            ' This handler is reached by the configuration checks, by Directory.GetFiles failures
            ' such as a missing directory, or by an exception raised inside the per-file handler.
            ' The message is printed and rethrown as a new exception that does not keep the
            ' original as its inner exception.
            Dim sMensaje As String = String.Format("No fue posible ejecutar imortación de pedidos: {0}", ex.Message)

            Console.WriteLine(sMensaje)
            Throw New Exception(sMensaje)

        End Try

    End Sub

    ''' <summary>
    ''' Reads the company record through the system connection string and returns its Rfc. A missing
    ''' record or any exception yields an empty string, so the operation is built with an empty
    ''' issuer instead of failing the file.
    ''' </summary>
    Private Function GetRFCEmpresa() As String
        Dim rfc As String = String.Empty
        Try
            Dim companyBusiness As New CLS_CompaniaBAL
            companyBusiness.ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
            Dim companyInfo As CLS_CompaniaInfo = companyBusiness.GetCompaniaInfo()
            If companyInfo IsNot Nothing Then
                rfc = companyInfo.Rfc
            End If
            Return rfc
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Returns one cell of a split line, trimmed and stripped of every double-quote character. An
    ''' empty array or an index past the end raises an exception, which is written to the console
    ''' and rethrown with a wrapped message, failing the file being imported.
    ''' </summary>
    Private Function GetCellValue(ByVal fileLine As String(), ByVal cellIndex As Integer) As String
        Try
            ' A line split from empty text still holds one empty cell, so it passes this check,
            ' and only index 0 can be read from it.
            If fileLine IsNot Nothing AndAlso fileLine.Length > 0 Then
                If fileLine.Length > cellIndex Then
                    ' Trimming happens before the quotes are removed, so spaces inside quotes
                    ' survive. A cell written as a quote, a space, AB, a space and a quote yields
                    ' AB with both spaces kept, while spaces outside the quotes are dropped.
                    Return fileLine(cellIndex).ToString.Trim.Replace("""", String.Empty)
                Else
                    Throw New Exception("No existe una columna en el indice indicado.")
                End If
            Else
                Throw New Exception("No hay columnas en la línea obtenida del archivo informado.")
            End If
        Catch ex As Exception
            ' Every failure, including the two thrown just above, ends here and is rewrapped, so
            ' callers see the prefixed message around the specific reason.
            Dim sMensaje As String = String.Format("No fue posible obtener el valor de la columna especificada: {0}", ex.Message)
            Console.WriteLine(sMensaje)
            Throw New Exception(sMensaje)
        End Try
    End Function


End Class
End Namespace
