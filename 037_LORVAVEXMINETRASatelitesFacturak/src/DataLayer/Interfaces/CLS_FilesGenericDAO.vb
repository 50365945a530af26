' Imports pipe-delimited invoice and payment interface files from the configured input folder into
' the database, using the inherited Insert and InsertPago calls. ImportDocuments first lists .dig
' header files. For each one it reads the matching .cpo detail file and an optional .com
' foreign-trade file, and fills one operation object in either the 3.3 layout or the older layout.
' It then closes the readers, moves the files into a monthly archive folder and only after that
' calls Insert. Only when the folder yields no .dig match at all are the .pag files read, line by
' line, into payments with their related documents for InsertPago. The shared gSystemConfig
' supplies the folder, encoding, branch prefix and client message, and outputdirectory carries the
' latest archive folder into each per-file error handler.
Imports System.IO
Imports System.Text
Imports System.Transactions
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces


    ''' <summary>
    ''' Imports pipe-delimited invoice files (.dig header, .cpo details, optional .com foreign-trade
    ''' data) and .pag payment files from the configured input folder. Each file is archived in a
    ''' monthly folder before its record is saved.
    ''' </summary>
    Public Class CLS_FilesGenericDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "METODOS"

#Region "CONTRUCTOR"
        ''' <summary>
        ''' The connection string goes to the base class unchanged and nothing else is set up here.
        ''' ImportDocuments throws at once when gSystemConfig is Nothing, so the global
        ''' configuration must be loaded before that method is called.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub
#End Region

        ''' <summary>
        ''' Processes every .dig group in the input folder, or the .pag files when there are no .dig
        ''' files. Throws only when the configuration or input folder is missing or the folder
        ''' cannot be listed. Each file that fails is moved aside and reported without stopping the
        ''' run.
        ''' </summary>
        Public Sub ImportDocuments()
            ' Two levels of error handling meet here. This outer Try sees only problems that stop
            ' the whole run. Each file inside the loops has its own Try, so a bad file is reported
            ' and moved aside while the loop continues with the next file.
            Try

                'Verificamos que se tenga configurado el directorio de entrada
                If Not gSystemConfig Is Nothing Then
                    ' A Nothing or empty InputDirectory skips all work and raises the message in
                    ' the matching Else near the end of the method. The outer catch then prefixes
                    ' that message with the method name and throws it again.
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' The empty instance created here is replaced by the result of
                        ' LoadConfiguracionInterfase two lines later. Only InterfaseType is read
                        ' from it afterwards: in the 3.3 header and in each H line of a payment
                        ' file.
                        Dim oConfiguracion As CLS_ConfiguracionInfo = New CLS_ConfiguracionInfo
                        ' The interface configuration is loaded once per call, before any file is
                        ' opened. Every file processed in this run therefore sees the same
                        ' interface type, even if the stored setting changes while the run is in
                        ' progress.
                        Dim bConfigurator As CLS_ConfiguracionBAL = New CLS_ConfiguracionBAL
                        ' The interface type loaded here decides whether the emitter RFC is taken
                        ' from the file or from the company data.
                        oConfiguracion = bConfigurator.LoadConfiguracionInterfase()
                        ' This variable lives for the whole run and is never reset per file. It is
                        ' written when an invoice or payment file gets its archive folder, and it
                        ' is read by the error movers in both catch blocks.
                        Dim outputdirectory As String = ""
                        Dim files As String()
                        ' A three-letter pattern such as "*.dig" also matches longer extensions
                        ' like ".digx", so each file's extension is checked again below.
                        files = Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")

                        ' The payment import is the Else of this test, so .pag files are read only
                        ' in a run that finds no file matching *.dig. A folder holding even one
                        ' such match, including a longer extension the pattern also returns,
                        ' leaves every .pag file for a later run.
                        If Not files Is Nothing AndAlso files.Length > 0 Then
                            ' Files are handled in the order Directory.GetFiles returns them. That
                            ' order is not guaranteed to be sorted by name or date, so no invoice
                            ' may depend on another one having been imported earlier in the same
                            ' run.
                            For Each sFile As String In files
                                ' The three readers are declared inside the loop and start as
                                ' Nothing for each file. The catch block can then tell which of
                                ' them were opened before a failure and close only those.
                                Dim info As FileInfo = New FileInfo(sFile)
                                Dim Stream As System.IO.StreamReader = Nothing
                                Dim StreamCPO As System.IO.StreamReader = Nothing
                                Dim StreamCOM As System.IO.StreamReader = Nothing
                                ' Everything from the extension check to the Insert call runs
                                ' inside this per-file Try. Any exception, from a short record to
                                ' a failed database insert, lands in the catch below, which
                                ' reports this file and lets the loop continue.
                                Try
                                    ' This keeps only files whose extension is exactly .dig, in
                                    ' any letter case.
                                    If String.Compare(info.Extension, ".dig", True) = 0 Then
                                        ' ArchivoFT is simply the full path of the listed .dig
                                        ' file. It is checked for existence again below, and it is
                                        ' moved into the archive under its own name before the
                                        ' record is inserted.
                                        Dim ArchivoFT As String = info.FullName
                                        ' The companion names swap the extension, so "A1.dig"
                                        ' gives "A1.cpo" and "A1.com". Replace changes every
                                        ' occurrence of the extension text in the full path.
                                        Dim ArchivoCP As String = Replace(info.FullName, info.Extension, ".cpo")
                                        Dim ArchivoCMO As String = Replace(info.FullName, info.Extension, ".com")
                                        ' Both the header and the detail file must exist at this
                                        ' moment. If the .dig file disappears after the folder was
                                        ' listed, this test fails too, and the file is reported
                                        ' with the missing-detail message even when its .cpo is
                                        ' present.
                                        If File.Exists(ArchivoFT) AndAlso File.Exists(ArchivoCP) Then

                                            ' The header and detail files use the configured
                                            ' encoding. The .com file below always uses
                                            ' Encoding.Default.
                                            Stream = New System.IO.StreamReader(ArchivoFT, GetEncodingType(CType(gSystemConfig.Encoding, Integer)))
                                            StreamCPO = New System.IO.StreamReader(ArchivoCP, GetEncodingType(CType(gSystemConfig.Encoding, Integer)))
                                            If File.Exists(ArchivoCMO) Then
                                                ' Encoding.Default is the system ANSI code page on
                                                ' .NET Framework. The .com text is therefore decoded
                                                ' the same way whatever code gSystemConfig.Encoding
                                                ' holds, unless the file itself starts with a
                                                ' byte-order mark.
                                                StreamCOM = New System.IO.StreamReader(ArchivoCMO, System.Text.Encoding.Default)
                                            End If

                                            If Not Stream Is Nothing Then
                                                Dim data As String()
                                                ' The whole .dig file is one header record split on
                                                ' pipes. Line breaks are not separators, so a line
                                                ' break at the end of the file stays in the text of
                                                ' the last field that Split returns.
                                                Dim Values As String = Stream.ReadToEnd
                                                ' ReadToEnd returns an empty string rather than
                                                ' Nothing for an empty file. An empty .dig therefore
                                                ' reaches the split, gives a single empty element,
                                                ' and fails at the data(1) test through the per-file
                                                ' catch.
                                                If Not Values Is Nothing Then
                                                    ' Split keeps empty pieces, so "a||b" gives three
                                                    ' fields with an empty middle one, and every field
                                                    ' keeps a fixed position. A pipe inside a value adds
                                                    ' an extra piece and shifts all later fields by one.
                                                    data = Values.Split(New Char() {"|"c})
                                                    ' One operation object collects the header fields,
                                                    ' every detail line and the optional foreign-trade
                                                    ' node. It is passed to Insert only after all three
                                                    ' files have been read, closed and moved into the
                                                    ' archive folder.
                                                    Dim operation As New CLS_InterfaseGenericOperationInfo
                                                    ' data(1) is read without a length check, so a .dig
                                                    ' file with no pipe throws here and the per-file
                                                    ' catch handles it. The value "3.3" selects the
                                                    ' newer layout. Any other value uses the older
                                                    ' layout, in which field 1 is the document type.
                                                    If data(1) = "3.3" Then
                                                        With operation
                                                            ' If evaluates only the chosen arm, so GetCompanyEmisorRfc
                                                            ' queries the company data only outside
                                                            ' MultiEmpresa mode. The file fails when
                                                            ' that lookup fails and the interface is not
                                                            ' MultiEmpresa.
                                                            .RfcEmisor = If(oConfiguracion.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(data, 2), GetCompanyEmisorRfc)
                                                            ' In this branch field 1 has just been compared with
                                                            ' "3.3", so Version holds the text returned by
                                                            ' GetStringValue for that field.
                                                            .Version = GetStringValue(data, 1)
                                                            ' TipoComprobante, Sucursal, Receptor,
                                                            ' DomicilioFical and EntregarA are written through
                                                            ' without being created here. They must already
                                                            ' exist on a new CLS_InterfaseGenericOperationInfo,
                                                            ' or these assignments would throw and fail the
                                                            ' file.
                                                            .TipoComprobante.Descripcion = GetStringValue(data, 3)
                                                            ' The folio is read as a decimal and then turned
                                                            ' back into text. Leading zeros are therefore not
                                                            ' kept: a value that parses as 123 is stored as
                                                            ' "123", whatever padding the file used.
                                                            .FolioNumber = CType(GetDecimalValue(data, 4), String)
                                                            ' The same field 5 is read again by direct index,
                                                            ' and trimmed, when the archive folder is built. The
                                                            ' series therefore both labels the document and
                                                            ' selects its archive subfolder.
                                                            .FolioSerie = GetStringValue(data, 5)
                                                            ' Convert.ToInt32 on a Decimal rounds half to even,
                                                            ' so 2.5 gives 2 and 3.5 gives 4.
                                                            .Sucursal.Id = Convert.ToInt32(GetDecimalValue(data, 6))
                                                            ' Field 7 is never read in the 3.3 layout. In the
                                                            ' same way, the older layout below skips field 5, so
                                                            ' positions after the branch id are shifted by one
                                                            ' in each layout.
                                                            .FormaPago = GetStringValue(data, 8)
                                                            .CondicionesPago = GetStringValue(data, 9)
                                                            .MetodoPago = GetStringValue(data, 10)
                                                            .MotivoDescuento = GetStringValue(data, 11)
                                                            .Moneda = GetStringValue(data, 12)
                                                            .Paridad = GetDecimalValue(data, 13)
                                                            .NumeroControl = GetStringValue(data, 14)
                                                            .NumeroOrden = GetStringValue(data, 15)
                                                            .NumeroRemision = GetStringValue(data, 16)
                                                            .TipoRelacionCFDIRelacionado = GetStringValue(data, 17)
                                                            .UUIDCFDIRelacionado = GetStringValue(data, 18)
                                                            .Receptor.ClaveCliente = GetStringValue(data, 19)
                                                            .Receptor.Rfc = GetStringValue(data, 20)
                                                            .Receptor.NombreComercial = GetStringValue(data, 21)
                                                            .Receptor.RazonSocial = GetStringValue(data, 22)
                                                            .Receptor.DomicilioFical.Calle = GetStringValue(data, 23)
                                                            .Receptor.DomicilioFical.noExterior = GetStringValue(data, 24)
                                                            .Receptor.DomicilioFical.noInterior = GetStringValue(data, 25)
                                                            .Receptor.DomicilioFical.Referencia = GetStringValue(data, 26)
                                                            .Receptor.DomicilioFical.Colonia = GetStringValue(data, 27)
                                                            .Receptor.DomicilioFical.Localidad = GetStringValue(data, 28)
                                                            .Receptor.DomicilioFical.Municipio = GetStringValue(data, 29)
                                                            .Receptor.DomicilioFical.Estado = GetStringValue(data, 30)
                                                            .Receptor.DomicilioFical.Pais = GetStringValue(data, 31)
                                                            .Receptor.DomicilioFical.CodigoPostal = GetStringValue(data, 32)
                                                            .Receptor.Email = GetStringValue(data, 33)
                                                            .EntregarA.NombreComercial = GetStringValue(data, 34)
                                                            .EntregarA.RazonSocial = GetStringValue(data, 35)
                                                            .EntregarA.DomicilioFical.Calle = GetStringValue(data, 36)
                                                            .EntregarA.DomicilioFical.Estado = GetStringValue(data, 37)
                                                            .EntregarA.DomicilioFical.Pais = GetStringValue(data, 38)

                                                            ' Fields 39 to 41, like the version, related-CFDI
                                                            ' fields and MontoCFDisRelacionados, exist only in
                                                            ' the 3.3 layout. The older layout never sets these
                                                            ' properties, so they keep the defaults of a new
                                                            ' operation there.
                                                            .ResidenciaFiscal = GetStringValue(data, 39)
                                                            .NumRegIdTrib = GetStringValue(data, 40)
                                                            .UsoCFDI = GetStringValue(data, 41)

                                                            ' The totals are copied exactly as the file gives
                                                            ' them. Nothing here checks that Subtotal,
                                                            ' discounts, taxes and withholdings add up to
                                                            ' TotalImporte, or that they match the sum of the
                                                            ' detail lines.
                                                            .Subtotal = GetDecimalValue(data, 42)
                                                            .DescuentoPorciento = GetDecimalValue(data, 43)
                                                            .DescuentoImporte = GetDecimalValue(data, 44)
                                                            .IepsPorciento = GetDecimalValue(data, 45)
                                                            .IepsImporte = GetDecimalValue(data, 46)
                                                            .ISHPorciento = GetDecimalValue(data, 47)
                                                            .ISHImporte = GetDecimalValue(data, 48)
                                                            .IvaRetenido = GetDecimalValue(data, 49)
                                                            .IsrRetenido = GetDecimalValue(data, 50)
                                                            .TasaIva = GetDecimalValue(data, 51)
                                                            .TotalIva = GetDecimalValue(data, 52)
                                                            .TotalImporte = GetDecimalValue(data, 53)
                                                            .Estatus = GetStringValue(data, 54)
                                                            .Observaciones1 = GetStringValue(data, 55)
                                                            .Observaciones2 = GetStringValue(data, 56)
                                                            .Observaciones3 = GetStringValue(data, 57)
                                                            .Observaciones4 = GetStringValue(data, 58)
                                                            .Observaciones5 = GetStringValue(data, 59)
                                                            .Observaciones6 = GetStringValue(data, 60)
                                                            .Observaciones7 = GetStringValue(data, 61)
                                                            .Observaciones8 = GetStringValue(data, 62)
                                                            .Observaciones9 = GetStringValue(data, 63)
                                                            .Observaciones10 = GetStringValue(data, 64)
                                                            .ExtraNumerico1 = GetDecimalValue(data, 65)
                                                            .ExtraNumerico2 = GetDecimalValue(data, 66)
                                                            .ExtraNumerico3 = GetDecimalValue(data, 67)
                                                            .ExtraNumerico4 = GetDecimalValue(data, 68)
                                                            .ExtraNumerico5 = GetDecimalValue(data, 69)
                                                            .ExtraNumerico6 = GetDecimalValue(data, 70)
                                                            .ExtraNumerico7 = GetDecimalValue(data, 71)
                                                            .ExtraNumerico8 = GetDecimalValue(data, 72)
                                                            .ExtraNumerico9 = GetDecimalValue(data, 73)
                                                            .ExtraNumerico10 = GetDecimalValue(data, 74)
                                                            ' Only exactly 1 marks the document editable.
                                                            .esEditable = IIf(GetDecimalValue(data, 75) = 1, True, False)
                                                            ' Fields 76 to 79 describe an original fiscal folio.
                                                            ' They are copied as given, and only the date in
                                                            ' field 80 gets special handling.
                                                            .NumCtaPago = GetStringValue(data, 76)
                                                            .SerieFolioFiscalOriginal = GetStringValue(data, 77)
                                                            .FolioFiscalOriginal = GetStringValue(data, 78)
                                                            ' The amount goes through GetDecimalValue like the
                                                            ' other numeric fields, while the serie and folio
                                                            ' before it stay as text.
                                                            .MontoFolioFiscalOriginal = GetDecimalValue(data, 79)
                                                            ' An empty value or "0" means there is no original
                                                            ' folio date. A fixed DateTime converted from
                                                            ' "01/01/01" is stored instead of passing the text
                                                            ' to ParseExact.
                                                            If GetStringValue(data, 80) = "" OrElse GetStringValue(data, 80) = "0" Then
                                                                ' CType converts the text using the current culture.
                                                                ' "01/01/01" gives the same day and month in either
                                                                ' day-month or month-day order, and the two-digit
                                                                ' year follows the culture's century rule, so every
                                                                ' run stores the same fixed value.
                                                                .FechaFolioFiscalOriginal = CType("01/01/01", DateTime)
                                                            Else
                                                                ' The format expected by CLS_DateTime.ParseExact is
                                                                ' defined outside this class. Any exception it
                                                                ' raises for a date it cannot read fails the whole
                                                                ' invoice through the per-file catch.
                                                                .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(data, 80))
                                                            End If
                                                            ' Unlike the other amounts, MontoCFDisRelacionados
                                                            ' is stored as text straight from field 81, with no
                                                            ' numeric parsing.
                                                            .MontoCFDisRelacionados = GetStringValue(data, 81)
                                                            ' info.Name has no folder part. The record keeps the
                                                            ' bare file name, and that is also the name the .dig
                                                            ' file gets in the archive folder.
                                                            .FacturakFileNameTXT = info.Name

                                                            ' With the HOTEL branch prefix, ExtraNumerico1 and
                                                            ' ExtraNumerico2 become the lodging-tax rate and
                                                            ' amount, overriding fields 47 and 48.
                                                            If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                .ISHPorciento = .ExtraNumerico1
                                                                .ISHImporte = .ExtraNumerico2
                                                            End If
                                                            ' For this one emitter and receiver pair,
                                                            ' Observaciones2 and Observaciones4 hold six-digit
                                                            ' ddMMyy values and are rewritten as yyyy-MM-dd with
                                                            ' a fixed "20" century. For example, "150324"
                                                            ' becomes "2024-03-15". A value shorter than six
                                                            ' characters throws and fails the file.
                                                            If .RfcEmisor = "XAX010101AA1" AndAlso .Receptor.Rfc = "XEX020202BB2" Then
                                                                ' Substring(4, 2) supplies the year, Substring(2, 2)
                                                                ' the month and Substring(0, 2) the day. Characters
                                                                ' after the sixth are ignored, and nothing checks
                                                                ' that the six characters are digits, so "ab0324"
                                                                ' would become "2024-03-ab".
                                                                .Observaciones2 = String.Format("20{0}-{1}-{2}", .Observaciones2.Substring(4, 2), .Observaciones2.Substring(2, 2), .Observaciones2.Substring(0, 2))
                                                                .Observaciones4 = String.Format("20{0}-{1}-{2}", .Observaciones4.Substring(4, 2), .Observaciones4.Substring(2, 2), .Observaciones4.Substring(0, 2))
                                                            End If

                                                            ' The configured client message is appended after a
                                                            ' space, so an empty Observaciones3 ends up with a
                                                            ' leading space.
                                                            If Not String.IsNullOrEmpty(gSystemConfig.MessageToClient) Then
                                                                ' This step runs after the HOTEL and date rewrites
                                                                ' and touches only Observaciones3. The text is
                                                                ' appended on every import, so each record gets the
                                                                ' message that is configured when its file is
                                                                ' processed.
                                                                .Observaciones3 += " " & gSystemConfig.MessageToClient
                                                            End If

                                                            ' Field 82 is never read. IDCliente needs at least
                                                            ' 84 fields, and ImpuestosLocales needs at least 85.
                                                            If data.Length > 83 Then
                                                                ' Convert.ToInt32 rounds half to even here as it
                                                                ' does for the branch id. A value outside the Int32
                                                                ' range raises OverflowException and fails the file.
                                                                .IDCliente = Convert.ToInt32(GetDecimalValue(data, 83))
                                                                If data.Length > 84 Then
                                                                    .ImpuestosLocales = GetStringValue(data, 84)
                                                                End If

                                                            End If
                                                        End With
                                                        ' Detail lines are appended to operation.Detalle in
                                                        ' file order. A .cpo file with no qualifying line
                                                        ' still imports, and the operation then reaches
                                                        ' Insert with an empty detail list.
                                                        Do While Not StreamCPO.EndOfStream
                                                            ' ReadLine removes the trailing CR, LF or CR LF, so
                                                            ' Values holds exactly one physical line, and the
                                                            ' pipe test below looks at its first character.
                                                            Values = StreamCPO.ReadLine()
                                                            ' The Visual Basic Split function is used here
                                                            ' instead of String.Split. With a single-character
                                                            ' delimiter both keep empty pieces, so field
                                                            ' positions match those of the header split.
                                                            Dim parts As String() = Split(Values, "|")
                                                            If Not parts Is Nothing Then
                                                                ' The Trim check runs first, and AndAlso
                                                                ' short-circuits, so Substring never runs on an
                                                                ' empty line. Only lines that begin with a pipe
                                                                ' become detail lines. parts(0) is then empty, and
                                                                ' parts(1) is not read in this layout.
                                                                If Values.Trim <> String.Empty AndAlso Values.Substring(0, 1) = "|" Then
                                                                    ' A new detail object is built for each qualifying
                                                                    ' line. Properties this layout does not set keep the
                                                                    ' defaults of CLS_OperacionDetalleInfo.
                                                                    Dim detail As New CLS_OperacionDetalleInfo
                                                                    With detail
                                                                        ' In the 3.3 detail layout the product key is at
                                                                        ' field 2 and the quantity at field 3. The older
                                                                        ' layout has no product key and starts with the
                                                                        ' quantity at field 2, so its later positions
                                                                        ' differ.
                                                                        .ClaveProdServ = GetStringValue(parts, 2)
                                                                        .Cantidad = GetDecimalValue(parts, 3)
                                                                        .ClaveUnidad = GetStringValue(parts, 4)
                                                                        ' A unit text that IsNumeric accepts is replaced
                                                                        ' with "NO APLICA". Only non-numeric text is kept as
                                                                        ' the unit name.
                                                                        .Unidades = IIf(IsNumeric(GetStringValue(parts, 5)), "NO APLICA", GetStringValue(parts, 5))
                                                                        .Identificacion = GetStringValue(parts, 6)
                                                                        .Codigo = GetStringValue(parts, 7)
                                                                        .Descripcion = GetStringValue(parts, 8)
                                                                        ' Line amounts are copied as given. Nothing here
                                                                        ' recomputes Importe from Cantidad, ValorUnitario
                                                                        ' and the discounts, so the file is responsible for
                                                                        ' keeping them consistent.
                                                                        .ValorUnitario = GetDecimalValue(parts, 9)
                                                                        .DescuentoPorciento = GetDecimalValue(parts, 10)
                                                                        .DescuentoImporte = GetDecimalValue(parts, 11)
                                                                        .IvaPorciento = GetDecimalValue(parts, 12)
                                                                        .IvaImporte = GetDecimalValue(parts, 13)
                                                                        .IepsPorcentaje = GetDecimalValue(parts, 14)
                                                                        .IepsImporte = GetDecimalValue(parts, 15)
                                                                        .Importe = GetDecimalValue(parts, 16)
                                                                        .IVARetPorcentaje = GetDecimalValue(parts, 17)
                                                                        .IVARetImporte = GetDecimalValue(parts, 18)
                                                                        .ISRRetPorcentaje = GetDecimalValue(parts, 19)
                                                                        .ISRRetImporte = GetDecimalValue(parts, 20)
                                                                        ' "0" in the customs entry fields means there is
                                                                        ' none and is stored as an empty string.
                                                                        .Pedimento = IIf(String.Compare(GetStringValue(parts, 21), "0", True) = 0, "", GetStringValue(parts, 21))
                                                                        ' The customs entry date stays as text after the "0"
                                                                        ' test. No date parsing happens for detail lines,
                                                                        ' unlike the header's original folio date.
                                                                        .FhaPedimento = IIf(String.Compare(GetStringValue(parts, 22), "0", True) = 0, "", GetStringValue(parts, 22))
                                                                        .AduanaPedimento = IIf(String.Compare(GetStringValue(parts, 23), "0", True) = 0, "", GetStringValue(parts, 23))
                                                                        .Observaciones = GetStringValue(parts, 24)
                                                                        .Observaciones2 = GetStringValue(parts, 25)
                                                                        .Observaciones3 = GetStringValue(parts, 26)
                                                                        .Observaciones4 = GetStringValue(parts, 27)
                                                                        .Observaciones5 = GetStringValue(parts, 28)
                                                                        .Observaciones6 = GetStringValue(parts, 29)
                                                                        .Observaciones7 = GetStringValue(parts, 30)
                                                                        .Observaciones8 = GetStringValue(parts, 31)
                                                                        .Observaciones9 = GetStringValue(parts, 32)
                                                                        .Observaciones10 = GetStringValue(parts, 33)
                                                                        .ExtraNumerico1 = GetDecimalValue(parts, 34)
                                                                        .ExtraNumerico2 = GetDecimalValue(parts, 35)
                                                                        .ExtraNumerico3 = GetDecimalValue(parts, 36)
                                                                        .ExtraNumerico4 = GetDecimalValue(parts, 37)
                                                                        .ExtraNumerico5 = GetDecimalValue(parts, 38)
                                                                        .ExtraNumerico6 = GetDecimalValue(parts, 39)
                                                                        .ExtraNumerico7 = GetDecimalValue(parts, 40)
                                                                        .ExtraNumerico8 = GetDecimalValue(parts, 41)
                                                                        .ExtraNumerico9 = GetDecimalValue(parts, 42)
                                                                        .ExtraNumerico10 = GetDecimalValue(parts, 43)
                                                                        ' Only exactly 1 sets the exclusion flags. Every
                                                                        ' other value is False.
                                                                        .ExcluirDelCFD = IIf(GetDecimalValue(parts, 44) = 1, True, False)
                                                                        .ExcluirDeImpresion = IIf(GetDecimalValue(parts, 45) = 1, True, False)
                                                                        ' The cadastral account needs at least 47 fields.
                                                                        ' Shorter detail lines leave it at its default.
                                                                        If parts.Length > 46 Then
                                                                            .CuentaPredial = GetStringValue(parts, 46)
                                                                        End If

                                                                    End With
                                                                    ' Detalle is used directly and never created in this
                                                                    ' method, so a new operation must already carry an
                                                                    ' empty list. Each added detail keeps its position
                                                                    ' in the file.
                                                                    operation.Detalle.Add(detail)
                                                                End If
                                                            End If
                                                        Loop
                                                    Else
                                                        ' In the older layout, the emitter RFC always comes
                                                        ' from the company data, whatever the interface
                                                        ' type. Fields from 53 onward are optional and each
                                                        ' is read only when present, so shorter files import
                                                        ' with default values.
                                                        With operation
                                                            ' Every older-layout file makes its own company
                                                            ' lookup. A failure in GetCompanyEmisorRfc throws
                                                            ' before any other header field is read, and that
                                                            ' file goes to the error path.
                                                            .RfcEmisor = GetCompanyEmisorRfc()
                                                            ' In this layout field 1 is the document type. It is
                                                            ' the same value the version test compared with
                                                            ' "3.3" before this branch was chosen.
                                                            .TipoComprobante.Descripcion = GetStringValue(data, 1)
                                                            .FolioNumber = CType(GetDecimalValue(data, 2), String)
                                                            .FolioSerie = GetStringValue(data, 3)
                                                            .Sucursal.Id = Convert.ToInt32(GetDecimalValue(data, 4))
                                                            ' Field 5 is skipped in the older layout, so
                                                            ' FormaPago sits at field 6 here and at field 8 in
                                                            ' the 3.3 layout.
                                                            .FormaPago = GetStringValue(data, 6)
                                                            .CondicionesPago = GetStringValue(data, 7)
                                                            .MetodoPago = GetStringValue(data, 8)
                                                            .MotivoDescuento = GetStringValue(data, 9)
                                                            .Moneda = GetStringValue(data, 10)
                                                            .Paridad = GetDecimalValue(data, 11)
                                                            .NumeroControl = GetStringValue(data, 12)
                                                            .NumeroOrden = GetStringValue(data, 13)
                                                            .NumeroRemision = GetStringValue(data, 14)
                                                            .Receptor.ClaveCliente = GetStringValue(data, 15)
                                                            .Receptor.Rfc = GetStringValue(data, 16)
                                                            .Receptor.NombreComercial = GetStringValue(data, 17)
                                                            .Receptor.RazonSocial = GetStringValue(data, 18)
                                                            .Receptor.DomicilioFical.Calle = GetStringValue(data, 19)
                                                            .Receptor.DomicilioFical.noExterior = GetStringValue(data, 20)
                                                            .Receptor.DomicilioFical.noInterior = GetStringValue(data, 21)
                                                            .Receptor.DomicilioFical.Referencia = GetStringValue(data, 22)
                                                            .Receptor.DomicilioFical.Colonia = GetStringValue(data, 23)
                                                            .Receptor.DomicilioFical.Localidad = GetStringValue(data, 24)
                                                            .Receptor.DomicilioFical.Municipio = GetStringValue(data, 25)
                                                            .Receptor.DomicilioFical.Estado = GetStringValue(data, 26)
                                                            .Receptor.DomicilioFical.Pais = GetStringValue(data, 27)
                                                            .Receptor.DomicilioFical.CodigoPostal = GetStringValue(data, 28)
                                                            .Receptor.Email = GetStringValue(data, 29)
                                                            .EntregarA.NombreComercial = GetStringValue(data, 30)
                                                            .EntregarA.RazonSocial = GetStringValue(data, 31)
                                                            .EntregarA.DomicilioFical.Calle = GetStringValue(data, 32)
                                                            .EntregarA.DomicilioFical.Estado = GetStringValue(data, 33)
                                                            ' IepsPorciento and IepsImporte get no value in this
                                                            ' fixed block. They keep the defaults of a new
                                                            ' operation unless fields 54 and 55 are present
                                                            ' further down.
                                                            .Subtotal = GetDecimalValue(data, 34)
                                                            .DescuentoPorciento = GetDecimalValue(data, 35)
                                                            .DescuentoImporte = GetDecimalValue(data, 36)
                                                            .IvaRetenido = GetDecimalValue(data, 37)
                                                            .IsrRetenido = GetDecimalValue(data, 38)
                                                            .TasaIva = GetDecimalValue(data, 39)
                                                            .TotalIva = GetDecimalValue(data, 40)
                                                            ' ISH defaults to 0 and is replaced only when fields
                                                            ' 56 and 57 exist.
                                                            .ISHPorciento = 0
                                                            .ISHImporte = 0
                                                            .TotalImporte = GetDecimalValue(data, 41)
                                                            .Estatus = GetStringValue(data, 42)
                                                            .Observaciones1 = GetStringValue(data, 43)
                                                            .Observaciones2 = GetStringValue(data, 44)
                                                            .Observaciones3 = GetStringValue(data, 45)
                                                            .Observaciones4 = GetStringValue(data, 46)
                                                            .Observaciones5 = GetStringValue(data, 47)
                                                            .ExtraNumerico1 = GetDecimalValue(data, 48)
                                                            .ExtraNumerico2 = GetDecimalValue(data, 49)
                                                            .ExtraNumerico3 = GetDecimalValue(data, 50)
                                                            .ExtraNumerico4 = GetDecimalValue(data, 51)
                                                            .ExtraNumerico5 = GetDecimalValue(data, 52)

                                                            ' Indexes start at zero, so "Length > n" means field
                                                            ' n exists. For example, a record of 54 fields has
                                                            ' indexes 0 to 53: esEditable is read from field 53,
                                                            ' and every later optional field keeps its default.
                                                            If data.Length > 53 Then
                                                                .esEditable = IIf(GetDecimalValue(data, 53) = 1, True, False)
                                                            End If

                                                            If data.Length > 54 Then
                                                                .IepsPorciento = GetDecimalValue(data, 54)
                                                            End If

                                                            If data.Length > 55 Then
                                                                .IepsImporte = GetDecimalValue(data, 55)
                                                            End If

                                                            If data.Length > 56 Then
                                                                .ISHPorciento = GetDecimalValue(data, 56)
                                                            End If
                                                            If data.Length > 57 Then
                                                                .ISHImporte = GetDecimalValue(data, 57)
                                                            End If

                                                            ' The file name is recorded here for the older
                                                            ' layout too, between the ISH and original-folio
                                                            ' fields. Its position in the block does not affect
                                                            ' the result.
                                                            .FacturakFileNameTXT = info.Name

                                                            If data.Length > 58 Then
                                                                .NumCtaPago = GetStringValue(data, 58)
                                                            End If
                                                            If data.Length > 59 Then
                                                                .SerieFolioFiscalOriginal = GetStringValue(data, 59)
                                                            End If
                                                            If data.Length > 60 Then
                                                                .FolioFiscalOriginal = GetStringValue(data, 60)
                                                            End If
                                                            If data.Length > 61 Then
                                                                .MontoFolioFiscalOriginal = GetDecimalValue(data, 61)
                                                            End If
                                                            If data.Length > 62 Then
                                                                ' An empty date leaves FechaFolioFiscalOriginal at
                                                                ' the object's default. This differs from the 3.3
                                                                ' layout, which stores a fixed date.
                                                                If Not String.IsNullOrEmpty(GetStringValue(data, 62)) Then
                                                                    .FechaFolioFiscalOriginal = CLS_DateTime.ParseExact(GetStringValue(data, 62))
                                                                End If
                                                            End If

                                                            If data.Length > 63 Then
                                                                .Observaciones6 = GetStringValue(data, 63)
                                                            End If
                                                            If data.Length > 64 Then
                                                                .Observaciones7 = GetStringValue(data, 64)
                                                            End If
                                                            If data.Length > 65 Then
                                                                .Observaciones8 = GetStringValue(data, 65)
                                                            End If
                                                            If data.Length > 66 Then
                                                                .Observaciones9 = GetStringValue(data, 66)
                                                            End If
                                                            If data.Length > 67 Then
                                                                .Observaciones10 = GetStringValue(data, 67)
                                                            End If

                                                            If data.Length > 68 Then
                                                                .ExtraNumerico6 = GetDecimalValue(data, 68)
                                                            End If

                                                            If data.Length > 69 Then
                                                                .ExtraNumerico7 = GetDecimalValue(data, 69)
                                                            End If
                                                            If data.Length > 70 Then
                                                                .ExtraNumerico8 = GetDecimalValue(data, 70)
                                                            End If
                                                            If data.Length > 71 Then
                                                                .ExtraNumerico9 = GetDecimalValue(data, 71)
                                                            End If
                                                            If data.Length > 72 Then
                                                                .ExtraNumerico10 = GetDecimalValue(data, 72)
                                                            End If
                                                            If data.Length > 73 Then
                                                                ' PDFFile is parsed as a decimal and turned back
                                                                ' into text. A value of 1 is therefore stored as
                                                                ' "1", and only numeric content in field 73 can
                                                                ' reach this property.
                                                                .PDFFile = CType(GetDecimalValue(data, 73), String)
                                                            End If

                                                            ' This runs after the optional fields, so under the
                                                            ' HOTEL prefix ExtraNumerico1 and ExtraNumerico2
                                                            ' override fields 56 and 57.
                                                            If gSystemConfig.SucursalPrefix = "HOTEL" Then
                                                                .ISHPorciento = .ExtraNumerico1
                                                                .ISHImporte = .ExtraNumerico2
                                                            End If

                                                        End With

                                                        ' In the older detail layout, quantity is at field 2
                                                        ' and there are no product or unit keys. Everything
                                                        ' from field 14 onward is optional.
                                                        Do While Not StreamCPO.EndOfStream
                                                            Values = StreamCPO.ReadLine()
                                                            Dim parts As String() = Split(Values, "|")
                                                            If Not parts Is Nothing Then
                                                                ' The same rule as in the 3.3 detail loop applies
                                                                ' here. Only non-empty lines whose first character
                                                                ' is a pipe become details, and field 1 is never
                                                                ' read.
                                                                If Values.Trim <> String.Empty AndAlso Values.Substring(0, 1) = "|" Then
                                                                    Dim detail As New CLS_OperacionDetalleInfo
                                                                    With detail
                                                                        .Cantidad = GetDecimalValue(parts, 2)
                                                                        ' Field 3 goes through the same IsNumeric test as
                                                                        ' field 5 in the 3.3 layout. A numeric unit text is
                                                                        ' replaced with "NO APLICA", and any other text is
                                                                        ' kept.
                                                                        .Unidades = IIf(IsNumeric(GetStringValue(parts, 3)), "NO APLICA", GetStringValue(parts, 3))
                                                                        .Identificacion = GetStringValue(parts, 4)
                                                                        .Codigo = GetStringValue(parts, 5)
                                                                        .Descripcion = GetStringValue(parts, 6)
                                                                        .ValorUnitario = GetDecimalValue(parts, 7)
                                                                        .DescuentoPorciento = GetDecimalValue(parts, 8)
                                                                        .DescuentoImporte = GetDecimalValue(parts, 9)
                                                                        .IvaPorciento = GetDecimalValue(parts, 10)
                                                                        .IvaImporte = GetDecimalValue(parts, 11)
                                                                        .Importe = GetDecimalValue(parts, 12)
                                                                        .Observaciones = GetStringValue(parts, 13)
                                                                        ' Unlike the 3.3 layout, the customs fields here are
                                                                        ' stored exactly as given. A "0" stays "0" instead
                                                                        ' of becoming an empty string.
                                                                        If parts.Length > 14 Then
                                                                            .Pedimento = GetStringValue(parts, 14)
                                                                        End If
                                                                        If parts.Length > 15 Then
                                                                            .FhaPedimento = GetStringValue(parts, 15)
                                                                        End If
                                                                        If parts.Length > 16 Then
                                                                            .AduanaPedimento = GetStringValue(parts, 16)
                                                                        End If

                                                                        If parts.Length > 17 Then
                                                                            .IepsPorcentaje = GetDecimalValue(parts, 17)
                                                                        End If

                                                                        If parts.Length > 18 Then
                                                                            .IepsImporte = GetDecimalValue(parts, 18)
                                                                        End If

                                                                        If parts.Length > 19 Then
                                                                            .Observaciones2 = GetStringValue(parts, 19)
                                                                        End If
                                                                        If parts.Length > 20 Then
                                                                            .Observaciones3 = GetStringValue(parts, 20)
                                                                        End If
                                                                        If parts.Length > 21 Then
                                                                            .Observaciones4 = GetStringValue(parts, 21)
                                                                        End If
                                                                        If parts.Length > 22 Then
                                                                            .Observaciones5 = GetStringValue(parts, 22)
                                                                        End If

                                                                        If parts.Length > 23 Then
                                                                            .ExtraNumerico1 = GetDecimalValue(parts, 23)
                                                                        End If
                                                                        If parts.Length > 24 Then
                                                                            .ExtraNumerico2 = GetDecimalValue(parts, 24)
                                                                        End If
                                                                        If parts.Length > 25 Then
                                                                            .ExtraNumerico3 = GetDecimalValue(parts, 25)
                                                                        End If
                                                                        If parts.Length > 26 Then
                                                                            .ExtraNumerico4 = GetDecimalValue(parts, 26)
                                                                        End If
                                                                        If parts.Length > 27 Then
                                                                            .ExtraNumerico5 = GetDecimalValue(parts, 27)
                                                                        End If

                                                                        If parts.Length > 28 Then
                                                                            ' Convert.ToBoolean on a Decimal gives True for any
                                                                            ' nonzero value, including 2 or 0.5. The 3.3 layout
                                                                            ' accepts only 1.
                                                                            .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(parts, 28))
                                                                        End If
                                                                        If parts.Length > 29 Then
                                                                            .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(parts, 29))
                                                                        End If
                                                                        If parts.Length > 30 Then
                                                                            .Observaciones6 = GetStringValue(parts, 30)
                                                                        End If
                                                                        If parts.Length > 31 Then
                                                                            .Observaciones7 = GetStringValue(parts, 31)
                                                                        End If
                                                                        If parts.Length > 32 Then
                                                                            .Observaciones8 = GetStringValue(parts, 32)
                                                                        End If
                                                                        If parts.Length > 33 Then
                                                                            .Observaciones9 = GetStringValue(parts, 33)
                                                                        End If
                                                                        If parts.Length > 34 Then
                                                                            .Observaciones10 = GetStringValue(parts, 34)
                                                                        End If
                                                                        If parts.Length > 35 Then
                                                                            .ExtraNumerico6 = GetDecimalValue(parts, 35)
                                                                        End If
                                                                        If parts.Length > 36 Then
                                                                            .ExtraNumerico7 = GetDecimalValue(parts, 36)
                                                                        End If
                                                                        If parts.Length > 37 Then
                                                                            .ExtraNumerico8 = GetDecimalValue(parts, 37)
                                                                        End If
                                                                        If parts.Length > 38 Then
                                                                            .ExtraNumerico9 = GetDecimalValue(parts, 38)
                                                                        End If
                                                                        If parts.Length > 39 Then
                                                                            .ExtraNumerico10 = GetDecimalValue(parts, 39)
                                                                        End If
                                                                    End With
                                                                    ' Details from the older layout go into the same
                                                                    ' Detalle list, so Insert receives one shape of
                                                                    ' operation whichever layout the file used.
                                                                    operation.Detalle.Add(detail)
                                                                End If
                                                            End If

                                                        Loop
                                                    End If

                                                    ' This block runs after either layout's header and
                                                    ' details are read. The foreign-trade node is
                                                    ' attached in the same way for 3.3 and older
                                                    ' invoices.
                                                    If File.Exists(ArchivoCMO) Then
                                                        ' ReadToEnd consumes the whole .com file on the
                                                        ' first pass, so this loop body runs at most once.
                                                        ' The file is therefore a single pipe-delimited
                                                        ' record, and any line breaks stay inside field
                                                        ' values.
                                                        Do While Not StreamCOM.EndOfStream
                                                            Values = StreamCOM.ReadToEnd()
                                                            Dim parts As String() = Split(Values, "|")
                                                            If Not parts Is Nothing Then
                                                                ' The record must start with a pipe, so parts(0) is
                                                                ' empty and parts(1) is never read. A .com file that
                                                                ' is blank or does not start with a pipe is ignored,
                                                                ' and the invoice imports without a foreign-trade
                                                                ' node.
                                                                If Values.Trim <> String.Empty AndAlso Values.Substring(0, 1) = "|" Then
                                                                    'AGREGAMOS EL NODO COMERCIO EXTERIOR
                                                                    Dim ComExt As New List(Of Entity.CLS_ComercioExteriorInfo)
                                                                    Dim ceInfo As New Entity.CLS_ComercioExteriorInfo
                                                                    With ceInfo
                                                                        ' The foreign-trade fields are read by direct index,
                                                                        ' not through GetStringValue. A .com record with
                                                                        ' fewer than 53 fields throws here, and the invoice
                                                                        ' goes to the error path with its .dig and .cpo
                                                                        ' files.
                                                                        .Version = parts(2).Trim
                                                                        .MotivoTraslado = parts(3).Trim
                                                                        .TipoOperacion = parts(4).Trim
                                                                        .ClaveDePedimento = parts(5).Trim
                                                                        ' An empty CertificadoOrigen leaves the property at
                                                                        ' its default. Non-empty text that Convert.ToInt32
                                                                        ' cannot read raises FormatException and fails the
                                                                        ' whole invoice.
                                                                        If Not String.IsNullOrEmpty(parts(6).Trim) Then .CertificadoOrigen = Convert.ToInt32(parts(6).Trim)
                                                                        .NumCertificadoOrigen = parts(7).Trim
                                                                        .NumeroExportadorConfiable = parts(8).Trim
                                                                        .Incoterm = parts(9).Trim
                                                                        ' Subdivision follows the same rule as
                                                                        ' CertificadoOrigen. An empty field is skipped, and
                                                                        ' non-numeric text throws and fails the invoice.
                                                                        If Not String.IsNullOrEmpty(parts(10).Trim) Then .Subdivision = Convert.ToInt32(parts(10).Trim)
                                                                        .Observaciones = parts(11).Trim
                                                                        ' Convert.ToDecimal reads the text with the current
                                                                        ' culture, so the decimal separator expected in the
                                                                        ' exchange rate and the dollar total depends on the
                                                                        ' machine's regional settings. An empty field gives
                                                                        ' 0D.
                                                                        .TipoCambioUSD = If(Not String.IsNullOrEmpty(parts(12).Trim), Convert.ToDecimal(parts(12).Trim), 0D)
                                                                        .TotalUSD = If(Not String.IsNullOrEmpty(parts(13).Trim), Convert.ToDecimal(parts(13).Trim), 0D)
                                                                        'NODO EMISOR-------------------------------------
                                                                        .Emisor = New EntityObjects.Complementos.CLS_Emisor
                                                                        .Emisor.Curp = parts(14).Trim
                                                                        .Emisor.Domicilio = New EntityObjects.Complementos.CLS_Domicilio
                                                                        .Emisor.Domicilio.Calle = parts(15).Trim
                                                                        .Emisor.Domicilio.NumeroExterior = parts(16).Trim
                                                                        .Emisor.Domicilio.NumeroInterior = parts(17).Trim
                                                                        .Emisor.Domicilio.Colonia = parts(18).Trim
                                                                        .Emisor.Domicilio.Localidad = parts(19).Trim
                                                                        .Emisor.Domicilio.Referencia = parts(20).Trim
                                                                        .Emisor.Domicilio.Municipio = parts(21).Trim
                                                                        .Emisor.Domicilio.Estado = parts(22).Trim
                                                                        .Emisor.Domicilio.Pais = parts(23).Trim
                                                                        .Emisor.Domicilio.CodigoPostal = parts(24).Trim
                                                                        'NODO PROPIETARIO------------------------------
                                                                        .Propietario = New EntityObjects.Complementos.CLS_Propietario
                                                                        ' The owner node takes only two fields, the tax
                                                                        ' registration number and the fiscal residence. It
                                                                        ' is created even when both are empty.
                                                                        .Propietario.NumRegIdTrib = parts(25).Trim
                                                                        .Propietario.ResidenciaFiscal = parts(26).Trim
                                                                        'NODO RECEPTOR---------------------------------
                                                                        .Receptor = New EntityObjects.Complementos.CLS_Receptor
                                                                        .Receptor.Curp = parts(27).Trim
                                                                        .Receptor.NumRegIdTrib = parts(28).Trim
                                                                        .Receptor.Domicilio = New EntityObjects.Complementos.CLS_Domicilio
                                                                        .Receptor.Domicilio.Calle = parts(29).Trim
                                                                        .Receptor.Domicilio.NumeroExterior = parts(30).Trim
                                                                        .Receptor.Domicilio.NumeroInterior = parts(31).Trim
                                                                        .Receptor.Domicilio.Colonia = parts(32).Trim
                                                                        .Receptor.Domicilio.Localidad = parts(33).Trim
                                                                        .Receptor.Domicilio.Referencia = parts(34).Trim
                                                                        .Receptor.Domicilio.Municipio = parts(35).Trim
                                                                        .Receptor.Domicilio.Estado = parts(36).Trim
                                                                        .Receptor.Domicilio.Pais = parts(37).Trim
                                                                        .Receptor.Domicilio.CodigoPostal = parts(38).Trim
                                                                        'NODO DESTINATARIO------------------------------
                                                                        .Destinatario = New EntityObjects.Complementos.CLS_Destinatario
                                                                        ' The recipient node has both an RFC and a foreign
                                                                        ' tax registration number. Unlike Emisor and
                                                                        ' Receptor, it also carries a name in field 42.
                                                                        .Destinatario.NumRegIdTrib = parts(39).Trim
                                                                        .Destinatario.Rfc = parts(40).Trim
                                                                        .Destinatario.Curp = parts(41).Trim
                                                                        .Destinatario.Nombre = parts(42).Trim
                                                                        .Destinatario.Domicilio = New EntityObjects.Complementos.CLS_Domicilio
                                                                        .Destinatario.Domicilio.Calle = parts(43).Trim
                                                                        .Destinatario.Domicilio.NumeroExterior = parts(44).Trim
                                                                        .Destinatario.Domicilio.NumeroInterior = parts(45).Trim
                                                                        .Destinatario.Domicilio.Colonia = parts(46).Trim
                                                                        .Destinatario.Domicilio.Localidad = parts(47).Trim
                                                                        .Destinatario.Domicilio.Referencia = parts(48).Trim
                                                                        .Destinatario.Domicilio.Municipio = parts(49).Trim
                                                                        .Destinatario.Domicilio.Estado = parts(50).Trim
                                                                        .Destinatario.Domicilio.Pais = parts(51).Trim
                                                                        .Destinatario.Domicilio.CodigoPostal = parts(52).Trim
                                                                        'INICIO DE NODO MERCANCIAS---------------------------
                                                                        .Mercancias = New List(Of EntityObjects.Complementos.CLS_Mercancia)
                                                                        ' Goods blocks start at field 55, so fields 53 and
                                                                        ' 54 are never read. Each block spans 12 fields but
                                                                        ' only its first 10 are read: identifier, tariff
                                                                        ' fraction, customs quantity, customs unit, customs
                                                                        ' unit value, dollar value, then brand, model,
                                                                        ' submodel and serial number. For example, the first
                                                                        ' block reads fields 55 to 64 and the second block
                                                                        ' starts at 67.
                                                                        Dim index As Integer = 55
                                                                        Do
                                                                            ' Only the block's first field is checked for
                                                                            ' presence. A record that ends partway through a
                                                                            ' block raises an index error on the later fields,
                                                                            ' and the whole invoice goes to the error path.
                                                                            If parts.Count >= index + 1 Then
                                                                                Dim mercancia As New EntityObjects.Complementos.CLS_Mercancia
                                                                                mercancia.NoIdentificacion = parts(index).Trim
                                                                                mercancia.FraccionArancelaria = parts(index + 1).Trim
                                                                                ' An empty customs quantity becomes 0. Any other
                                                                                ' value is passed on as trimmed text. The same rule
                                                                                ' applies to the unit value and the dollar value
                                                                                ' below.
                                                                                mercancia.CantidadAduana = IIf(Not String.IsNullOrEmpty(parts(index + 2).Trim), parts(index + 2).Trim, 0)
                                                                                mercancia.UnidadAduana = parts(index + 3).Trim
                                                                                mercancia.ValorUnitarioAduana = IIf(Not String.IsNullOrEmpty(parts(index + 4).Trim), parts(index + 4).Trim, 0)
                                                                                mercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(parts(index + 5).Trim), parts(index + 5).Trim, 0)
                                                                                'NODO DESCRIPCIONES ESPECIFICAS
                                                                                mercancia.DescripcionesEspecificas = New List(Of EntityObjects.Complementos.CLS_DescripcionEspecifica)
                                                                                ' Each goods block gets exactly one
                                                                                ' specific-description entry, built from block
                                                                                ' fields 6 to 9. A block with empty brand, model,
                                                                                ' submodel and serial still gets that entry, with
                                                                                ' empty values.
                                                                                Dim descripcion As New EntityObjects.Complementos.CLS_DescripcionEspecifica
                                                                                descripcion.Marca = parts(index + 6).Trim
                                                                                descripcion.Modelo = parts(index + 7).Trim
                                                                                descripcion.SubModelo = parts(index + 8).Trim
                                                                                descripcion.NumeroSerie = parts(index + 9).Trim
                                                                                mercancia.DescripcionesEspecificas.Add(descripcion)

                                                                                .Mercancias.Add(mercancia)

                                                                                ' The step stays 12 even though 10 fields are read.
                                                                                ' With a record of 67 fields (indexes 0 to 66), the
                                                                                ' first block uses 55 to 64, the next test asks for
                                                                                ' index 67, finds Count 67 is not at least 68, and
                                                                                ' one goods block is kept.
                                                                                index += 12
                                                                            Else
                                                                                Exit Do
                                                                            End If
                                                                        Loop

                                                                    End With
                                                                    ' The list holds exactly this one node. A .com file
                                                                    ' that yields no qualifying record leaves
                                                                    ' operation.CCE untouched.
                                                                    ComExt.Add(ceInfo)
                                                                    ' When a .com record is present, the operation
                                                                    ' carries exactly one foreign-trade node, held in a
                                                                    ' one-element list.
                                                                    operation.CCE = ComExt

                                                                End If
                                                            End If
                                                        Loop
                                                    End If

                                                    ' The readers are closed before the files are moved.
                                                    ' An open reader keeps its file in use, and the
                                                    ' moves below would fail.
                                                    Stream.Close()
                                                    StreamCPO.Close()
                                                    If StreamCOM IsNot Nothing Then
                                                        StreamCOM.Close()
                                                    End If
                                                    Stream.Dispose()
                                                    StreamCPO.Dispose()
                                                    If StreamCOM IsNot Nothing Then
                                                        StreamCOM.Dispose()
                                                    End If

                                                    'copia de archios procesados
                                                    Dim archiveBase As String = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"))
                                                    ' The archive folder is the mod_path_ result for the
                                                    ' input folder, then "_" with the current year and
                                                    ' month as six digits, then the trimmed folio
                                                    ' series. The series is field 5 in the 3.3 layout
                                                    ' and field 3 in the older one. A series of "A"
                                                    ' lands in the monthly folder's subfolder A.
                                                    Dim targetDirectory As String = IIf(data(1) = "3.3", String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), data(5).Trim), String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), data(3).Trim))
                                                    ' A series such as "..\x", or an absolute path that
                                                    ' resolves outside the monthly folder, is rejected
                                                    ' here before any folder is created. An empty series
                                                    ' resolves to the monthly folder itself and is
                                                    ' accepted.
                                                    If Not IsInsideFolder(archiveBase, targetDirectory) Then
                                                        Throw New System.Exception("La serie del folio no es válida como directorio de salida.")
                                                    End If
                                                    ' outputdirectory is declared outside the loop.
                                                    ' Until this line runs for the current file, it
                                                    ' still holds the previous file's archive folder, or
                                                    ' an empty string for the first file. The catch
                                                    ' passes that value on.
                                                    outputdirectory = targetDirectory
                                                    ' Directory.CreateDirectory creates every missing
                                                    ' level of the path. A new month therefore gets its
                                                    ' monthly folder and series subfolder in one call.
                                                    If Not Directory.Exists(outputdirectory) Then
                                                        Directory.CreateDirectory(outputdirectory)
                                                    End If

                                                    ' The .dig file keeps its original name and
                                                    ' extension case in the archive. Only the companion
                                                    ' names are rewritten below.
                                                    Dim iFile As String = Path.Combine(outputdirectory, info.Name)
                                                    ' Archived companion files get upper-case .CPO and
                                                    ' .COM extensions.
                                                    Dim iFile2 As String = Path.Combine(outputdirectory, Replace(info.Name, info.Extension, ".CPO"))
                                                    Dim iFile3 As String = Path.Combine(outputdirectory, Replace(info.Name, info.Extension, ".COM"))

                                                    ' File.Move throws when the destination exists, so
                                                    ' earlier archive copies with the same names are
                                                    ' deleted first. Re-importing a file replaces its
                                                    ' archived copy.
                                                    If File.Exists(iFile) Then
                                                        File.Delete(iFile)
                                                    End If
                                                    If File.Exists(iFile2) Then
                                                        File.Delete(iFile2)
                                                    End If
                                                    If File.Exists(iFile3) Then
                                                        File.Delete(iFile3)
                                                    End If

                                                    ' The files are moved before Insert runs. If Insert
                                                    ' throws, the catch runs with the inputs already in
                                                    ' the archive folder and outputdirectory pointing
                                                    ' there.
                                                    System.IO.File.Move(ArchivoFT, iFile)
                                                    ' If this second move fails, the .dig file is
                                                    ' already in the archive folder while the .cpo file
                                                    ' is still in the input folder. The catch then
                                                    ' receives outputdirectory pointing at the archive
                                                    ' folder.
                                                    System.IO.File.Move(ArchivoCP, iFile2)

                                                    ' The .com file is moved only when it exists. An
                                                    ' invoice without one leaves no .COM in the archive,
                                                    ' and any older .COM of the same name was already
                                                    ' deleted above.
                                                    If File.Exists(ArchivoCMO) Then
                                                        System.IO.File.Move(ArchivoCMO, iFile3)
                                                    End If

                                                    ' Insert is the last step for an invoice. Anything
                                                    ' it throws reaches the per-file catch, so a
                                                    ' database failure is reported against this file
                                                    ' name and the loop moves on to the next .dig.
                                                    Insert(operation)

                                                End If

                                            End If
                                        Else
                                            ' A .dig file without a matching .cpo file fails and
                                            ' goes to the error path. The .com file is optional.
                                            Throw New System.Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' A reader may already be closed if the failure happened after
                                    ' the normal close. Closing a StreamReader again does nothing.
                                    If Not Stream Is Nothing Then
                                        ' The header reader is closed here as well, because the
                                        ' failure may have happened before the normal close.
                                        ' Closing it a second time has no effect.
                                        Stream.Close()
                                        Stream.Dispose()
                                    End If
                                    If Not StreamCPO Is Nothing Then
                                        StreamCPO.Close()
                                        StreamCPO.Dispose()
                                    End If
                                    If Not StreamCOM Is Nothing Then
                                        StreamCOM.Close()
                                        StreamCOM.Dispose()
                                    End If

                                    ' Each file's failure is logged, mailed and moved aside here
                                    ' and goes no further, so one bad file does not stop the loop
                                    ' over the remaining files.
                                    Dim sMessage As String = "ErrorImportacion:" & info.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, sMessage)

                                    ' The error mover receives only the .dig file name and
                                    ' outputdirectory. That folder is the current archive folder
                                    ' when the failure came after the moves, and otherwise a
                                    ' previous file's folder or an empty string.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(info.Name, outputdirectory)
                                    ' The mail call receives the prefix and the file name, with an
                                    ' empty second argument. The exception text itself goes only
                                    ' to sMessage and SetNewMensaje.
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & info.Name, "")

                                    ' SetNewMensaje is called once per failed file. A run with
                                    ' several bad files passes one message for each of them.
                                    SetNewMensaje(sMessage)

                                End Try
                            Next
                        Else
                            'IMPORTACION DE PAGOS
                            Dim filesPago As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.pag")
                            ' One payments data object serves every .pag file in this run. It is
                            ' used only to check control numbers through VerificaPago.
                            Dim oPagosDAO As New Complementos.CLS_RecepcionPagosDAO
                            If Not filesPago Is Nothing AndAlso filesPago.Length > 0 Then
                                For Each sFile As String In filesPago
                                    ' ContadorMovimientos counts the H lines read so far in the
                                    ' current file. Since Pagos grows by one per H line,
                                    ' ContadorMovimientos - 1 is always the index of the latest
                                    ' payment.
                                    Dim ContadorMovimientos As Integer = 0
                                    Dim info As FileInfo = New FileInfo(sFile)
                                    ' The reader starts as Nothing for each file, so the catch
                                    ' closes it only when it was actually opened.
                                    Dim stream As System.IO.StreamReader = Nothing
                                    Try
                                        ' This keeps only files whose extension is exactly .pag,
                                        ' in any letter case.
                                        If String.Compare(info.Extension, ".pag", True) = 0 Then
                                            Dim ArchivoPAG As String = info.FullName
                                            If File.Exists(ArchivoPAG) Then
                                                ' The configured encoding applies as for the invoice
                                                ' header, and a byte-order mark at the start of the
                                                ' file still takes precedence over it.
                                                stream = New System.IO.StreamReader(ArchivoPAG, GetEncodingType(CType(gSystemConfig.Encoding, Integer)))
                                                Dim Pagos As New List(Of EntityObjects.Complementos.CLS_InterphasePago)
                                                Dim Documentos As New List(Of EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado)
                                                ' A .pag file is line-based. An H line starts a
                                                ' payment, and the D lines after it are that
                                                ' payment's related documents. Blank lines are
                                                ' skipped.
                                                Do While Not stream.EndOfStream
                                                    'entitys
                                                    Dim oInterphaseDoctoRelacionado As EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado
                                                    Dim valores As String = stream.ReadLine()
                                                    Dim partes As String() = Split(valores, "|")
                                                    If Not partes Is Nothing Then
                                                        If valores.Trim <> String.Empty Then
                                                            ' A payment object is created for every non-blank
                                                            ' line, but only the one built for an H line is
                                                            ' added to Pagos. For other lines it is left unused.
                                                            Dim oInterphasePago As EntityObjects.Complementos.CLS_InterphasePago = New EntityObjects.Complementos.CLS_InterphasePago
                                                            With oInterphasePago
                                                                ' The D lines collected since the previous H are
                                                                ' attached to the previous payment, which is the
                                                                ' last one added to Pagos. A fresh list is then
                                                                ' started for the new payment.
                                                                If partes(0) = "H" Then
                                                                    ' "Not Documentos.Count < 1" means at least one D
                                                                    ' line was collected since the previous H. Those
                                                                    ' documents are attached only when a new H arrives
                                                                    ' or the file ends.
                                                                    If ContadorMovimientos >= 1 AndAlso Not Documentos.Count < 1 Then
                                                                        Pagos(ContadorMovimientos - 1).Documentos = Documentos
                                                                        Documentos = New List(Of EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado)
                                                                    ElseIf ContadorMovimientos >= 1 And Documentos.Count = 0 Then
                                                                        Throw New System.Exception("Error de formato.")
                                                                    End If
                                                                    .Version = GetStringValue(partes, 1)
                                                                    ' An empty control number fails the whole file,
                                                                    ' including any payments already read from earlier
                                                                    ' lines.
                                                                    If Not GetStringValue(partes, 2) = "" Then
                                                                        ' The control number is accepted when VerificaPago
                                                                        ' returns True. When it returns False, the number
                                                                        ' can still be used only if the status in field 24
                                                                        ' is "C". Any other status fails the file.
                                                                        If oPagosDAO.VerificaPago(GetStringValue(partes, 2), ConnectionString) Then
                                                                            .NoDeControl = GetStringValue(partes, 2)
                                                                        Else
                                                                            If Not GetStringValue(partes, 24) = "C" Then
                                                                                Throw New System.Exception("El NoDeControl: " & GetStringValue(partes, 2) & " ya está en uso.")
                                                                            Else
                                                                                .NoDeControl = GetStringValue(partes, 2)
                                                                            End If

                                                                        End If
                                                                    Else
                                                                        Throw New System.Exception("El campo (NoDeControl) es obligatorio")
                                                                    End If

                                                                    ' CuentaPago is copied as text from field 3. The
                                                                    ' emitter RFC comes next, and is taken from field 4
                                                                    ' only in MultiEmpresa mode.
                                                                    .CuentaPago = GetStringValue(partes, 3)
                                                                    ' If evaluates only the chosen arm here as well, so the
                                                                    ' company lookup runs only outside MultiEmpresa mode.
                                                                    .EmisorRFC = If(oConfiguracion.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(partes, 4), GetCompanyEmisorRfc)
                                                                    .RFC = GetStringValue(partes, 5)
                                                                    .RazonSocial = GetStringValue(partes, 6)
                                                                    .ReceptorEmail = GetStringValue(partes, 7)
                                                                    ' The payment date is stored as text exactly as it
                                                                    ' appears in field 8. No date parsing happens during
                                                                    ' the payment import.
                                                                    .FechaPago = GetStringValue(partes, 8)
                                                                    .FormaDePagoP = GetStringValue(partes, 9)
                                                                    .MonedaP = GetStringValue(partes, 10)
                                                                    .TipoCambioP = GetDecimalValue(partes, 11)
                                                                    ' The branch id is rounded half to even by
                                                                    ' Convert.ToInt32. A value outside the Int32 range
                                                                    ' raises OverflowException and fails the file.
                                                                    .IdSucursal = Convert.ToInt32(GetDecimalValue(partes, 12))
                                                                    .NumOperacion = GetStringValue(partes, 13)
                                                                    .RfcEmisorCtaOrd = GetStringValue(partes, 14)
                                                                    .NomBancoOrdExt = GetStringValue(partes, 15)
                                                                    .CtaOrdenante = GetStringValue(partes, 16)
                                                                    .RfcEmisorCtaBen = GetStringValue(partes, 17)
                                                                    .CtaBeneficiario = GetStringValue(partes, 18)
                                                                    .TipoCadPago = GetStringValue(partes, 19)
                                                                    .CertPago = GetStringValue(partes, 20)
                                                                    .CadPago = GetStringValue(partes, 21)
                                                                    .SelloPago = GetStringValue(partes, 22)
                                                                    ' Monto is read as a decimal. Nothing here compares
                                                                    ' it with the amounts paid in the related D lines.
                                                                    .Monto = GetDecimalValue(partes, 23)
                                                                    .FacturakFileNameTXT = info.Name
                                                                    .Estatus = GetStringValue(partes, 24)
                                                                    .Observaciones = GetStringValue(partes, 25)
                                                                    .Observaciones2 = GetStringValue(partes, 26)
                                                                    .Observaciones3 = GetStringValue(partes, 27)
                                                                    .Observaciones4 = GetStringValue(partes, 28)
                                                                    .Observaciones5 = GetStringValue(partes, 29)
                                                                    .Observaciones6 = GetStringValue(partes, 30)
                                                                    .Observaciones7 = GetStringValue(partes, 31)
                                                                    .Observaciones8 = GetStringValue(partes, 32)
                                                                    .Observaciones9 = GetStringValue(partes, 33)
                                                                    .Observaciones10 = GetStringValue(partes, 34)
                                                                    .Extranumerico = GetDecimalValue(partes, 35)
                                                                    .Extranumerico2 = GetDecimalValue(partes, 36)
                                                                    .Extranumerico3 = GetDecimalValue(partes, 37)
                                                                    .Extranumerico4 = GetDecimalValue(partes, 38)
                                                                    .Extranumerico5 = GetDecimalValue(partes, 39)
                                                                    .Extranumerico6 = GetDecimalValue(partes, 40)
                                                                    .Extranumerico7 = GetDecimalValue(partes, 41)
                                                                    .Extranumerico8 = GetDecimalValue(partes, 42)
                                                                    .Extranumerico9 = GetDecimalValue(partes, 43)
                                                                    .Extranumerico10 = GetDecimalValue(partes, 44)
                                                                    ' The number of fields selects the layout of the
                                                                    ' trailing payment fields. With 47 or 48 fields,
                                                                    ' field 45 is the relation type, 46 the UUID and 47
                                                                    ' the ERP flag. With 49 fields, IDCliente is at 47
                                                                    ' and the ERP flag at 48. With 50 fields, esEditable
                                                                    ' is at 48 (1 gives 1, anything else 0) and the ERP
                                                                    ' flag is at 49. With 46 fields or fewer, the ERP
                                                                    ' flag is at 45 and no related CFDI is read.
                                                                    If partes.Count > 46 Then
                                                                        ' The count includes the empty piece after a
                                                                        ' trailing pipe, so a trailing pipe moves a line
                                                                        ' into the next layout. More than 50 fields matches
                                                                        ' no branch and leaves these five properties at
                                                                        ' their defaults.
                                                                        If partes.Count > 46 And partes.Count <= 48 Then
                                                                            .TipoRelacionCFDIRelacionado = GetStringValue(partes, 45)
                                                                            .UUIDCFDIRelacionado = GetStringValue(partes, 46)
                                                                            .ERPProcesado = GetDecimalValue(partes, 47)
                                                                            .IDCliente = 0
                                                                            .esEditable = 0
                                                                        End If
                                                                        If partes.Count = 49 Then
                                                                            .TipoRelacionCFDIRelacionado = GetStringValue(partes, 45)
                                                                            .UUIDCFDIRelacionado = GetStringValue(partes, 46)
                                                                            .IDCliente = Convert.ToInt32(GetDecimalValue(partes, 47))
                                                                            .ERPProcesado = GetDecimalValue(partes, 48)
                                                                            .esEditable = 0
                                                                        End If
                                                                        If partes.Count = 50 Then
                                                                            .TipoRelacionCFDIRelacionado = GetStringValue(partes, 45)
                                                                            .UUIDCFDIRelacionado = GetStringValue(partes, 46)
                                                                            .IDCliente = Convert.ToInt32(GetDecimalValue(partes, 47))
                                                                            .esEditable = If(GetDecimalValue(partes, 48) = 1, 1, 0)
                                                                            .ERPProcesado = GetDecimalValue(partes, 49)
                                                                        End If
                                                                    Else
                                                                        ' With 46 fields or fewer, field 45 is read for the
                                                                        ' ERP flag even when the line is shorter than that.
                                                                        ' The result for missing fields depends on
                                                                        ' GetDecimalValue.
                                                                        .ERPProcesado = GetDecimalValue(partes, 45)
                                                                        .IDCliente = 0
                                                                        .esEditable = 0
                                                                    End If
                                                                    ' The payment is added before its documents are
                                                                    ' known. They are attached to it later, when the
                                                                    ' next H line or the end of the file is reached.
                                                                    Pagos.Add(oInterphasePago)
                                                                    ContadorMovimientos += 1
                                                                Else
                                                                    ' A related document is built for every non-blank
                                                                    ' line that is not H, but only D lines are added to
                                                                    ' the list. Lines with any other tag are dropped.
                                                                    oInterphaseDoctoRelacionado = New EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado
                                                                    With oInterphaseDoctoRelacionado
                                                                        ' The tag must be exactly "D" in upper case. A line
                                                                        ' tagged "d", or any other text, is dropped without
                                                                        ' an error.
                                                                        If partes(0) = "D" Then
                                                                            .IdDocumento = GetStringValue(partes, 1)
                                                                            ' A document belongs to the payment whose H line
                                                                            ' precedes it in the file. Its own NoDeControl is
                                                                            ' stored as given and is not used for that link.
                                                                            .NoDeControl = GetStringValue(partes, 2)
                                                                            .Serie = GetStringValue(partes, 3)
                                                                            .Folio = GetStringValue(partes, 4)
                                                                            .MonedaDR = GetStringValue(partes, 5)
                                                                            .MetodoDePagoDR = GetStringValue(partes, 6)
                                                                            .TipoCambioDR = GetDecimalValue(partes, 7)
                                                                            .NumParcialidad = GetDecimalValue(partes, 8)
                                                                            .ImpSaldoAnt = GetDecimalValue(partes, 9)
                                                                            .ImpPagado = GetDecimalValue(partes, 10)
                                                                            .ImpSaldoInsoluto = GetDecimalValue(partes, 11)
                                                                            .Observaciones = GetStringValue(partes, 12)
                                                                            .Observaciones2 = GetStringValue(partes, 13)
                                                                            .Observaciones3 = GetStringValue(partes, 14)
                                                                            .Observaciones4 = GetStringValue(partes, 15)
                                                                            .Observaciones5 = GetStringValue(partes, 16)
                                                                            .Observaciones6 = GetStringValue(partes, 17)
                                                                            .Observaciones7 = GetStringValue(partes, 18)
                                                                            .Observaciones8 = GetStringValue(partes, 19)
                                                                            .Observaciones9 = GetStringValue(partes, 20)
                                                                            .Observaciones10 = GetStringValue(partes, 21)
                                                                            .Extranumerico = GetDecimalValue(partes, 22)
                                                                            .Extranumerico2 = GetDecimalValue(partes, 23)
                                                                            .Extranumerico3 = GetDecimalValue(partes, 24)
                                                                            .Extranumerico4 = GetDecimalValue(partes, 25)
                                                                            .Extranumerico5 = GetDecimalValue(partes, 26)
                                                                            .Extranumerico6 = GetDecimalValue(partes, 27)
                                                                            .Extranumerico7 = GetDecimalValue(partes, 28)
                                                                            .Extranumerico8 = GetDecimalValue(partes, 29)
                                                                            .Extranumerico9 = GetDecimalValue(partes, 30)
                                                                            .Extranumerico10 = GetDecimalValue(partes, 31)
                                                                            ' The document is added to the pending list, not to
                                                                            ' a payment directly. The list is handed over as a
                                                                            ' whole at the next H line or at the end of the
                                                                            ' file.
                                                                            Documentos.Add(oInterphaseDoctoRelacionado)
                                                                        End If
                                                                    End With
                                                                End If
                                                            End With
                                                        End If
                                                    End If

                                                    ' After the last line is read, the pending documents
                                                    ' go to the last payment. A final H with no D lines
                                                    ' is kept without documents instead of failing.
                                                    If stream.EndOfStream Then
                                                        If ContadorMovimientos >= 1 AndAlso Not Documentos.Count < 1 Then
                                                            Pagos(ContadorMovimientos - 1).Documentos = Documentos
                                                            Documentos = New List(Of EntityObjects.Complementos.CLS_InterphaseDoctoRelacionado)
                                                        End If
                                                    End If
                                                Loop
                                                ' The reader must be closed before the move below.
                                                ' An open reader keeps the .pag file in use, and
                                                ' File.Move would fail.
                                                stream.Close()
                                                stream.Dispose()
                                                ' Payment files are archived in a fixed PAG
                                                ' subfolder of the monthly folder. No value from the
                                                ' file enters this path.
                                                outputdirectory = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "PAG")
                                                ' CreateDirectory builds the monthly folder and its
                                                ' PAG subfolder in one call when either is missing.
                                                If Not Directory.Exists(outputdirectory) Then
                                                    Directory.CreateDirectory(outputdirectory)
                                                End If
                                                Dim iFile As String = Path.Combine(outputdirectory, info.Name)
                                                If File.Exists(iFile) Then
                                                    File.Delete(iFile)
                                                End If
                                                ' As with invoices, the file is moved before
                                                ' InsertPago. A failed insert leaves it in the
                                                ' archive folder, which the catch receives as
                                                ' outputdirectory.
                                                File.Move(ArchivoPAG, iFile)
                                                ' InsertPago receives every payment of the file in
                                                ' one call. A file with only blank or D lines passes
                                                ' an empty list, and the file is archived anyway.
                                                InsertPago(Pagos)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' The reader is closed here only if the failure happened
                                        ' before the normal close.
                                        If Not stream Is Nothing Then
                                            ' The reader is already closed when the failure came
                                            ' after the normal close. Closing it again has no
                                            ' effect.
                                            stream.Close()
                                            stream.Dispose()
                                        End If
                                        ' The message uses the same
                                        ' "ErrorImportacion:name:message" form as the invoice
                                        ' loop. Invoice and payment failures therefore look alike
                                        ' in the reported messages.
                                        Dim sMessage As String = "ErrorImportacion:" & info.Name & ":" & ex.Message
                                        ex = New CoreException(ex.Message, sMessage)
                                        ' Payment failures use the payment-specific error mover.
                                        ' outputdirectory may still hold the value from an earlier
                                        ' file or from the invoice branch.
                                        CoreException.CoreException_MoverArchivosImportacion_AErrorPago(info.Name, outputdirectory)
                                        CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & info.Name, "")
                                        SetNewMensaje(sMessage)
                                    End Try
                                Next
                            End If
                        End If
                    Else
                        ' This exception is caught by the outer catch of this method, which
                        ' prefixes the message and throws it again to the caller.
                        Throw New System.Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    ' A missing configuration stops the run before any folder is listed. Like the
                    ' previous message, it is prefixed with the method name and thrown again by
                    ' the outer catch.
                    Throw New System.Exception("Debe completar la configuración de la interface.")
                End If


            Catch ex As System.Exception
                ' Only configuration errors and failures while listing the folder or loading the
                ' interface settings reach this catch. Per-file errors are handled inside the
                ' loops. The message is prefixed with the method name, written to the console and
                ' thrown again.
                Dim message = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(message)
                ' The new System.Exception carries only the prefixed message. The original
                ' exception's type and stack trace are not attached as an inner exception.
                Throw New System.Exception(message)
            End Try

        End Sub
        ''' <summary>
        ''' Reads the rest of the reader and splits it on pipes. Returns Nothing when the reader is
        ''' Nothing.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
            Dim Values As String
            Dim Data As String() = Nothing
            ' A Nothing reader gives Nothing rather than an empty array. A caller must test the
            ' result before indexing it.
            If Not mFile Is Nothing Then
                Values = mFile.ReadToEnd
                If Not Values Is Nothing Then
                    Data = Values.Split(New Char() {"|"c})
                End If
            End If
            Return Data
        End Function
        ''' <summary>
        ''' The check is case-insensitive, and a separator is appended to both full paths before
        ''' comparing. Without that separator, a target "D:\archive" would pass as inside a base
        ''' "D:\arch". The base folder itself counts as inside.
        ''' </summary>
        Private Function IsInsideFolder(ByVal baseFolder As String, ByVal target As String) As Boolean
            ' GetFullPath resolves "." and ".." segments, and resolves a relative path against the
            ' current directory. For example, a base "C:\in_m" and a target "C:\in_m\..\other"
            ' become "C:\in_m\" and "C:\other\", and the target fails the check.
            Dim fullBase As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim fullTarget As String = Path.GetFullPath(target).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            ' OrdinalIgnoreCase compares the two paths character by character without regard to
            ' letter case, the same way Windows folder names are compared. The result does not
            ' depend on the current culture.
            Return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
        End Function
        ''' <summary>
        ''' Removes only Environment.NewLine, which is CR LF on Windows. A lone CR or LF stays in
        ''' the text.
        ''' </summary>
        Private Function DelSaltodelinea(ByVal Cadena As String) As String
            Dim Cad As String
            ' String.Replace with an empty replacement deletes every CR LF pair. A Nothing
            ' argument throws, because Replace is called on it directly.
            Cad = Cadena.Replace(Environment.NewLine, "")
            Return Cad
        End Function


        ''' <summary>
        ''' Maps the configured code to an encoding: 1 is ASCII, 2 is UTF-7 and 3 is UTF-8. Code 0
        ''' and any unknown code fall back to Encoding.Default, the system ANSI code page on .NET
        ''' Framework.
        ''' </summary>
        Private Function GetEncodingType(ByVal Encoding As Integer) As System.Text.Encoding
            ' The caller converts gSystemConfig.Encoding to Integer before passing it in. Any
            ' value outside 1 to 3 falls through to Encoding.Default, the same result as code 0.
            Select Case Encoding
                Case 0
                    Return System.Text.Encoding.Default
                Case 1
                    Return System.Text.Encoding.ASCII
                Case 2
                    Return System.Text.Encoding.UTF7
                Case 3
                    Return System.Text.Encoding.UTF8
                Case Else
                    Return System.Text.Encoding.Default
            End Select
        End Function

        ''' <summary>
        ''' Reads the company RFC through the system connection string, not this object's
        ''' connection. Returns an empty string when there is no company. A failed lookup throws.
        ''' </summary>
        Private Function GetCompanyEmisorRfc() As String
            ' The RFC starts as an empty string, so a lookup that finds no company returns empty
            ' text rather than Nothing.
            Dim sCompanyHost As String = String.Empty
            Try

                Dim companiaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                With companiaBAL
                    .ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
                    Dim entity As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo =
                        companiaBAL.GetCompaniaInfo()
                    ' GetCompaniaInfo may return Nothing. In that case the empty RFC is returned
                    ' and the operation or payment is built with an empty emitter.
                    If Not entity Is Nothing Then
                        sCompanyHost = entity.Rfc
                    End If
                End With
                Return sCompanyHost
            Catch ex As Exception
                ' Throw without an argument rethrows the same exception and keeps its stack trace.
                ' The failure reaches the caller's per-file catch, or the outer catch of
                ' ImportDocuments.
                Throw
            End Try
        End Function

#End Region

    End Class


End Namespace
