' Imports invoices and payments that arrive as pipe-delimited text files in the configured input
' directory, and turns each file into entity objects that the inherited Insert and InsertPago
' persist. ImportDocuments drives the run: it pairs each header file with its _DT detail file and
' an optional _DTCCE trade-complement file, parses them with one of two header layouts, moves the
' files into a monthly reception folder, and inserts the result. Payment files ending in _PMT.txt
' are parsed into payments, each carrying its related documents. In Facturak_To_Terra mode extra
' checks apply, and each failure writes a .chk result file through CreateFileCodTerra, with a code
' picked from the exception message or from VerificarCamposObligatorios /
' VerificarCamposObligatoriosPagos.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Errors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.PersistenceLayer

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]

Imports System.IO
Imports System.Text
Namespace DataLayer.Interfaces
''' <summary>
''' Data-access class for the text-file interface. The import and the payment existence check use
''' the ConnectionString inherited from CLS_GenericSQLInterfaseDAO, and so do GetNC and
''' GetCatalogoSeries. GetSeriesTerra reads through CONFIG.CONN_STRING_BOOK and GetRfcCompany
''' through CONFIG.SystemConnectionString, so those two ignore the instance's connection string.
''' </summary>
Public Class CLS_FilesGenericDAO

    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Leaves connection setup to the base default constructor. Methods here that query through the
    ''' inherited ConnectionString (GetNC, GetCatalogoSeries and the payment check inside
    ''' ImportDocuments) depend on whatever that constructor leaves in it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>The form its callers use: the reader on the given connection.</summary>
    Public Sub New(ByVal ConnString As String)
        MyBase.New(ConnString)
    End Sub

    ''' <summary>
    ''' ListRFcsInterface is read only in Facturak_To_Terra mode, where it confirms that the emitter
    ''' RFC of a VENTA header or a P payment line has a configuration entry. In that mode a Nothing
    ''' list makes FindAll throw NullReferenceException, which the per-file catch then reports. Each
    ''' file runs in its own Try, so one bad file is reported and moved aside while the loop goes
    ''' on. Only configuration checks, directory listing and exceptions raised inside a per-file
    ''' catch reach the outer catch, and that ends the whole run.
    ''' </summary>
    Public Sub ImportDocuments(Optional ListRFcsInterface As List(Of CLS_ConfiguracionInfo) = Nothing)

        Try

            ' Both configuration checks throw into the outer catch at the end of the method. That
            ' catch prefixes the message and rethrows, so a missing configuration or input
            ' directory stops the run before any file is opened or moved.
            If gSystemConfig Is Nothing Then Throw New Exception("No se ha asignado la configuración del sistema")

            If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then Throw New Exception("No se ha asignado el directorio de entrada")

            Dim ConfigInfo As New CLS_ConfiguracionInfo
            Dim ConfigBAL As New CLS_ConfiguracionBAL
            ' Loaded once per run. The New instance created just above is replaced by this result.
            ' InterfaseType from this object decides, for every VENTA header and every P payment
            ' line, whether the emitter RFC comes from the file (MultiEmpresa) or from the company
            ' record read by GetRfcCompany.
            ConfigInfo = ConfigBAL.LoadConfiguracionInterfase()

            ''Obtener listado de Archivos
            Dim FolderToInsert As String = String.Empty
            ' FolderToInsert and TemporalBillSerial are declared outside the file loop, so each
            ' keeps the value left by the previous file until this file reassigns it. The per-file
            ' catch passes both on when it reports a failure: the serie to CreateFileCodTerra and
            ' the folder to the error-move helper.
            Dim TemporalBillSerial As String = String.Empty
            ' The *.txt pattern also matches the _DT, _DTCCE and _PMT companion files. When a
            ' companion is reached as if it were a header, it fails the paired-file test below and
            ' is skipped without error: X_DT.txt looks for X_DT_DT.txt, which does not exist. Its
            ' owning header moves it into the reception folder whenever that header is processed
            ' successfully.
            Dim FilesStr() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")

            ' Directory.GetFiles returns an empty array rather than Nothing when nothing matches.
            ' The Else branch that searches for payment files runs only when this *.txt search
            ' found no files at all.
            If FilesStr IsNot Nothing AndAlso FilesStr.Length > 0 Then

                Dim SerialTable As DataTable = Nothing

                ' The series catalog is loaded once per run and only in Facturak_To_Terra mode.
                ' SerialTable stays Nothing outside that mode, or when GetSeriesTerra cannot
                ' resolve the catalog table. In that mode a Nothing or empty table gives every
                ' VENTA invoice an empty FolioSerie instead of failing.
                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                    'Obtener catalogo de series Terra
                    Dim Series As DataTable = GetSeriesTerra()

                    If Not Series Is Nothing Then SerialTable = Series

                End If

                ' Each name from GetFiles is handled independently. A failure inside the Try below
                ' is reported and the loop moves on to the next name.
                For Each FileName As String In FilesStr


                    Dim FileInfo As New System.IO.FileInfo(FileName)

                    ' All three readers are declared before the Try so the catch can close
                    ' whichever were opened before the failure. DetailYZReader stays Nothing when
                    ' no _DTCCE companion exists.
                    Dim HeaderReader As StreamReader = Nothing

                    Dim DetailReader As StreamReader = Nothing

                    Dim DetailYZReader As StreamReader = Nothing

                    'Variable para confirmar si fue enviado el RFC Empresario
                    Dim CompanyRFCValidate As String = String.Empty


                    Try

                        ' Case-insensitive comparison, so .TXT and .Txt pass as well. The Else
                        ' branch of this test is the one that throws the invalid-directory
                        ' message.
                        If String.Compare(FileInfo.Extension, ".txt", True) = 0 Then

                            Dim HeaderFileName As String = FileInfo.FullName
                            ' VB Replace substitutes every occurrence of the extension text to
                            ' build the companion names. For C:\in\ABC_123.txt this gives
                            ' C:\in\ABC_123_DT.txt for the detail file and C:\in\ABC_123_DTCCE.txt
                            ' for the trade complement.
                            Dim DetailFileName As String = Replace(FileInfo.FullName, FileInfo.Extension, "_DT.txt")
                            Dim DetailYZFileName As String = Replace(FileInfo.FullName, FileInfo.Extension, "_DTCCE.txt")

                            ' Holds the header file path. The Facturak_To_Terra error report in
                            ' the catch reopens the file through it to count fields and read the
                            ' folio, even when the failure happened after the parsing began.
                            CompanyRFCValidate = HeaderFileName

                            ' The header and its _DT file must both exist. If either is missing,
                            ' the file is skipped with no error report, no move and no insert. The
                            ' _DTCCE file is optional.
                            If File.Exists(HeaderFileName) AndAlso File.Exists(DetailFileName) Then

                                HeaderReader = New StreamReader(HeaderFileName, GetEncoding(gSystemConfig.Encoding))

                                DetailReader = New StreamReader(DetailFileName, GetEncoding(gSystemConfig.Encoding))


                                ' The _DTCCE reader always uses Encoding.Default. The header and
                                ' detail readers follow gSystemConfig.Encoding through GetEncoding
                                ' instead.
                                If File.Exists(DetailYZFileName) Then DetailYZReader = New StreamReader(DetailYZFileName, System.Text.Encoding.Default)

                                If Not HeaderReader Is Nothing Then

                                    ' The whole header file is read as one string and split on
                                    ' "|", so the header is treated as a single record. A second
                                    ' line just continues the field list. The line count taken
                                    ' below lets Facturak_To_Terra mode reject such files.
                                    Dim LineString As String = HeaderReader.ReadToEnd()

                                    Dim TotalLines As Integer = 0
                                    If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                                        ' HeaderReader has already been consumed by ReadToEnd, so
                                        ' a second reader is opened to count non-empty lines.
                                        ' Example: content "A|B", blank line, "C|D" counts 2. Only
                                        ' the VENTA branch reads TotalLines, and only in this
                                        ' mode.
                                        Dim HeaderReaderCounter As New StreamReader(HeaderFileName, GetEncoding(gSystemConfig.Encoding))

                                        While Not HeaderReaderCounter.EndOfStream

                                            Dim LineSplitString As String = HeaderReaderCounter.ReadLine
                                            ' ReadLine strips the line terminator, so a blank line
                                            ' arrives as an empty string and is not counted.
                                            If Not String.IsNullOrEmpty(LineSplitString) And LineSplitString <> vbCrLf Then

                                                TotalLines += 1

                                            End If

                                        End While

                                        If HeaderReaderCounter IsNot Nothing Then

                                            HeaderReaderCounter.Close()
                                            HeaderReaderCounter.Dispose()

                                        End If

                                    End If

                                    ' ReadToEnd returns an empty string, not Nothing, for an empty
                                    ' file, so this test passes anyway. Splitting "" yields a
                                    ' single element, and reading index 1 below then throws
                                    ' IndexOutOfRangeException into the per-file catch.
                                    If Not LineString Is Nothing Then

                                        ' Field 0 is whatever precedes the first pipe. Field 1 is
                                        ' compared against the operation-type constant to choose
                                        ' between the two layouts.
                                        Dim HeaderVariableArray() As String = LineString.Split("|")

                                        Dim FacturaHeader As New CLS_InterfaseGenericOperationInfo

                                        ' A field 1 equal to the VENTA operation-type constant
                                        ' selects the extended layout, where field 2 is the
                                        ' emitter RFC and fields run up to index 84. Any other
                                        ' value selects the older layout, where field 1 is the
                                        ' comprobante type and every later field sits earlier in
                                        ' the record.
                                        If HeaderVariableArray(1) = CLS_OperationTypeInfo.GetConst_OPERATIONTYPE_VENTA Then
                                            'Parsear informacion Venta

                                            With FacturaHeader

                                                ' If evaluates only the chosen argument, so GetRfcCompany()
                                                ' and its database read run only outside
                                                ' MultiEmpresa mode; in MultiEmpresa mode field 2 is used.
                                                .RfcEmisor = If(ConfigInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(HeaderVariableArray, 2), GetRfcCompany())
                                                ' In this branch field 1 already equals the VENTA
                                                ' constant, so Version always receives that
                                                ' constant's value.
                                                .Version = GetStringValue(HeaderVariableArray, 1)

                                                .TipoComprobante.Descripcion = GetStringValue(HeaderVariableArray, 3)
                                                .FolioNumber = GetDecimalValue(HeaderVariableArray, 4)


                                                ' In Facturak_To_Terra mode the serie is not read
                                                ' from the file. It is looked up in the catalog by
                                                ' emitter RFC and by the file-name prefix. In every
                                                ' other mode field 5 is used as sent.
                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                                                    ' This is the only place TotalLines is read. A file
                                                    ' counted at two or more non-empty lines is rejected
                                                    ' here, and the catch maps this exact message to
                                                    ' code 106.
                                                    If TotalLines > 1 Then
                                                        Throw New Exception("Se recibieron mas de una factura en el archivo. Solo se puede colocar una factura por archivo.")
                                                    End If

                                                    If Not SerialTable Is Nothing AndAlso SerialTable.Rows.Count > 0 Then

                                                        'Validar RFC empresario de catalogo de series
                                                        Dim RFCInstance As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(x) x.RfcCompany = .RfcEmisor)

                                                        If RFCInstance Is Nothing Or RFCInstance.Count = 0 Then

                                                            Throw New Exception("No se encontro el catalogo de series del RFC empresario")

                                                        End If

                                                        ' The catalog key is the file-name text before the
                                                        ' first underscore. ACC01_123_X.txt gives ACC01,
                                                        ' while a name without an underscore gives the whole
                                                        ' name including .txt.
                                                        Dim CatalogSerialName As String = FileInfo.Name.Split("_")(0)

                                                        ' DataTable.Select filters in memory on the catalog
                                                        ' loaded once at the start of the run. When several
                                                        ' rows match, only the first row's serie is taken.
                                                        ' When none matches, the serie becomes empty rather
                                                        ' than raising an error.
                                                        Dim Rows() As DataRow = SerialTable.Select(String.Format("RFCEMPRESARIO='{0}' AND CODIGOCONTABLE='{1}'", .RfcEmisor, CatalogSerialName))

                                                        If Rows.Count > 0 Then

                                                            ' TemporalBillSerial mirrors FolioSerie so the catch
                                                            ' can still report this file's serie if a later step
                                                            ' throws.
                                                            .FolioSerie = Rows(0)("serie").ToString
                                                            'Serie Termporal
                                                            TemporalBillSerial = Rows(0)("serie").ToString

                                                        Else

                                                            .FolioSerie = String.Empty
                                                            TemporalBillSerial = String.Empty

                                                        End If

                                                    Else

                                                        ' The catalog is missing or empty in this mode, so
                                                        ' the serie is left blank for every VENTA invoice.
                                                        .FolioSerie = String.Empty
                                                        TemporalBillSerial = String.Empty

                                                    End If

                                                Else
                                                    .FolioSerie = GetStringValue(HeaderVariableArray, 5)
                                                End If

                                                .Sucursal.Id = GetDecimalValue(HeaderVariableArray, 6)
                                                .FormaPago = GetStringValue(HeaderVariableArray, 8)
                                                .CondicionesPago = GetStringValue(HeaderVariableArray, 9)
                                                .MetodoPago = GetStringValue(HeaderVariableArray, 10)
                                                .MotivoDescuento = GetStringValue(HeaderVariableArray, 11)
                                                .Moneda = GetStringValue(HeaderVariableArray, 12)

                                                ' Paridad rule for Facturak_To_Terra mode. MXN with
                                                ' 0 becomes 1, MXN with 17.5 stays 17.5, and USD
                                                ' with 0 throws; the catch maps that throw to code
                                                ' 107. Any currency other than MXN needs a non-zero
                                                ' rate.
                                                If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                                                    If GetStringValue(HeaderVariableArray, 12) = "MXN" Then

                                                        .Paridad = If(GetDecimalValue(HeaderVariableArray, 13) = 0, 1, GetDecimalValue(HeaderVariableArray, 13))

                                                    Else

                                                        If GetDecimalValue(HeaderVariableArray, 13) = 0 Then

                                                            Throw New Exception("No se ha asignado un valor correcto a la paridad")

                                                        Else

                                                            .Paridad = GetDecimalValue(HeaderVariableArray, 13)

                                                        End If

                                                    End If

                                                Else
                                                    ' Outside Facturak_To_Terra mode only MXN with 0 is
                                                    ' turned into 1. Any other currency keeps the sent
                                                    ' value, so USD with 0 yields Paridad 0 here instead
                                                    ' of an exception.
                                                    .Paridad = If(GetStringValue(HeaderVariableArray, 12) = "MXN" And GetDecimalValue(HeaderVariableArray, 13) = 0, 1, GetDecimalValue(HeaderVariableArray, 13))
                                                End If


                                                .NumeroControl = GetStringValue(HeaderVariableArray, 14)
                                                .NumeroOrden = GetStringValue(HeaderVariableArray, 15)
                                                .NumeroRemision = GetStringValue(HeaderVariableArray, 16)

                                                .TipoRelacionCFDIRelacionado = GetStringValue(HeaderVariableArray, 17)
                                                .UUIDCFDIRelacionado = GetStringValue(HeaderVariableArray, 18)

                                                .Receptor.ClaveCliente = GetStringValue(HeaderVariableArray, 19)
                                                .Receptor.Rfc = GetStringValue(HeaderVariableArray, 20)
                                                .Receptor.NombreComercial = GetStringValue(HeaderVariableArray, 21)

                                                .Receptor.RazonSocial = GetStringValue(HeaderVariableArray, 22)

                                                .Receptor.DomicilioFical.Calle = GetStringValue(HeaderVariableArray, 23)
                                                .Receptor.DomicilioFical.noExterior = GetStringValue(HeaderVariableArray, 24)
                                                .Receptor.DomicilioFical.noInterior = GetStringValue(HeaderVariableArray, 25)
                                                .Receptor.DomicilioFical.Referencia = GetStringValue(HeaderVariableArray, 26)
                                                .Receptor.DomicilioFical.Colonia = GetStringValue(HeaderVariableArray, 27)
                                                .Receptor.DomicilioFical.Localidad = GetStringValue(HeaderVariableArray, 28)
                                                .Receptor.DomicilioFical.Municipio = GetStringValue(HeaderVariableArray, 29)
                                                .Receptor.DomicilioFical.Estado = GetStringValue(HeaderVariableArray, 30)
                                                .Receptor.DomicilioFical.Pais = GetStringValue(HeaderVariableArray, 31)
                                                .Receptor.DomicilioFical.CodigoPostal = GetStringValue(HeaderVariableArray, 32)
                                                .Receptor.Email = GetStringValue(HeaderVariableArray, 33)

                                                .EntregarA.NombreComercial = GetStringValue(HeaderVariableArray, 34)
                                                .EntregarA.RazonSocial = GetStringValue(HeaderVariableArray, 35)
                                                .EntregarA.DomicilioFical.Calle = GetStringValue(HeaderVariableArray, 36)
                                                .EntregarA.DomicilioFical.Estado = GetStringValue(HeaderVariableArray, 37)
                                                .EntregarA.DomicilioFical.Pais = GetStringValue(HeaderVariableArray, 38)

                                                .ResidenciaFiscal = GetStringValue(HeaderVariableArray, 39)
                                                .NumRegIdTrib = GetStringValue(HeaderVariableArray, 40)

                                                .UsoCFDI = GetStringValue(HeaderVariableArray, 41)

                                                .Subtotal = GetDecimalValue(HeaderVariableArray, 42)
                                                .DescuentoPorciento = GetDecimalValue(HeaderVariableArray, 43)
                                                .DescuentoImporte = GetDecimalValue(HeaderVariableArray, 44)
                                                .IepsPorciento = GetDecimalValue(HeaderVariableArray, 45)
                                                .IepsImporte = GetDecimalValue(HeaderVariableArray, 46)
                                                .ISHPorciento = GetDecimalValue(HeaderVariableArray, 47) 'Antes 0
                                                .ISHImporte = GetDecimalValue(HeaderVariableArray, 48) 'Antes 0
                                                .IvaRetenido = GetDecimalValue(HeaderVariableArray, 49)
                                                .IsrRetenido = GetDecimalValue(HeaderVariableArray, 50)
                                                .TasaIva = GetDecimalValue(HeaderVariableArray, 51)
                                                .TotalIva = GetDecimalValue(HeaderVariableArray, 52)
                                                .TotalImporte = GetDecimalValue(HeaderVariableArray, 53)

                                                .Estatus = GetStringValue(HeaderVariableArray, 54)

                                                .Observaciones1 = GetStringValue(HeaderVariableArray, 55)
                                                .Observaciones2 = GetStringValue(HeaderVariableArray, 56)
                                                .Observaciones3 = GetStringValue(HeaderVariableArray, 57)
                                                .Observaciones4 = GetStringValue(HeaderVariableArray, 58)
                                                .Observaciones5 = GetStringValue(HeaderVariableArray, 59)
                                                .Observaciones6 = GetStringValue(HeaderVariableArray, 60)
                                                .Observaciones7 = GetStringValue(HeaderVariableArray, 61)
                                                .Observaciones8 = GetStringValue(HeaderVariableArray, 62)
                                                .Observaciones9 = GetStringValue(HeaderVariableArray, 63)
                                                .Observaciones10 = GetStringValue(HeaderVariableArray, 64)


                                                .ExtraNumerico1 = GetDecimalValue(HeaderVariableArray, 65)
                                                .ExtraNumerico2 = GetDecimalValue(HeaderVariableArray, 66)
                                                .ExtraNumerico3 = GetDecimalValue(HeaderVariableArray, 67)
                                                .ExtraNumerico4 = GetDecimalValue(HeaderVariableArray, 68)
                                                .ExtraNumerico5 = GetDecimalValue(HeaderVariableArray, 69)
                                                .ExtraNumerico6 = GetDecimalValue(HeaderVariableArray, 70)
                                                .ExtraNumerico7 = GetDecimalValue(HeaderVariableArray, 71)
                                                .ExtraNumerico8 = GetDecimalValue(HeaderVariableArray, 72)
                                                .ExtraNumerico9 = GetDecimalValue(HeaderVariableArray, 73)
                                                .ExtraNumerico10 = GetDecimalValue(HeaderVariableArray, 74)

                                                ' Only an exact value of 1 makes the invoice
                                                ' editable. A value of 0, 2 or anything else gives
                                                ' False.
                                                .esEditable = IIf(GetDecimalValue(HeaderVariableArray, 75) = 1, True, False)

                                                .NumCtaPago = GetStringValue(HeaderVariableArray, 76)

                                                .SerieFolioFiscalOriginal = GetStringValue(HeaderVariableArray, 77)

                                                .FolioFiscalOriginal = GetStringValue(HeaderVariableArray, 78)

                                                .MontoFolioFiscalOriginal = GetDecimalValue(HeaderVariableArray, 79)

                                                ' An empty date or the NONE constant stores the
                                                ' fixed 1900-01-01 value instead of attempting to
                                                ' parse the text.
                                                If GetStringValue(HeaderVariableArray, 80) = String.Empty OrElse GetStringValue(HeaderVariableArray, 80) = CLS_PaymentRequestReceivedInfo.GetConst_NONE Then

                                                    .FechaFolioFiscalOriginal = "1900-01-01"

                                                Else

                                                    ' The 72-hour freshness rule applies only when
                                                    ' CONFIG.LicenseSerial equals this literal. Every
                                                    ' other license parses the date with
                                                    ' CLS_DateTime.ParseExact and applies no age limit.
                                                    If CONFIG.LicenseSerial = "ERPMexico" Then

                                                        ' The string field is converted implicitly to a date
                                                        ' for the comparison, and text that cannot convert
                                                        ' throws InvalidCastException. A date 10 hours old
                                                        ' passes, one 80 hours old throws the three-day
                                                        ' message, and a future date also passes.
                                                        If DateTime.Now.AddHours(-72) < GetStringValue(HeaderVariableArray, 80) Then

                                                            .FechaFolioFiscalOriginal = GetStringValue(HeaderVariableArray, 80)

                                                        Else

                                                            Throw New Exception("El archivo no pudo ser procesado por qué la fecha del CFDI Original debe ser menor a 3 días")

                                                        End If

                                                    Else

                                                        .FechaFolioFiscalOriginal = LORVAVEX.EVRERA.BusinessLayer.CLS_DateTime.ParseExact(GetStringValue(HeaderVariableArray, 80))

                                                    End If

                                                End If

                                                ' MontoCFDisRelacionados is read with
                                                ' GetStringValue, unlike the other amounts in this
                                                ' layout, which use GetDecimalValue.
                                                .MontoCFDisRelacionados = GetStringValue(HeaderVariableArray, 81)

                                                ' Only the file name is stored, without its folder.
                                                ' The payment parser stores the name of _PMT files
                                                ' in the same way.
                                                .FacturakFileNameTXT = FileInfo.Name

                                                ' When the branch prefix is OAX, the ISH rate and
                                                ' amount are replaced by ExtraNumerico1 and
                                                ' ExtraNumerico2. This runs after every field is
                                                ' parsed, so the values from fields 47 and 48 are
                                                ' discarded.
                                                If gSystemConfig.SucursalPrefix = "OAX" Then
                                                    .ISHPorciento = .ExtraNumerico1
                                                    .ISHImporte = .ExtraNumerico2
                                                End If

                                                ' For one hard-coded emitter/receiver RFC pair,
                                                ' Observaciones2 and Observaciones4 are rearranged
                                                ' from a six-character value abcdef into ef-cd-ab.
                                                ' Substring throws ArgumentOutOfRangeException when
                                                ' either value is shorter than six characters, which
                                                ' fails the whole file.
                                                If .RfcEmisor = "GNP970217AS3" AndAlso .Receptor.Rfc = "GEH130805341" Then
                                                    .Observaciones2 = String.Format("{0}-{1}-{2}", .Observaciones2.Substring(4, 2), .Observaciones2.Substring(2, 2), .Observaciones2.Substring(0, 2))
                                                    .Observaciones4 = String.Format("{0}-{1}-{2}", .Observaciones4.Substring(4, 2), .Observaciones4.Substring(2, 2), .Observaciones4.Substring(0, 2))
                                                End If

                                                ' The configured client message is appended to
                                                ' Observaciones3 after a CRLF, and only when the
                                                ' configuration holds a non-empty message.
                                                If Not String.IsNullOrEmpty(gSystemConfig.MessageToClient) Then

                                                    .Observaciones3 += vbCrLf & gSystemConfig.MessageToClient

                                                End If

                                                ' Trailing fields are optional. IDCliente needs at
                                                ' least 84 elements and ImpuestosLocales at least
                                                ' 85, so a header ending at index 82 still parses
                                                ' with both left at their defaults.
                                                If HeaderVariableArray.Length > 83 Then

                                                    .IDCliente = GetDecimalValue(HeaderVariableArray, 83)


                                                    If HeaderVariableArray.Length > 84 Then

                                                        .ImpuestosLocales = GetStringValue(HeaderVariableArray, 84)

                                                    End If


                                                End If



                                                ''Recorremos lineas del detalle
                                                Do Until DetailReader.EndOfStream

                                                    ' The detail file is read line by line to its end.
                                                    ' Each accepted line becomes one
                                                    ' CLS_OperacionDetalleInfo appended to
                                                    ' FacturaHeader.Detalle in file order.
                                                    LineString = DetailReader.ReadLine()

                                                    Dim DetailVariableArray() As String = Microsoft.VisualBasic.Split(LineString, "|")

                                                    ' A detail line is accepted only if it is not blank
                                                    ' and starts with "|". Field 0 is therefore always
                                                    ' empty, field 1 is not read and parsing starts at
                                                    ' field 2. For "|1|01010101|2|H87|..." ClaveProdServ
                                                    ' is 01010101 and Cantidad is 2. Any other line is
                                                    ' skipped silently.
                                                    If Not DetailVariableArray Is Nothing AndAlso LineString.Trim() <> String.Empty AndAlso LineString.Substring(0, 1) = "|" Then


                                                        Dim OperationDetailInfoItem As New CLS_OperacionDetalleInfo

                                                        With OperationDetailInfoItem

                                                            .ClaveProdServ = GetStringValue(DetailVariableArray, 2)
                                                            .Cantidad = GetDecimalValue(DetailVariableArray, 3)
                                                            .ClaveUnidad = GetStringValue(DetailVariableArray, 4)
                                                            ' A numeric unit text is replaced with the literal
                                                            ' Producto: 12 becomes Producto, while PZA is kept
                                                            ' as sent.
                                                            .Unidades = IIf(IsNumeric(GetStringValue(DetailVariableArray, 5)), "Producto", GetStringValue(DetailVariableArray, 5))
                                                            .Identificacion = GetStringValue(DetailVariableArray, 6)
                                                            .Codigo = GetStringValue(DetailVariableArray, 7)
                                                            .Descripcion = GetStringValue(DetailVariableArray, 8)
                                                            .ValorUnitario = GetDecimalValue(DetailVariableArray, 9)
                                                            .DescuentoPorciento = GetDecimalValue(DetailVariableArray, 10)
                                                            .DescuentoImporte = GetDecimalValue(DetailVariableArray, 11)
                                                            .IvaPorciento = GetDecimalValue(DetailVariableArray, 12)
                                                            .IvaImporte = GetDecimalValue(DetailVariableArray, 13)
                                                            .IepsPorcentaje = GetDecimalValue(DetailVariableArray, 14)
                                                            .IepsImporte = GetDecimalValue(DetailVariableArray, 15)
                                                            .Importe = GetDecimalValue(DetailVariableArray, 16)

                                                            .IVARetPorcentaje = GetDecimalValue(DetailVariableArray, 17)
                                                            .IVARetImporte = GetDecimalValue(DetailVariableArray, 18)
                                                            .ISRRetPorcentaje = GetDecimalValue(DetailVariableArray, 19)
                                                            .ISRRetImporte = GetDecimalValue(DetailVariableArray, 20)

                                                            ' The pedimento fields compare case-insensitively
                                                            ' against the NONE constant, which becomes an empty
                                                            ' string. Any other text is kept as sent.
                                                            .Pedimento = IIf(String.Compare(GetStringValue(DetailVariableArray, 21), CLS_PaymentRequestReceivedInfo.GetConst_NONE, True) = 0, String.Empty, GetStringValue(DetailVariableArray, 21))
                                                            .FhaPedimento = IIf(String.Compare(GetStringValue(DetailVariableArray, 22), CLS_PaymentRequestReceivedInfo.GetConst_NONE, True) = 0, String.Empty, GetStringValue(DetailVariableArray, 22))
                                                            .AduanaPedimento = IIf(String.Compare(GetStringValue(DetailVariableArray, 23), CLS_PaymentRequestReceivedInfo.GetConst_NONE, True) = 0, String.Empty, GetStringValue(DetailVariableArray, 23))

                                                            .Observaciones = GetStringValue(DetailVariableArray, 24)
                                                            .Observaciones2 = GetStringValue(DetailVariableArray, 25)
                                                            .Observaciones3 = GetStringValue(DetailVariableArray, 26)
                                                            .Observaciones4 = GetStringValue(DetailVariableArray, 27)
                                                            .Observaciones5 = GetStringValue(DetailVariableArray, 28)
                                                            .Observaciones6 = GetStringValue(DetailVariableArray, 29)
                                                            .Observaciones7 = GetStringValue(DetailVariableArray, 30)
                                                            .Observaciones8 = GetStringValue(DetailVariableArray, 31)
                                                            .Observaciones9 = GetStringValue(DetailVariableArray, 32)
                                                            .Observaciones10 = GetStringValue(DetailVariableArray, 33)

                                                            .ExtraNumerico1 = GetDecimalValue(DetailVariableArray, 34)
                                                            .ExtraNumerico2 = GetDecimalValue(DetailVariableArray, 35)
                                                            .ExtraNumerico3 = GetDecimalValue(DetailVariableArray, 36)
                                                            .ExtraNumerico4 = GetDecimalValue(DetailVariableArray, 37)
                                                            .ExtraNumerico5 = GetDecimalValue(DetailVariableArray, 38)
                                                            .ExtraNumerico6 = GetDecimalValue(DetailVariableArray, 39)
                                                            .ExtraNumerico7 = GetDecimalValue(DetailVariableArray, 40)
                                                            .ExtraNumerico8 = GetDecimalValue(DetailVariableArray, 41)
                                                            .ExtraNumerico9 = GetDecimalValue(DetailVariableArray, 42)
                                                            .ExtraNumerico10 = GetDecimalValue(DetailVariableArray, 43)

                                                            ' As with esEditable, only an exact 1 sets either
                                                            ' exclusion flag.
                                                            .ExcluirDelCFD = IIf(GetDecimalValue(DetailVariableArray, 44) = 1, True, False)
                                                            .ExcluirDeImpresion = IIf(GetDecimalValue(DetailVariableArray, 45) = 1, True, False)

                                                            ' CuentaPredial is read only when the line has at
                                                            ' least 47 elements. Shorter lines leave it at its
                                                            ' default.
                                                            If DetailVariableArray.Length > 46 Then
                                                                .CuentaPredial = GetStringValue(DetailVariableArray, 46)
                                                            End If

                                                        End With


                                                        FacturaHeader.Detalle.Add(OperationDetailInfoItem)

                                                    End If

                                                Loop

                                            End With

                                        Else

                                            With FacturaHeader

                                                ' The older layout carries no emitter RFC. It always
                                                ' comes from the company record, whatever the
                                                ' InterfaseType. Field 5 is skipped by this layout.
                                                .RfcEmisor = GetRfcCompany()
                                                .TipoComprobante.Descripcion = GetStringValue(HeaderVariableArray, 1)
                                                .FolioNumber = GetDecimalValue(HeaderVariableArray, 2)
                                                .FolioSerie = GetStringValue(HeaderVariableArray, 3)

                                                .Sucursal.Id = GetDecimalValue(HeaderVariableArray, 4)

                                                .FormaPago = GetStringValue(HeaderVariableArray, 6)
                                                .CondicionesPago = GetStringValue(HeaderVariableArray, 7)
                                                .MetodoPago = GetStringValue(HeaderVariableArray, 8)
                                                .MotivoDescuento = GetStringValue(HeaderVariableArray, 9)

                                                .Moneda = GetStringValue(HeaderVariableArray, 10)
                                                ' The rate is taken as sent in this layout, with no
                                                ' MXN default and no zero check, in every feedback
                                                ' mode.
                                                .Paridad = GetDecimalValue(HeaderVariableArray, 11)
                                                .NumeroControl = GetStringValue(HeaderVariableArray, 12)
                                                .NumeroOrden = GetStringValue(HeaderVariableArray, 13)
                                                .NumeroRemision = GetStringValue(HeaderVariableArray, 14)

                                                .Receptor.ClaveCliente = GetStringValue(HeaderVariableArray, 15)
                                                .Receptor.Rfc = GetStringValue(HeaderVariableArray, 16)
                                                .Receptor.NombreComercial = GetStringValue(HeaderVariableArray, 17)

                                                .Receptor.RazonSocial = GetStringValue(HeaderVariableArray, 18)

                                                .Receptor.DomicilioFical.Calle = GetStringValue(HeaderVariableArray, 19)
                                                .Receptor.DomicilioFical.noExterior = GetStringValue(HeaderVariableArray, 20)
                                                .Receptor.DomicilioFical.noInterior = GetStringValue(HeaderVariableArray, 21)
                                                .Receptor.DomicilioFical.Referencia = GetStringValue(HeaderVariableArray, 22)
                                                .Receptor.DomicilioFical.Colonia = GetStringValue(HeaderVariableArray, 23)
                                                .Receptor.DomicilioFical.Localidad = GetStringValue(HeaderVariableArray, 24)
                                                .Receptor.DomicilioFical.Municipio = GetStringValue(HeaderVariableArray, 25)
                                                .Receptor.DomicilioFical.Estado = GetStringValue(HeaderVariableArray, 26)
                                                .Receptor.DomicilioFical.Pais = GetStringValue(HeaderVariableArray, 27)
                                                .Receptor.DomicilioFical.CodigoPostal = GetStringValue(HeaderVariableArray, 28)
                                                .Receptor.Email = GetStringValue(HeaderVariableArray, 29)

                                                .EntregarA.NombreComercial = GetStringValue(HeaderVariableArray, 30)
                                                .EntregarA.RazonSocial = GetStringValue(HeaderVariableArray, 31)
                                                .EntregarA.DomicilioFical.Calle = GetStringValue(HeaderVariableArray, 32)
                                                .EntregarA.DomicilioFical.Estado = GetStringValue(HeaderVariableArray, 33)

                                                .Subtotal = GetDecimalValue(HeaderVariableArray, 34)
                                                .DescuentoPorciento = GetDecimalValue(HeaderVariableArray, 35)
                                                .DescuentoImporte = GetDecimalValue(HeaderVariableArray, 36)
                                                .IvaRetenido = GetDecimalValue(HeaderVariableArray, 37)
                                                .IsrRetenido = GetDecimalValue(HeaderVariableArray, 38)
                                                .TasaIva = GetDecimalValue(HeaderVariableArray, 39)
                                                .TotalIva = GetDecimalValue(HeaderVariableArray, 40)
                                                ' The ISH values start at 0. They are overwritten
                                                ' only when fields 56 and 57 exist, and later by the
                                                ' OAX rule.
                                                .ISHPorciento = 0
                                                .ISHImporte = 0
                                                .TotalImporte = GetDecimalValue(HeaderVariableArray, 41)

                                                .Estatus = GetStringValue(HeaderVariableArray, 42)

                                                .Observaciones1 = GetStringValue(HeaderVariableArray, 43)
                                                .Observaciones2 = GetStringValue(HeaderVariableArray, 44)
                                                .Observaciones3 = GetStringValue(HeaderVariableArray, 45)
                                                .Observaciones4 = GetStringValue(HeaderVariableArray, 46)
                                                .Observaciones5 = GetStringValue(HeaderVariableArray, 47)

                                                .ExtraNumerico1 = GetDecimalValue(HeaderVariableArray, 48)
                                                .ExtraNumerico2 = GetDecimalValue(HeaderVariableArray, 49)
                                                .ExtraNumerico3 = GetDecimalValue(HeaderVariableArray, 50)
                                                .ExtraNumerico4 = GetDecimalValue(HeaderVariableArray, 51)
                                                .ExtraNumerico5 = GetDecimalValue(HeaderVariableArray, 52)

                                                ' The older layout accepts shorter headers. Every
                                                ' field from index 53 on is read only when the array
                                                ' reaches it, and a property whose field is absent
                                                ' keeps its default. A 58-element header sets
                                                ' ISHImporte from field 57 but leaves NumCtaPago
                                                ' untouched.
                                                If HeaderVariableArray.Length > 53 Then
                                                    .esEditable = IIf(GetDecimalValue(HeaderVariableArray, 53) = 1, True, False)
                                                End If

                                                If HeaderVariableArray.Length > 54 Then
                                                    .IepsPorciento = GetDecimalValue(HeaderVariableArray, 54)
                                                End If

                                                If HeaderVariableArray.Length > 55 Then
                                                    .IepsImporte = GetDecimalValue(HeaderVariableArray, 55)
                                                End If

                                                If HeaderVariableArray.Length > 56 Then
                                                    .ISHPorciento = GetDecimalValue(HeaderVariableArray, 56)
                                                End If

                                                If HeaderVariableArray.Length > 57 Then
                                                    .ISHImporte = GetDecimalValue(HeaderVariableArray, 57)
                                                End If

                                                .FacturakFileNameTXT = FileInfo.Name

                                                If HeaderVariableArray.Length > 58 Then
                                                    .NumCtaPago = GetStringValue(HeaderVariableArray, 58)
                                                End If

                                                If HeaderVariableArray.Length > 59 Then
                                                    .SerieFolioFiscalOriginal = GetStringValue(HeaderVariableArray, 59)
                                                End If

                                                If HeaderVariableArray.Length > 60 Then
                                                    .FolioFiscalOriginal = GetStringValue(HeaderVariableArray, 60)
                                                End If

                                                If HeaderVariableArray.Length > 61 Then
                                                    .MontoFolioFiscalOriginal = GetDecimalValue(HeaderVariableArray, 61)
                                                End If

                                                ' The original-CFDI date is parsed only when the
                                                ' field is present and non-empty. No 1900-01-01
                                                ' fallback is stored here, unlike the VENTA layout.
                                                If HeaderVariableArray.Length > 62 AndAlso Not String.IsNullOrEmpty(GetStringValue(HeaderVariableArray, 62)) Then
                                                    .FechaFolioFiscalOriginal = LORVAVEX.EVRERA.BusinessLayer.CLS_DateTime.ParseExact(GetStringValue(HeaderVariableArray, 62))
                                                End If

                                                If HeaderVariableArray.Length > 63 Then
                                                    .Observaciones6 = GetStringValue(HeaderVariableArray, 63)
                                                End If

                                                If HeaderVariableArray.Length > 64 Then
                                                    .Observaciones7 = GetStringValue(HeaderVariableArray, 64)
                                                End If

                                                If HeaderVariableArray.Length > 65 Then
                                                    .Observaciones8 = GetStringValue(HeaderVariableArray, 65)
                                                End If

                                                If HeaderVariableArray.Length > 66 Then
                                                    .Observaciones9 = GetStringValue(HeaderVariableArray, 66)
                                                End If

                                                If HeaderVariableArray.Length > 67 Then
                                                    .Observaciones10 = GetStringValue(HeaderVariableArray, 67)
                                                End If

                                                If HeaderVariableArray.Length > 68 Then
                                                    .ExtraNumerico6 = GetDecimalValue(HeaderVariableArray, 68)
                                                End If

                                                If HeaderVariableArray.Length > 69 Then
                                                    .ExtraNumerico7 = GetDecimalValue(HeaderVariableArray, 69)
                                                End If

                                                If HeaderVariableArray.Length > 70 Then
                                                    .ExtraNumerico8 = GetDecimalValue(HeaderVariableArray, 70)
                                                End If

                                                If HeaderVariableArray.Length > 71 Then
                                                    .ExtraNumerico9 = GetDecimalValue(HeaderVariableArray, 71)
                                                End If

                                                If HeaderVariableArray.Length > 72 Then
                                                    .ExtraNumerico10 = GetDecimalValue(HeaderVariableArray, 72)
                                                End If

                                                'Nuevo campo para envio de PDF desde Terra 2020-03-24
                                                If HeaderVariableArray.Length > 73 Then
                                                    ' PDFFile is filled from a numeric field, and only
                                                    ' when index 73 exists.
                                                    .PDFFile = GetDecimalValue(HeaderVariableArray, 73)
                                                End If

                                                ' Same OAX override as in the VENTA layout. It runs
                                                ' after the optional fields 56 and 57, so it wins
                                                ' over them.
                                                If gSystemConfig.SucursalPrefix = "OAX" Then
                                                    .ISHPorciento = .ExtraNumerico1
                                                    .ISHImporte = .ExtraNumerico2
                                                End If

                                            End With

                                            ''Recorremos lineas del detalle
                                            Do Until DetailReader.EndOfStream

                                                ' Same acceptance rule as the VENTA detail loop: the
                                                ' line must be non-blank and start with "|". Fields
                                                ' 2 to 13 are always read. Every later field is read
                                                ' only when the line is long enough.
                                                LineString = DetailReader.ReadLine()
                                                Dim DetailVariableArray() As String = Microsoft.VisualBasic.Split(LineString, "|")

                                                If Not DetailVariableArray Is Nothing AndAlso LineString.Trim() <> String.Empty AndAlso LineString.Substring(0, 1) = "|" Then

                                                    Dim OperationDetailInfoItem As New CLS_OperacionDetalleInfo


                                                    With OperationDetailInfoItem

                                                        .Cantidad = GetDecimalValue(DetailVariableArray, 2)
                                                        ' A numeric unit text becomes Producto, exactly as
                                                        ' in the VENTA detail loop.
                                                        .Unidades = IIf(IsNumeric((GetStringValue(DetailVariableArray, 3))), "Producto", GetStringValue(DetailVariableArray, 3))
                                                        .Identificacion = GetStringValue(DetailVariableArray, 4)
                                                        .Codigo = GetStringValue(DetailVariableArray, 5)
                                                        .Descripcion = GetStringValue(DetailVariableArray, 6)
                                                        .ValorUnitario = GetDecimalValue(DetailVariableArray, 7)
                                                        .DescuentoPorciento = GetDecimalValue(DetailVariableArray, 8)
                                                        .DescuentoImporte = GetDecimalValue(DetailVariableArray, 9)
                                                        .IvaPorciento = GetDecimalValue(DetailVariableArray, 10)
                                                        .IvaImporte = GetDecimalValue(DetailVariableArray, 11)
                                                        .Importe = GetDecimalValue(DetailVariableArray, 12)

                                                        .Observaciones = GetStringValue(DetailVariableArray, 13)

                                                        If DetailVariableArray.Length > 14 Then
                                                            .Pedimento = GetStringValue(DetailVariableArray, 14)
                                                        End If

                                                        If DetailVariableArray.Length > 15 Then
                                                            .FhaPedimento = GetStringValue(DetailVariableArray, 15)
                                                        End If

                                                        If DetailVariableArray.Length > 16 Then
                                                            .AduanaPedimento = GetStringValue(DetailVariableArray, 16)
                                                        End If

                                                        If DetailVariableArray.Length > 17 Then
                                                            .IepsPorcentaje = GetDecimalValue(DetailVariableArray, 17)
                                                        End If

                                                        If DetailVariableArray.Length > 18 Then
                                                            .IepsImporte = GetDecimalValue(DetailVariableArray, 18)
                                                        End If
                                                        If DetailVariableArray.Length > 19 Then
                                                            .Observaciones2 = GetStringValue(DetailVariableArray, 19)
                                                        End If
                                                        If DetailVariableArray.Length > 20 Then
                                                            .Observaciones3 = GetStringValue(DetailVariableArray, 20)
                                                        End If
                                                        If DetailVariableArray.Length > 21 Then
                                                            .Observaciones4 = GetStringValue(DetailVariableArray, 21)
                                                        End If
                                                        If DetailVariableArray.Length > 22 Then
                                                            .Observaciones5 = GetStringValue(DetailVariableArray, 22)
                                                        End If
                                                        If DetailVariableArray.Length > 23 Then
                                                            .ExtraNumerico1 = GetDecimalValue(DetailVariableArray, 23)
                                                        End If
                                                        If DetailVariableArray.Length > 24 Then
                                                            .ExtraNumerico2 = GetDecimalValue(DetailVariableArray, 24)
                                                        End If
                                                        If DetailVariableArray.Length > 25 Then
                                                            .ExtraNumerico3 = GetDecimalValue(DetailVariableArray, 25)
                                                        End If
                                                        If DetailVariableArray.Length > 26 Then
                                                            .ExtraNumerico4 = GetDecimalValue(DetailVariableArray, 26)
                                                        End If
                                                        If DetailVariableArray.Length > 27 Then
                                                            .ExtraNumerico5 = GetDecimalValue(DetailVariableArray, 27)
                                                        End If
                                                        If DetailVariableArray.Length > 28 Then
                                                            ' Convert.ToBoolean on a Decimal is True for any
                                                            ' non-zero value. A 2 excludes the line here, while
                                                            ' the VENTA layout treats only an exact 1 as True.
                                                            .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(DetailVariableArray, 28))
                                                        End If
                                                        If DetailVariableArray.Length > 29 Then
                                                            .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(DetailVariableArray, 29))
                                                        End If
                                                        If DetailVariableArray.Length > 30 Then
                                                            .Observaciones6 = GetStringValue(DetailVariableArray, 30)
                                                        End If

                                                        If DetailVariableArray.Length > 31 Then
                                                            .Observaciones7 = GetStringValue(DetailVariableArray, 31)
                                                        End If

                                                        If DetailVariableArray.Length > 32 Then
                                                            .Observaciones8 = GetStringValue(DetailVariableArray, 32)
                                                        End If

                                                        If DetailVariableArray.Length > 33 Then
                                                            .Observaciones9 = GetStringValue(DetailVariableArray, 33)
                                                        End If

                                                        If DetailVariableArray.Length > 34 Then
                                                            .Observaciones10 = GetStringValue(DetailVariableArray, 34)
                                                        End If
                                                        If DetailVariableArray.Length > 35 Then
                                                            .ExtraNumerico6 = GetDecimalValue(DetailVariableArray, 35)
                                                        End If
                                                        If DetailVariableArray.Length > 36 Then
                                                            .ExtraNumerico7 = GetDecimalValue(DetailVariableArray, 36)
                                                        End If
                                                        If DetailVariableArray.Length > 37 Then
                                                            .ExtraNumerico8 = GetDecimalValue(DetailVariableArray, 37)
                                                        End If
                                                        If DetailVariableArray.Length > 38 Then
                                                            .ExtraNumerico9 = GetDecimalValue(DetailVariableArray, 38)
                                                        End If
                                                        If DetailVariableArray.Length > 39 Then
                                                            .ExtraNumerico10 = GetDecimalValue(DetailVariableArray, 39)
                                                        End If


                                                    End With


                                                    FacturaHeader.Detalle.Add(OperationDetailInfoItem)

                                                End If

                                            Loop

                                        End If

                                        ' The trade-complement step applies to both layouts.
                                        ' Existence is checked again here; the reader was created
                                        ' earlier only if the file existed at that point.
                                        If File.Exists(DetailYZFileName) Then

                                            Do Until DetailYZReader.EndOfStream

                                                ' ReadToEnd inside the loop consumes the whole
                                                ' _DTCCE file on the first pass, so the file is one
                                                ' record and the body runs once. Fields are indexed
                                                ' directly rather than through GetStringValue, so a
                                                ' record shorter than 53 elements throws
                                                ' IndexOutOfRangeException into the per-file catch.
                                                LineString = DetailYZReader.ReadToEnd()

                                                Dim DetailVariableArray() As String = Microsoft.VisualBasic.Split(LineString, "|")

                                                ' The same leading-pipe rule as the detail lines
                                                ' applies, so field 0 is empty and field 1 is not
                                                ' read.
                                                If Not DetailVariableArray Is Nothing AndAlso LineString.Trim() <> String.Empty AndAlso LineString.Substring(0, 1) = "|" Then
                                                    Dim listCCEs As List(Of CLS_ComercioExteriorInfo) = New List(Of CLS_ComercioExteriorInfo)
                                                    Dim itemCCE As New CLS_ComercioExteriorInfo

                                                    With itemCCE

                                                        .Version = DetailVariableArray(2).Trim()
                                                        .MotivoTraslado = DetailVariableArray(3).Trim()
                                                        .TipoOperacion = DetailVariableArray(4).Trim()
                                                        .ClaveDePedimento = DetailVariableArray(5).Trim()

                                                        If Not String.IsNullOrEmpty(DetailVariableArray(6).Trim()) Then
                                                            ' Convert.ToInt32 throws FormatException on
                                                            ' non-numeric text, which fails the whole file. An
                                                            ' empty field leaves CertificadoOrigen at its
                                                            ' default.
                                                            .CertificadoOrigen = Convert.ToInt32(DetailVariableArray(6).Trim())
                                                        End If

                                                        .NumCertificadoOrigen = DetailVariableArray(7).Trim()
                                                        .NumeroExportadorConfiable = DetailVariableArray(8).Trim()
                                                        .Incoterm = DetailVariableArray(9).Trim()

                                                        If Not String.IsNullOrEmpty(DetailVariableArray(10).Trim()) Then
                                                            .Subdivision = Convert.ToInt32(DetailVariableArray(10).Trim())
                                                        End If

                                                        .Observaciones = DetailVariableArray(11).Trim()
                                                        ' Empty text becomes 0. Any other text goes through
                                                        ' Convert.ToDecimal, which parses with the current
                                                        ' culture and throws on invalid input.
                                                        .TipoCambioUSD = If(Not String.IsNullOrEmpty(DetailVariableArray(12).Trim()), Convert.ToDecimal(DetailVariableArray(12).Trim()), 0)
                                                        .TotalUSD = If(Not String.IsNullOrEmpty(DetailVariableArray(13).Trim()), Convert.ToDecimal(DetailVariableArray(13).Trim()), 0)

                                                        .Emisor = New CLS_Emisor
                                                        .Emisor.Curp = DetailVariableArray(14).Trim()
                                                        .Emisor.Domicilio = New CLS_Domicilio
                                                        .Emisor.Domicilio.Calle = DetailVariableArray(15).Trim()
                                                        .Emisor.Domicilio.NumeroExterior = DetailVariableArray(16).Trim()
                                                        .Emisor.Domicilio.NumeroInterior = DetailVariableArray(17).Trim()
                                                        .Emisor.Domicilio.Colonia = DetailVariableArray(18).Trim()
                                                        .Emisor.Domicilio.Localidad = DetailVariableArray(19).Trim()
                                                        .Emisor.Domicilio.Referencia = DetailVariableArray(20).Trim()
                                                        .Emisor.Domicilio.Municipio = DetailVariableArray(21).Trim()
                                                        .Emisor.Domicilio.Estado = DetailVariableArray(22).Trim()
                                                        .Emisor.Domicilio.Pais = DetailVariableArray(23).Trim()
                                                        .Emisor.Domicilio.CodigoPostal = DetailVariableArray(24).Trim()

                                                        .Propietario = New CLS_Propietario
                                                        .Propietario.NumRegIdTrib = DetailVariableArray(25).Trim()
                                                        .Propietario.ResidenciaFiscal = DetailVariableArray(26).Trim()

                                                        .Receptor = New CLS_Receptor
                                                        .Receptor.Curp = DetailVariableArray(27).Trim()
                                                        .Receptor.NumRegIdTrib = DetailVariableArray(28).Trim()
                                                        .Receptor.Domicilio = New CLS_Domicilio
                                                        .Receptor.Domicilio.Calle = DetailVariableArray(29).Trim()
                                                        .Receptor.Domicilio.NumeroExterior = DetailVariableArray(30).Trim()
                                                        .Receptor.Domicilio.NumeroInterior = DetailVariableArray(31).Trim()
                                                        .Receptor.Domicilio.Colonia = DetailVariableArray(32).Trim()
                                                        .Receptor.Domicilio.Localidad = DetailVariableArray(33).Trim()
                                                        .Receptor.Domicilio.Referencia = DetailVariableArray(34).Trim()
                                                        .Receptor.Domicilio.Municipio = DetailVariableArray(35).Trim()
                                                        .Receptor.Domicilio.Estado = DetailVariableArray(36).Trim()
                                                        .Receptor.Domicilio.Pais = DetailVariableArray(37).Trim()
                                                        .Receptor.Domicilio.CodigoPostal = DetailVariableArray(38).Trim()

                                                        .Destinatario = New CLS_Destinatario
                                                        .Destinatario.NumRegIdTrib = DetailVariableArray(39).Trim()
                                                        .Destinatario.Rfc = DetailVariableArray(40).Trim()
                                                        .Destinatario.Curp = DetailVariableArray(41).Trim()
                                                        .Destinatario.Nombre = DetailVariableArray(42).Trim()
                                                        .Destinatario.Domicilio = New CLS_Domicilio
                                                        .Destinatario.Domicilio.Calle = DetailVariableArray(43).Trim()
                                                        .Destinatario.Domicilio.NumeroExterior = DetailVariableArray(44).Trim()
                                                        .Destinatario.Domicilio.NumeroInterior = DetailVariableArray(45).Trim()
                                                        .Destinatario.Domicilio.Colonia = DetailVariableArray(46).Trim()
                                                        .Destinatario.Domicilio.Localidad = DetailVariableArray(47).Trim()
                                                        .Destinatario.Domicilio.Referencia = DetailVariableArray(48).Trim()
                                                        .Destinatario.Domicilio.Municipio = DetailVariableArray(49).Trim()
                                                        .Destinatario.Domicilio.Estado = DetailVariableArray(50).Trim()
                                                        .Destinatario.Domicilio.Pais = DetailVariableArray(51).Trim()
                                                        .Destinatario.Domicilio.CodigoPostal = DetailVariableArray(52).Trim()

                                                        .Mercancias = New List(Of CLS_Mercancia)
                                                        Dim mercancia As CLS_Mercancia
                                                        ' Merchandise items occupy 12-field blocks starting
                                                        ' at index 55. Each block reads offsets 0 to 9, and
                                                        ' the next block starts 12 later. The first item
                                                        ' uses fields 55 to 64 and the second starts at 67.
                                                        ' Fields 53 and 54 are not read.
                                                        Dim indexIncial As Integer = 55
                                                        ' The loop continues while an element exists at the
                                                        ' block's start index. With 79 elements, blocks
                                                        ' start at 55 and 67, and the test fails at 79
                                                        ' because index 79 does not exist.
                                                        Do While DetailVariableArray.Count() >= indexIncial + 1
                                                            mercancia = New CLS_Mercancia
                                                            mercancia.NoIdentificacion = DetailVariableArray(indexIncial).Trim()
                                                            mercancia.FraccionArancelaria = DetailVariableArray(indexIncial + 1).Trim()
                                                            ' IIf returns Object, so the trimmed text or 0 is
                                                            ' converted implicitly when assigned.
                                                            mercancia.CantidadAduana = IIf(Not String.IsNullOrEmpty(DetailVariableArray(indexIncial + 2).Trim()), DetailVariableArray(indexIncial + 2).Trim(), 0)
                                                            mercancia.UnidadAduana = DetailVariableArray(indexIncial + 3).Trim()
                                                            mercancia.ValorUnitarioAduana = IIf(Not String.IsNullOrEmpty(DetailVariableArray(indexIncial + 4).Trim()), DetailVariableArray(indexIncial + 4).Trim(), 0)
                                                            mercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(DetailVariableArray(indexIncial + 5).Trim()), DetailVariableArray(indexIncial + 5).Trim(), 0)

                                                            mercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
                                                            Dim listDescripciones As CLS_DescripcionEspecifica = New CLS_DescripcionEspecifica
                                                            listDescripciones.Marca = DetailVariableArray(indexIncial + 6).Trim()
                                                            listDescripciones.Modelo = DetailVariableArray(indexIncial + 7).Trim()
                                                            listDescripciones.SubModelo = DetailVariableArray(indexIncial + 8).Trim()
                                                            listDescripciones.NumeroSerie = DetailVariableArray(indexIncial + 9).Trim()
                                                            mercancia.DescripcionesEspecificas.Add(listDescripciones)
                                                            .Mercancias.Add(mercancia)
                                                            indexIncial = indexIncial + 12

                                                        Loop

                                                    End With
                                                    ' Each pass builds a one-element list and replaces
                                                    ' FacturaHeader.CCE, so the invoice carries a single
                                                    ' complement.
                                                    listCCEs.Add(itemCCE)

                                                    FacturaHeader.CCE = listCCEs

                                                End If

                                            Loop

                                        End If

                                        ' Readers are closed here, before the File.Move calls
                                        ' below, so the open handles on the header and detail
                                        ' files are released first.
                                        HeaderReader.Close()
                                        DetailReader.Close()

                                        If Not DetailYZReader Is Nothing Then
                                            DetailYZReader.Close()
                                        End If
                                        HeaderReader.Dispose()
                                        DetailReader.Dispose()

                                        If Not DetailYZReader Is Nothing Then
                                            DetailYZReader.Dispose()
                                        End If

                                        'Creamos directorio
                                        Dim ReceptionFolder As String = IIf(HeaderVariableArray(1) = CLS_OperationTypeInfo.GetConst_OPERATIONTYPE_VENTA, String.Format("{0}\RecepcionFactura-{1}-{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM"), HeaderVariableArray(5).Trim()), String.Format("{0}\RecepcionFactura-{1}-{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM"), HeaderVariableArray(3).Trim()))

                                        ' The serie text comes from the file, so a value
                                        ' containing .. or a rooted path could resolve outside the
                                        ' input directory. IsInsideFolder rejects that case before
                                        ' any folder is created or any file is moved.
                                        If Not IsInsideFolder(gSystemConfig.InputDirectory, ReceptionFolder) Then
                                            Throw New Exception("La serie del archivo no corresponde a un directorio válido dentro del directorio de entrada")
                                        End If

                                        FolderToInsert = ReceptionFolder

                                        If Not Directory.Exists(FolderToInsert) Then
                                            Directory.CreateDirectory(FolderToInsert)
                                        End If

                                        Dim TXTFilePath As String = Path.Combine(FolderToInsert, FileInfo.Name)
                                        ' Targets keep the header name. The detail file is renamed
                                        ' with the literal _HD & _DT in place of .txt, and the
                                        ' complement gets _DTCCE: ABC.txt becomes ABC_HD & _DT and
                                        ' ABC_DTCCE, both without an extension.
                                        Dim FileBillPath As String = Path.Combine(FolderToInsert, Replace(FileInfo.Name, FileInfo.Extension, "_HD & _DT"))
                                        Dim FileYZBillPath As String = Path.Combine(FolderToInsert, Replace(FileInfo.Name, FileInfo.Extension, "_DTCCE"))

                                        ' File.Move throws when the destination exists, so an
                                        ' earlier copy with the same name is deleted first.
                                        ' Re-importing a file name in the same month therefore
                                        ' overwrites the archived copy.
                                        If File.Exists(TXTFilePath) Then  'eliminamos previamente si existe
                                            File.Delete(TXTFilePath)
                                        End If
                                        If File.Exists(FileBillPath) Then  'eliminamos previamente si existe
                                            File.Delete(FileBillPath)
                                        End If

                                        If File.Exists(FileYZBillPath) Then
                                            File.Delete(FileYZBillPath)
                                        End If

                                        'Reubicamos archivos
                                        File.Move(HeaderFileName, TXTFilePath)
                                        ' The files are moved before the Insert call, so an insert
                                        ' failure reaches the catch with the files already in the
                                        ' reception folder and FolderToInsert pointing at it.
                                        File.Move(DetailFileName, FileBillPath)
                                        If File.Exists(DetailYZFileName) Then
                                            File.Move(DetailYZFileName, FileYZBillPath)
                                        End If

                                        ''Insertamos informacion Generica
                                        Insert(FacturaHeader)

                                    End If

                                End If

                            Else

                                ' Reached only for a non-.txt extension, which the *.txt search
                                ' makes unlikely.
                                Throw New Exception("No se ha asignado un directorio valido")

                            End If

                        End If

                    Catch ex As Exception
                        ' Close and Dispose are called in turn for each reader that was opened.
                        ' Readers the success path already closed are simply closed again.
                        If HeaderReader IsNot Nothing Then
                            HeaderReader.Close()
                            HeaderReader.Dispose()
                        End If

                        If DetailReader IsNot Nothing Then
                            DetailReader.Close()
                            DetailReader.Dispose()
                        End If

                        If DetailYZReader IsNot Nothing Then
                            DetailYZReader.Close()
                            DetailYZReader.Dispose()
                        End If

                        'Se agrega bitácora para errores de video 140176 para no duplicar facturas timbradas del lado de Terra
                        If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                            'Catalogo de errores
                            '101 -- 087
                            '102 -- 088
                            '103 -- 089
                            '104 -- Sin Id Terra
                            '105 -- Sin Series
                            '106 -- Formato Incorrecto

                            Dim CodErrorTerra As String = String.Empty
                            Dim CodIDTerra As String = String.Empty
                            Dim CodHR As String = String.Empty
                            Dim TotalElementsCounter As Integer = 0


                            ' Reopens the header through the path kept in CompanyRFCValidate. Its
                            ' field count and fields decide the result code below and supply the
                            ' folio sent to CreateFileCodTerra.
                            HeaderReader = New StreamReader(CompanyRFCValidate, GetEncoding(gSystemConfig.Encoding))

                            Dim validHR() As String = HeaderReader.ReadToEnd().Split("|")
                            TotalElementsCounter = validHR.Length
                            HeaderReader.Close()
                            HeaderReader.Dispose()

                            ' Codes are chosen by message substring in a fixed order: 105 for a
                            ' missing series catalog, 104 for stamping errors, 106 for several
                            ' invoices, 107 for the rate. Other failures get 108 under 83 fields,
                            ' then the mandatory-field check, then 101 with the raw message. A USD
                            ' header with rate 0 gives 107 with "…paridad: Sin Tipo Cambio".
                            If ex.Message.Contains("No se encontro el catalogo de series del RFC empresario") Then

                                CodErrorTerra = "105"
                                CodHR = "No se encontro el catalogo de series del RFC empresario"
                                CodIDTerra = "Campo Serie virgen"

                            Else

                                If ex.Message.Contains("Se encontraron errores de Timbrado") Then

                                    CodErrorTerra = "104"
                                    CodHR = "Se encontraron errores de Timbrado"
                                    CodIDTerra = "Sin Id Terra"

                                Else

                                    If ex.Message.Contains("Se recibieron mas de una factura en el archivo. Solo se puede colocar una factura por archivo.") Then

                                        CodErrorTerra = "106"
                                        CodHR = "Más de una operación por archivo"
                                        CodIDTerra = "Varias facturas"

                                    Else

                                        If ex.Message.Contains("No se ha asignado un valor correcto a la paridad") Then

                                            CodErrorTerra = "107"
                                            CodHR = "No se ha asignado un valor correcto a la paridad"
                                            CodIDTerra = "Sin Tipo Cambio"

                                        Else

                                            ' A header with fewer than 83 fields is classed with
                                            ' code 108 and labelled Layout 2.0 before any field is
                                            ' inspected.
                                            If TotalElementsCounter < 83 Then

                                                CodErrorTerra = "108"
                                                CodHR = "Layout 2.0"
                                                CodIDTerra = "No es HR"

                                            Else

                                                'Realizamos validacion de elementos del archivo

                                                Dim ListWarning As List(Of String) = VerificarCamposObligatorios(validHR)

                                                ' A non-empty warning list always holds exactly
                                                ' three entries: code, label and the joined
                                                ' messages. All three are copied into the result.
                                                If Not ListWarning Is Nothing AndAlso ListWarning.Count > 0 Then

                                                    CodErrorTerra = ListWarning(0).ToString()
                                                    CodHR = ListWarning(1).ToString()
                                                    CodIDTerra = ListWarning(2).ToString()

                                                Else

                                                    CodErrorTerra = "101"
                                                    CodHR = "NOK"
                                                    ' Only the three listed casings of the HR: prefix
                                                    ' are stripped before the message is written to the
                                                    ' result file.
                                                    CodIDTerra = ex.Message.Replace("HR:", String.Empty).Replace("Hr:", String.Empty).Replace("hr:", String.Empty)

                                                End If

                                            End If

                                        End If

                                    End If


                                End If

                            End If

                            ' The folio is field 4 of the reopened header, converted by
                            ' GetDecimalValue and passed as a string. TemporalBillSerial is passed
                            ' as the serie, and the UUID and stamping date are sent empty for
                            ' failures.
                            CreateFileCodTerra(FileInfo.Name, String.Empty, TemporalBillSerial, GetDecimalValue(validHR, 4), CodErrorTerra, String.Format("{0}: {1}", CodHR, CodIDTerra), String.Empty)

                        End If

                        ' ex is reassigned to a CoreException but never thrown, so the loop
                        ' continues with the next file. The failure is recorded through the
                        ' CoreException helpers and MOD_Interfase.SetNewMensaje.
                        Dim exMOvingError As String = "Error al procesar el archivo: " & FileInfo.Name & ": " & ex.Message
                        ex = New CoreException(ex.Message, exMOvingError)
                        CoreException.CoreException_MoverArchivosImportacion_AError(FileInfo.Name, FolderToInsert)
                        CoreException.CoreException_EnviarCorreoError("Error al procesar el archivo: " & FileInfo.Name, String.Empty)
                        MOD_Interfase.SetNewMensaje(exMOvingError)


                    End Try

                Next

            Else

                ' Payment files are searched for only in this branch, which runs when the *.txt
                ' search above found no files.
                Dim PaymentFileStr() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*_PMT.txt")


                ' One DAO serves every payment file. It is used only for VerificaPago, which
                ' checks the control number against the instance ConnectionString.
                Dim PaymentRequestDAO As New CLS_RecepcionPagosDAO

                If PaymentFileStr IsNot Nothing AndAlso PaymentFileStr.Length > 0 Then

                    'Buscar Archivos de Pagos
                    For Each FileName As String In PaymentFileStr

                        ' PaymentCounter counts the P lines seen in this file, so PaymentCounter -
                        ' 1 is always the index of the latest payment in ListDetails.
                        Dim PaymentCounter As Integer = 0

                        Dim PaymentFile As New System.IO.FileInfo(FileName)

                        Dim DetailReader As StreamReader = Nothing

                        Dim TemporalFile As String = String.Empty

                        Try

                            If String.Compare(PaymentFile.Extension, "_PMT.txt", True) = 0 Then

                                Dim DetailFileName As String = PaymentFile.FullName

                                If File.Exists(DetailFileName) Then

                                    DetailReader = New StreamReader(DetailFileName, GetEncoding(gSystemConfig.Encoding))


                                    ' The path is kept so the catch can reopen the file. If a
                                    ' failure happens before this point, TemporalFile is still
                                    ' empty.
                                    TemporalFile = DetailFileName

                                    Dim ListDetails As New List(Of CLS_InterphasePago)

                                    Dim ListaDoctosRelacionados As New List(Of CLS_InterphaseDoctoRelacionado)

                                    ' Each line is either a P line, which starts a new payment, or
                                    ' a DR line, which joins the pending documents. Trace for P,
                                    ' DR, DR, P, DR: the first payment gets two documents when the
                                    ' second P arrives, and the second payment gets one at end of
                                    ' stream.
                                    Do Until DetailReader.EndOfStream

                                        Dim PaymentLine As String = DetailReader.ReadLine()
                                        Dim lineVariablesD() As String = Microsoft.VisualBasic.Split(PaymentLine, "|")

                                        If Not lineVariablesD Is Nothing AndAlso PaymentLine.Trim <> String.Empty Then

                                            Dim PaymentItem As New CLS_InterphasePago

                                            With PaymentItem

                                                If lineVariablesD(0) = "P" Then

                                                    If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                                                        ' Same RFC configuration check as for invoices,
                                                        ' keyed on field 4 of the P line. The same message
                                                        ' maps to code 105 in the catch.
                                                        Dim RFCInstance As List(Of CLS_ConfiguracionInfo) = ListRFcsInterface.FindAll(Function(x) x.RfcCompany = GetStringValue(lineVariablesD, 4))

                                                        If RFCInstance Is Nothing Or RFCInstance.Count = 0 Then

                                                            Throw New Exception("No se encontro el catalogo de series del RFC empresario")

                                                        End If


                                                    End If

                                                    ' When a new P line arrives, the documents gathered
                                                    ' so far belong to the previous payment and are
                                                    ' attached before this payment is built. A previous
                                                    ' payment with no documents makes the file fail.
                                                    If PaymentCounter >= 1 AndAlso ListaDoctosRelacionados.Count >= 1 Then
                                                        ListDetails(PaymentCounter - 1).Documentos = ListaDoctosRelacionados
                                                        ListaDoctosRelacionados = New List(Of CLS_InterphaseDoctoRelacionado)
                                                    ElseIf PaymentCounter >= 1 And ListaDoctosRelacionados.Count = 0 Then
                                                        Throw New Exception("El archivo debe contener minimo un documento a relacionar por pago")
                                                    End If

                                                    .Version = GetStringValue(lineVariablesD, 1)

                                                    ' A control number is required. It is accepted when
                                                    ' VerificaPago finds it, or when field 24 equals the
                                                    ' CERRADO constant. Otherwise the file fails with a
                                                    ' message asking for the complement to be generated
                                                    ' in the ERP.
                                                    If GetStringValue(lineVariablesD, 2) <> String.Empty Then

                                                        If PaymentRequestDAO.VerificaPago(GetStringValue(lineVariablesD, 2), ConnectionString) Then
                                                            .NoDeControl = GetStringValue(lineVariablesD, 2)
                                                        ElseIf GetStringValue(lineVariablesD, 24) = CLS_PaymentRequestReceivedInfo.GetConst_CERRADO Then
                                                            .NoDeControl = GetStringValue(lineVariablesD, 2)
                                                        Else
                                                            Throw New Exception("El pago " & GetStringValue(lineVariablesD, 2) & " no existe en Facturak, por favor generar el complemento desde el ERP")
                                                        End If

                                                    Else

                                                        Throw New Exception("No se puede generar un pago sin referencia")

                                                    End If

                                                    .CuentaPago = GetStringValue(lineVariablesD, 3)
                                                    ' If evaluates only the chosen argument, so GetRfcCompany()
                                                    ' runs for every P line only outside MultiEmpresa mode.
                                                    .EmisorRFC = If(ConfigInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(lineVariablesD, 4), GetRfcCompany())
                                                    .RFC = GetStringValue(lineVariablesD, 5)
                                                    .RazonSocial = GetStringValue(lineVariablesD, 6)
                                                    .ReceptorEmail = GetStringValue(lineVariablesD, 7)
                                                    .FechaPago = GetStringValue(lineVariablesD, 8)
                                                    .FormaDePagoP = GetStringValue(lineVariablesD, 9)
                                                    .MonedaP = GetStringValue(lineVariablesD, 10)

                                                    ' Same rate rule as the invoice Paridad. MXN with 0
                                                    ' becomes 1, another currency with 0 throws and maps
                                                    ' to code 114, and outside this mode the value is
                                                    ' taken as sent.
                                                    If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                                                        If GetStringValue(lineVariablesD, 10) = "MXN" Then

                                                            .TipoCambioP = If(GetDecimalValue(lineVariablesD, 11) = 0, 1, GetDecimalValue(lineVariablesD, 11))

                                                        Else

                                                            If GetDecimalValue(lineVariablesD, 11) = 0 Then

                                                                Throw New Exception("Se requiere un tipo de cambio Pago")

                                                            Else

                                                                .TipoCambioP = GetDecimalValue(lineVariablesD, 11)

                                                            End If

                                                        End If

                                                    Else

                                                        .TipoCambioP = GetDecimalValue(lineVariablesD, 11)

                                                    End If


                                                    .IdSucursal = GetDecimalValue(lineVariablesD, 12)
                                                    .NumOperacion = GetStringValue(lineVariablesD, 13)
                                                    .RfcEmisorCtaOrd = GetStringValue(lineVariablesD, 14)
                                                    .NomBancoOrdExt = GetStringValue(lineVariablesD, 15)
                                                    .CtaOrdenante = GetStringValue(lineVariablesD, 16)
                                                    .RfcEmisorCtaBen = GetStringValue(lineVariablesD, 17)
                                                    .CtaBeneficiario = GetStringValue(lineVariablesD, 18)
                                                    .TipoCadPago = GetStringValue(lineVariablesD, 19)
                                                    .CertPago = GetStringValue(lineVariablesD, 20)
                                                    .CadPago = GetStringValue(lineVariablesD, 21)
                                                    .SelloPago = GetStringValue(lineVariablesD, 22)
                                                    .Monto = GetDecimalValue(lineVariablesD, 23)
                                                    .FacturakFileNameTXT = PaymentFile.Name
                                                    .Estatus = GetStringValue(lineVariablesD, 24)

                                                    .Observaciones = GetStringValue(lineVariablesD, 25)
                                                    .Observaciones2 = GetStringValue(lineVariablesD, 26)
                                                    .Observaciones3 = GetStringValue(lineVariablesD, 27)
                                                    .Observaciones4 = GetStringValue(lineVariablesD, 28)
                                                    .Observaciones5 = GetStringValue(lineVariablesD, 29)
                                                    .Observaciones6 = GetStringValue(lineVariablesD, 30)
                                                    .Observaciones7 = GetStringValue(lineVariablesD, 31)
                                                    .Observaciones8 = GetStringValue(lineVariablesD, 32)
                                                    .Observaciones9 = GetStringValue(lineVariablesD, 33)
                                                    .Observaciones10 = GetStringValue(lineVariablesD, 34)

                                                    .Extranumerico = GetDecimalValue(lineVariablesD, 35)
                                                    .Extranumerico2 = GetDecimalValue(lineVariablesD, 36)
                                                    .Extranumerico3 = GetDecimalValue(lineVariablesD, 37)
                                                    .Extranumerico4 = GetDecimalValue(lineVariablesD, 38)
                                                    .Extranumerico5 = GetDecimalValue(lineVariablesD, 39)
                                                    .Extranumerico6 = GetDecimalValue(lineVariablesD, 40)
                                                    .Extranumerico7 = GetDecimalValue(lineVariablesD, 41)
                                                    .Extranumerico8 = GetDecimalValue(lineVariablesD, 42)
                                                    .Extranumerico9 = GetDecimalValue(lineVariablesD, 43)
                                                    .Extranumerico10 = GetDecimalValue(lineVariablesD, 44)

                                                    ' Trailing fields depend on the element count. With
                                                    ' 47 or 48 elements, fields 45 and 46 are the
                                                    ' relation and ERPProcesado is 47. With 49,
                                                    ' IDCliente is 47 and ERPProcesado 48. With 50,
                                                    ' esEditable is 48 and ERPProcesado 49. Above 50,
                                                    ' none of these are set. At 46 or fewer,
                                                    ' ERPProcesado comes from 45.
                                                    If lineVariablesD.Count > 46 Then

                                                        If lineVariablesD.Count > 46 And lineVariablesD.Count <= 48 Then

                                                            .TipoRelacionCFDIRelacionado = GetStringValue(lineVariablesD, 45)
                                                            .UUIDCFDIRelacionado = GetStringValue(lineVariablesD, 46)

                                                            .ERPProcesado = GetDecimalValue(lineVariablesD, 47)

                                                            .IDCliente = 0
                                                            .esEditable = False

                                                        End If


                                                        If lineVariablesD.Count = 49 Then

                                                            .TipoRelacionCFDIRelacionado = GetStringValue(lineVariablesD, 45)
                                                            .UUIDCFDIRelacionado = GetStringValue(lineVariablesD, 46)
                                                            .IDCliente = GetDecimalValue(lineVariablesD, 47)

                                                            .ERPProcesado = GetDecimalValue(lineVariablesD, 48)

                                                            .esEditable = False

                                                        End If

                                                        If lineVariablesD.Count = 50 Then

                                                            .TipoRelacionCFDIRelacionado = GetStringValue(lineVariablesD, 45)
                                                            .UUIDCFDIRelacionado = GetStringValue(lineVariablesD, 46)
                                                            .IDCliente = GetDecimalValue(lineVariablesD, 47)

                                                            .esEditable = If(GetDecimalValue(lineVariablesD, 48) = 1, True, False)

                                                            .ERPProcesado = GetDecimalValue(lineVariablesD, 49)

                                                        End If

                                                    Else

                                                        .ERPProcesado = GetDecimalValue(lineVariablesD, 45)

                                                        .IDCliente = 0
                                                        .esEditable = False

                                                    End If

                                                    'Agregamos item a listado de pagos

                                                    ListDetails.Add(PaymentItem)

                                                    ' The counter is incremented after the Add, so
                                                    ' PaymentCounter - 1 now points at this payment for
                                                    ' the next attachment.
                                                    PaymentCounter += 1

                                                Else


                                                    'Pagos Relacionados

                                                    Dim DoctoRelacionado As New CLS_InterphaseDoctoRelacionado

                                                    With DoctoRelacionado


                                                        ' Only DR lines are kept. A line with any other
                                                        ' first field builds an object that is dropped.
                                                        If lineVariablesD(0) = "DR" Then

                                                            .IdDocumento = GetStringValue(lineVariablesD, 1)
                                                            .NoDeControl = GetStringValue(lineVariablesD, 2)
                                                            .Serie = GetStringValue(lineVariablesD, 3)
                                                            .Folio = GetStringValue(lineVariablesD, 4)
                                                            .MonedaDR = GetStringValue(lineVariablesD, 5)
                                                            .MetodoDePagoDR = GetStringValue(lineVariablesD, 6)

                                                            ' Same rate rule for the related document. MXN with
                                                            ' 0 becomes 1, another currency with 0 throws and
                                                            ' maps to code 115.
                                                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                                                                If GetStringValue(lineVariablesD, 5) = "MXN" Then

                                                                    .TipoCambioDR = If(GetDecimalValue(lineVariablesD, 7) = 0, 1, GetDecimalValue(lineVariablesD, 7))

                                                                Else

                                                                    If GetDecimalValue(lineVariablesD, 7) = 0 Then

                                                                        Throw New Exception("Se requiere un tipo de cambio Documento relacionado")

                                                                    Else

                                                                        .TipoCambioDR = GetDecimalValue(lineVariablesD, 7)

                                                                    End If

                                                                End If

                                                            Else

                                                                .TipoCambioDR = GetDecimalValue(lineVariablesD, 7)

                                                            End If

                                                            .NumParcialidad = GetDecimalValue(lineVariablesD, 8)
                                                            .ImpSaldoAnt = GetDecimalValue(lineVariablesD, 9)
                                                            .ImpPagado = GetDecimalValue(lineVariablesD, 10)
                                                            .ImpSaldoInsoluto = GetDecimalValue(lineVariablesD, 11)
                                                            .Observaciones = GetStringValue(lineVariablesD, 12)
                                                            .Observaciones2 = GetStringValue(lineVariablesD, 13)
                                                            .Observaciones3 = GetStringValue(lineVariablesD, 14)
                                                            .Observaciones4 = GetStringValue(lineVariablesD, 15)
                                                            .Observaciones5 = GetStringValue(lineVariablesD, 16)
                                                            .Observaciones6 = GetStringValue(lineVariablesD, 17)
                                                            .Observaciones7 = GetStringValue(lineVariablesD, 18)
                                                            .Observaciones8 = GetStringValue(lineVariablesD, 19)
                                                            .Observaciones9 = GetStringValue(lineVariablesD, 20)
                                                            .Observaciones10 = GetStringValue(lineVariablesD, 21)
                                                            .Extranumerico = GetDecimalValue(lineVariablesD, 22)
                                                            .Extranumerico2 = GetDecimalValue(lineVariablesD, 23)
                                                            .Extranumerico3 = GetDecimalValue(lineVariablesD, 24)
                                                            .Extranumerico4 = GetDecimalValue(lineVariablesD, 25)
                                                            .Extranumerico5 = GetDecimalValue(lineVariablesD, 26)
                                                            .Extranumerico6 = GetDecimalValue(lineVariablesD, 27)
                                                            .Extranumerico7 = GetDecimalValue(lineVariablesD, 28)
                                                            .Extranumerico8 = GetDecimalValue(lineVariablesD, 29)
                                                            .Extranumerico9 = GetDecimalValue(lineVariablesD, 30)
                                                            .Extranumerico10 = GetDecimalValue(lineVariablesD, 31)

                                                            ListaDoctosRelacionados.Add(DoctoRelacionado)


                                                        End If

                                                    End With

                                                End If

                                            End With

                                        End If

                                        'Agregar doctos relacionados al ultimo pago pendiente
                                        If DetailReader.EndOfStream AndAlso PaymentCounter >= 1 AndAlso ListaDoctosRelacionados.Count >= 1 Then
                                            ' This check runs after every line but only fires once
                                            ' the stream is exhausted, handing the pending
                                            ' documents to the last payment. The
                                            ' at-least-one-document rule is only enforced when a
                                            ' later P line arrives, so the last payment is not
                                            ' checked.
                                            ListDetails(PaymentCounter - 1).Documentos = ListaDoctosRelacionados
                                            ListaDoctosRelacionados = New List(Of CLS_InterphaseDoctoRelacionado)
                                        End If

                                    Loop

                                    DetailReader.Close()
                                    DetailReader.Dispose()

                                    'Creamos directorio
                                    FolderToInsert = String.Format("{0}\RecepcionFactura-{1}-{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM"), "Pago")
                                    ' Every payment file goes to the fixed -Pago folder for the
                                    ' current month. No part of the path comes from file content,
                                    ' so no containment check is made.
                                    If Not Directory.Exists(FolderToInsert) Then
                                        Directory.CreateDirectory(FolderToInsert)
                                    End If

                                    ' As with invoices, any same-named archived copy is deleted
                                    ' before the move. InsertPago runs only after the file has
                                    ' been moved.
                                    Dim DetailPMTPath As String = Path.Combine(FolderToInsert, PaymentFile.Name)
                                    If File.Exists(DetailPMTPath) Then  'eliminamos previamente si existe
                                        File.Delete(DetailPMTPath)
                                    End If

                                    'Reubicamos archivos
                                    File.Move(DetailFileName, DetailPMTPath)

                                    InsertPago(ListDetails)


                                End If

                            End If

                        Catch ex As Exception

                            If Not DetailReader Is Nothing Then
                                DetailReader.Close()
                                DetailReader.Dispose()
                            End If

                            'Se agrega bitácora para errores de video 140176 para no duplicar facturas timbradas del lado de Terra
                            If gSystemConfig.FeedBackProcess = CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra Then

                                Dim codError As String = String.Empty
                                Dim CampoError As String = String.Empty
                                Dim numMove As String = String.Empty
                                Dim TotalElementsCounter As Integer = 0


                                ' Reopens the payment file and splits its whole content on "|".
                                ' The combined field count of every line is compared against 49
                                ' below.
                                DetailReader = New StreamReader(TemporalFile, GetEncoding(gSystemConfig.Encoding))

                                Dim validPG() As String = DetailReader.ReadToEnd().Split("|")
                                TotalElementsCounter = validPG.Length
                                DetailReader.Close()
                                DetailReader.Dispose()

                                ' Codes are chosen by message in order: 106, 105, 114 for a
                                ' missing payment rate, 115 for a missing document rate. Under 49
                                ' fields the code is 108. After that
                                ' VerificarCamposObligatoriosPagos is consulted, and 101 with the
                                ' raw message is the fallback.
                                If ex.Message.Contains("Se recibieron mas de una factura en el archivo. Solo se puede colocar una factura por archivo.") Then

                                    CampoError = "106"
                                    numMove = "Más de una operación por archivo"
                                    codError = ex.Message.Replace("HR:", String.Empty).Replace("Hr:", String.Empty).Replace("hr:", String.Empty)

                                Else

                                    If ex.Message.Contains("No se encontro el catalogo de series del RFC empresario") Then

                                        CampoError = "105"
                                        numMove = "No se encontro el catalogo de series del RFC empresario"
                                        codError = "Campo Serie virgen"

                                    Else

                                        If ex.Message.Contains("Se requiere un tipo de cambio Pago") Then

                                            CampoError = "114"
                                            numMove = "Se requiere un tipo de cambio Pago"
                                            codError = "Sin tipo cambio Pago"

                                        Else

                                            If ex.Message.Contains("Se requiere un tipo de cambio Documento relacionado") Then

                                                CampoError = "115"
                                                numMove = "Se requiere un tipo de cambio Documento relacionado"
                                                codError = "Sin tipo cambio DR"

                                            Else

                                                If TotalElementsCounter < 49 Then

                                                    CampoError = "108"
                                                    numMove = "Layout 2.0"
                                                    codError = "No es HR"

                                                Else

                                                    'Realizamos validacion de elementos del archivo

                                                    Dim ListWarning As List(Of String) = VerificarCamposObligatoriosPagos(validPG)

                                                    If Not ListWarning Is Nothing AndAlso ListWarning.Count > 0 Then

                                                        CampoError = ListWarning(0).ToString()
                                                        numMove = ListWarning(1).ToString()
                                                        codError = ListWarning(2).ToString()

                                                    Else

                                                        CampoError = "101"
                                                        numMove = "NOK"
                                                        codError = ex.Message.Replace("HR:", String.Empty).Replace("Hr:", String.Empty).Replace("hr:", String.Empty)

                                                    End If

                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                                ' Payment results carry an empty serie, UUID and stamping date.
                                ' The folio is field 4 of the reopened content.
                                CreateFileCodTerra(PaymentFile.Name, String.Empty, String.Empty, GetDecimalValue(validPG, 4), CampoError, String.Format("{0}: {1}", numMove, codError), String.Empty)

                            End If

                            Dim exMOvingError As String = "Error al procesar el archivo: " & PaymentFile.Name & ": " & ex.Message
                            ex = New CoreException(ex.Message, exMOvingError)
                            ' The error is recorded and the loop continues with the next payment
                            ' file. FolderToInsert is the one last assigned in this run.
                            CoreException.CoreException_MoverArchivosImportacion_AErrorPago(PaymentFile.Name, FolderToInsert)
                            CoreException.CoreException_EnviarCorreoError("Error al procesar el archivo: " & PaymentFile.Name, String.Empty)
                            MOD_Interfase.SetNewMensaje((exMOvingError))

                        End Try

                    Next
                End If

            End If

        Catch ex As System.Exception

            ' The original exception is not kept as InnerException; only its message survives,
            ' behind the fixed prefix. It is written to the console before being thrown to the
            ' caller.
            Dim INFO As String = String.Format("No es posible ejecutar la opción Importar Documentos [Facturak]: {0}", ex.Message)
            Console.WriteLine(INFO)
            Throw New Exception(INFO)

        End Try

    End Sub


    ''' <summary>
    ''' A Nothing reader returns Nothing. An empty stream returns a one-element array holding an
    ''' empty string, because ReadToEnd yields "" rather than Nothing.
    ''' </summary>
    Private Function GetHeaderValues(Reader As StreamReader) As String()

        Dim HeaderValues() As String = Nothing

        If Not Reader Is Nothing Then
            Dim LineString As String = Reader.ReadToEnd()
            If Not LineString Is Nothing Then HeaderValues = LineString.Split("|")
        End If

        Return HeaderValues

    End Function

    ''' <summary>
    ''' Removes only the Environment.NewLine sequence, so on Windows a lone LF or CR stays. A
    ''' Nothing value throws NullReferenceException.
    ''' </summary>
    Private Function RemoveCRLF(Value As String) As String
        RemoveCRLF = Value.Replace(Environment.NewLine, String.Empty)
    End Function

    ''' <summary>
    ''' Both paths are made absolute and the base gets one trailing separator, so C:\input2 is not
    ''' treated as inside C:\input. With a base of C:\in, C:\in\RecepcionFactura-x passes, while
    ''' C:\in\..\out resolves to C:\out and fails. The comparison ignores case.
    ''' </summary>
    Private Function IsInsideFolder(BaseFolder As String, TargetFolder As String) As Boolean
        Dim BaseFull As String = Path.GetFullPath(BaseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim TargetFull As String = Path.GetFullPath(TargetFolder)
        Return TargetFull.StartsWith(BaseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Maps the configured encoding id to a .NET Encoding. Any id outside the four handled cases
    ''' falls back to Encoding.Default, the same result as Predefinido.
    ''' </summary>
    Private Function GetEncoding(EncodingID As Integer) As System.Text.Encoding

        Select Case EncodingID

            Case CLS_ConfiguracionInfo.eEncoding.Predefinido

                Return System.Text.Encoding.Default

            Case CLS_ConfiguracionInfo.eEncoding.ASCII

                Return System.Text.Encoding.ASCII

            Case CLS_ConfiguracionInfo.eEncoding.UTF7

                Return System.Text.Encoding.UTF7

            Case CLS_ConfiguracionInfo.eEncoding.UTF8

                Return System.Text.Encoding.UTF8

        End Select


        Return System.Text.Encoding.Default

    End Function

    ''' <summary>
    ''' Writes one result line per input file: empresario id, serie, folio, UUID, stamping date,
    ''' code and description, joined by "|". Every exception is swallowed, so a failure here never
    ''' interrupts the import and leaves no .chk file.
    ''' </summary>
    Public Sub CreateFileCodTerra(ByVal FileName As String, ByVal UUID As String, ByVal Serie As String, ByVal Folio As String, ByVal Codigo As String, ByVal Descripcion As String, ByVal FechaTimbrado As String)
        Try

            ' The empresario id is the second underscore-separated part of the name:
            ' ACC01_123_X.txt gives 123. A name without an underscore throws, and the catch then
            ' skips writing the file.
            Dim IDEmpresario As String = FileName.Split("_")(1)
            Dim FolderInterfaces As String = System.IO.Directory.GetParent(gSystemConfig.OutputDirectory).FullName
            ' The .chk file goes to the parent folder of OutputDirectory, named after the input
            ' file minus its last four characters: ACC01_123_X.txt becomes ACC01_123_X.chk.
            Dim PathFiles As String = String.Format("{0}\{1}.chk", FolderInterfaces, Mid(FileName, 1, FileName.Length - 4))

            ' An existing .chk file is never overwritten, so the first result written for a file
            ' name is the one kept.
            If File.Exists(PathFiles) Then Exit Sub

            'Preparamos contenido
            'Campos de contenido:
            'IDEmpresario|Serie|Folio|UUID|FechaTimbrado|CodError|Descripcion

            Dim fs As FileStream = File.Create(PathFiles)
            ' UTF8Encoding(True) asks for a byte-order mark, but GetBytes never emits one, so the
            ' file holds only the UTF-8 bytes of the line.
            Dim info As Byte() = New UTF8Encoding(True).GetBytes(String.Format("{0}|{1}|{2}|{3}|{4}|{5}|{6}", IDEmpresario, Serie, Folio, UUID, FechaTimbrado, Codigo, Descripcion))
            ' Add some information to the file.
            fs.Write(info, 0, info.Length)
            fs.Close()

        Catch ex As Exception

        End Try
    End Sub

#Region "ValidCamposObligatorios"

    ''' <summary>
    ''' Collects one HTML-separated message per empty field. Every index read lies between 1 and 53,
    ''' so the array needs at least 54 elements; the caller only calls it at 83 or more. Returns an
    ''' empty list when nothing is missing, else code 106, label Layout 2.0 and the joined messages.
    ''' </summary>
    Public Function VerificarCamposObligatorios(ByVal HeaderString() As String) As List(Of String)

        Dim WarningList As New List(Of String)

        Dim Errores As String = String.Empty

        'Tipo Comprobante
        If String.IsNullOrEmpty(HeaderString(1)) Then
            Errores += "- El tipo de comprobante es obligatorio." & " <br/>"
        End If

        'Folio
        If String.IsNullOrEmpty(HeaderString(2)) Then
            Errores += "- El Folio es obligatorio." & " <br/>"
        End If

        'Serie
        If String.IsNullOrEmpty(HeaderString(3)) Then
            Errores += "- La serie es obligatoria." & " <br/>"
        End If

        'Forma Pago
        If String.IsNullOrEmpty(HeaderString(8)) Then
            Errores += "- La forma de pago es obligatoria." & " <br/>"
        End If

        'Tipo Comprobante
        If String.IsNullOrEmpty(HeaderString(10)) Then
            Errores += "- El tipo de comprobante es obligatorio." & " <br/>"
        End If

        'Paridad
        If String.IsNullOrEmpty(HeaderString(12)) Then
            Errores += "- La paridad es obligatoria." & " <br/>"
        End If

        'Numero Control
        If String.IsNullOrEmpty(HeaderString(14)) Then
            Errores += "- El número de control es obligatorio." & " <br/>"
        End If

        'Receptor - RFC
        If String.IsNullOrEmpty(HeaderString(19)) Then
            Errores += "- El RFC es obligatorio." & " <br/>"
        End If

        'Receptor - Nombre Comercial
        If String.IsNullOrEmpty(HeaderString(20)) Then
            Errores += "- El nombre comercial es obligatorio." & " <br/>"
        End If

        'Receptor - Razon Social
        If String.IsNullOrEmpty(HeaderString(21)) Then
            Errores += "- La razón social es obligatoria." & " <br/>"
        End If

        'Receptor - Domicilio fiscal  - Calle
        If String.IsNullOrEmpty(HeaderString(22)) Then
            Errores += "- La calle es obligatoria." & " <br/>"
        End If

        'Receptor - Domicilio fiscal  - Numero exterior
        If String.IsNullOrEmpty(HeaderString(23)) Then
            Errores += "- El número exterior es obligatorio." & " <br/>"
        End If

        ' Receptor - Domicilio fiscal  - Numero interior
        If String.IsNullOrEmpty(HeaderString(24)) Then
            Errores += "- El número interior es obligatorio." & " <br/>"
        End If

        'Receptor - Domicilio fiscal  - Colonia
        If String.IsNullOrEmpty(HeaderString(27)) Then
            Errores += "- La colonia es obligatoria." & " <br/>"
        End If

        'Receptor - Domicilio fiscal  - Municipio
        If String.IsNullOrEmpty(HeaderString(29)) Then
            Errores += "- El municipio es obligatorio." & " <br/>"
        End If

        'Receptor - Domicilio fiscal  - Estado
        If String.IsNullOrEmpty(HeaderString(30)) Then
            Errores += "- El estado es obligatorio." & " <br/>"
        End If

        'Receptor - Domicilio fiscal  - Pais
        If String.IsNullOrEmpty(HeaderString(31)) Then
            Errores += "- El pais es obligatorio." & " <br/>"
        End If

        'Receptor - Domicilio fiscal  - Codigo Postal
        If String.IsNullOrEmpty(HeaderString(32)) Then
            Errores += "- El codigo postal es obligatorio." & " <br/>"
        End If

        'Residencia Fiscal
        If String.IsNullOrEmpty(HeaderString(41)) Then
            Errores += "- La residencia fiscal es obligatoria." & " <br/>"
        End If

        'Numero de Identificación fiscal
        If String.IsNullOrEmpty(HeaderString(42)) Then
            Errores += "- El numero de identificación fiscal es obligatorio." & " <br/>"
        End If

        'Estatus
        If String.IsNullOrEmpty(HeaderString(51)) Then
            Errores += "- El estatus es obligatorio." & " <br/>"
        End If

        'Observaciones 1
        If String.IsNullOrEmpty(HeaderString(52)) Then
            Errores += "- Las observaciones son obligatorias." & " <br/>"
        End If

        'Usuario CFDI
        If String.IsNullOrEmpty(HeaderString(53)) Then
            Errores += "- El usuario CFDI es obligatorio." & " <br/>"
        End If
        ' String.IsNullOrEmpty does not count whitespace as empty, so a field holding only spaces
        ' passes every check above.
        If Not String.IsNullOrEmpty(Errores) Then

            WarningList.Add("106")
            WarningList.Add("Layout 2.0")
            WarningList.Add(String.Format("{0}", Errores))

        End If


        Return WarningList

    End Function

#End Region

    ''' <summary>
    ''' Returns the whole series catalog, read through CONFIG.CONN_STRING_BOOK rather than the
    ''' instance connection. It returns Nothing when the table name for CATALOGO_SERIES cannot be
    ''' resolved. ImportDocuments filters the result in memory by RFCEMPRESARIO and CODIGOCONTABLE
    ''' and reads its serie column.
    ''' </summary>
    Public Function GetSeriesTerra() As DataTable
        Try

            Dim ResultTable As DataTable

            Dim DatabaseName As String = New CLS_MAESTRA With {.ConnectionString = CONFIG.CONN_STRING_BOOK}.GetHeaderTableName("CATALOGO_SERIES")


            If Not String.IsNullOrEmpty(DatabaseName) Then

                ResultTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from [{0}]", DatabaseName), CONFIG.CONN_STRING_BOOK)

            Else

                ResultTable = Nothing

            End If

            Return ResultTable

        Catch ex As Exception

            ' Rethrows as a new Exception that carries only the message. The original type and
            ' stack trace are not kept.
            Throw New Exception(ex.Message)


        End Try
    End Function

    'Add Oct20, 2019
    Public Function GetNC() As Integer
        ' Returns the SERIE of the first GEN_SERIES row whose NOMBRE is NC, converted implicitly
        ' to Integer, or 0 when no row matches. The table name is resolved through CLS_MAESTRA on
        ' the instance connection.
        Dim DatabaseName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName("GEN_SERIES")
        Dim Tabla As String = DatabaseName
        Dim Dataview As DataTable

        GetNC = 0
        Dataview = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from [{0}] where NOMBRE = 'NC'", Tabla), ConnectionString)

        If Dataview.Rows.Count > 0 Then
            GetNC = Dataview.Rows(0).Item("SERIE")
        End If

    End Function

    'Add Dic 05, 2019
    Public Function GetCatalogoSeries(Serie As String) As DataRow
        ' Joins CATALOGO_SERIES to GEN_SERIES on IDSERIE and returns the first row whose
        ' GEN_SERIES.SERIE equals the argument, or Nothing when none matches.
        Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim DatabaseSerie As String = Maestra.GetHeaderTableName("CATALOGO_SERIES")
        Dim DatabaseGenSeries As String = Maestra.GetHeaderTableName("GEN_SERIES")
        Dim TablaSerie As String = DatabaseSerie
        Dim TablaGenSerie As String = DatabaseGenSeries
        Dim Dataview As DataTable
        Dim rowSerie As DataRow
        ' A Nothing serie is treated as empty, and single quotes are doubled before the value is
        ' placed in the SQL literal: O'X is sent as O''X.
        Dataview = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select a.SERIE, a.CODIGOCONTABLE, a.RFCEMPRESARIO from {0} as a INNER JOIN [{1}] as b on (a.IDSERIE = b.IDSERIE) where b.SERIE = '{2}'", TablaSerie, TablaGenSerie, If(Serie, String.Empty).Replace("'", "''")), ConnectionString)

        If Dataview.Rows.Count > 0 Then
            rowSerie = Dataview.Rows(0)
        Else
            rowSerie = Nothing
        End If

        Return rowSerie

    End Function

#Region "ValidCamposObligatorios"

    ''' <summary>
    ''' Same contract as VerificarCamposObligatorios. Every index read lies between 1 and 13, so the
    ''' array needs at least 14 elements; the caller only calls it at 49 or more. It returns an
    ''' empty list, or code 106, Layout 2.0 and the joined messages.
    ''' </summary>
    Public Function VerificarCamposObligatoriosPagos(ByVal HeaderString() As String) As List(Of String)

        Dim WarningList As New List(Of String)

        Dim Errores As String = String.Empty

        'Serie
        If String.IsNullOrEmpty(HeaderString(1)) Then
            Errores += "- La serie es obligatoria." & " <br/>"
        End If

        'Tipo Comprobante
        If String.IsNullOrEmpty(HeaderString(2)) Then
            Errores += "- El tipo de comprobante es obligatorio." & " <br/>"
        End If

        'Recepcion ID
        If String.IsNullOrEmpty(HeaderString(3)) Then
            Errores += "- El ID de recepción es obligatorio." & " <br/>"
        End If

        'Forma de Pago
        If String.IsNullOrEmpty(HeaderString(6)) Then
            Errores += "- La forma de pago es obligatoria." & " <br/>"
        End If

        'Tipo de Cambio
        If String.IsNullOrEmpty(HeaderString(7)) Then
            Errores += "- El tipo de cambio es obligatorio." & " <br/>"
        End If

        ''Monto
        If String.IsNullOrEmpty(HeaderString(9)) Then
            Errores += "- El monto es obligatorio." & " <br/>"
        End If


        'Receptor - RFC
        If String.IsNullOrEmpty(HeaderString(10)) Then
            Errores += "- El RFC receptor es obligatorio." & " <br/>"
        End If

        'Receptor - Razon Social
        If String.IsNullOrEmpty(HeaderString(11)) Then
            Errores += "- La razón social de receptor es obligatoria." & " <br/>"
        End If

        'Relacionados - Serie
        If String.IsNullOrEmpty(HeaderString(13)) Then
            Errores += "- La serie relacionada es obligatoria." & " <br/>"
        End If

        If Not String.IsNullOrEmpty(Errores) Then

            WarningList.Add("106")
            WarningList.Add("Layout 2.0")
            WarningList.Add(String.Format("{0}", Errores))

        End If

        Return WarningList

    End Function

#End Region

    ''' <summary>
    ''' Obtener RFC de Compania
    ''' </summary>
    ''' <returns></returns>
    Private Function GetRfcCompany() As String

        ' Returns an empty string when no company record exists; a failed lookup throws. Each call
        ' queries the database again.
        Dim responseString As String = String.Empty

        Try

            ' Reads through CONFIG.SystemConnectionString, not the instance connection string.
            ' Each call queries again, and it is made for every VENTA header or P line outside
            ' MultiEmpresa mode and for every older-layout header.
            Dim objResponse As CLS_CompaniaInfo = New CLS_CompaniaBAL With {.ConnectionString = CONFIG.SystemConnectionString}.GetCompaniaInfo()

            If Not objResponse Is Nothing Then

                responseString = objResponse.Rfc


            End If

        Catch ex As System.Exception

            ' A bare Throw rethrows the original exception with its stack trace, so callers see
            ' the same exception type the lookup raised.
            Throw

        End Try



        Return responseString

    End Function


End Class
End Namespace
