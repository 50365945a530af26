' Imports text-file invoices from a configured input folder, builds an operation object for each
' one, files the source files away and passes the operation to Insert. Each "*.txt" file holds one
' pipe-separated header record. A matching ".hea" file holds comma-separated detail lines. An
' optional ".ccd.txt" file holds one comma-separated foreign-trade record. The three files are
' read, then closed, then moved into a date and series folder, and only after that is the
' operation inserted. A failure on any file is reported and moved aside, and the loop continues
' with the next file. The outer handler only catches configuration or directory-listing failures
' and rethrows them.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Interfaces


Public Partial Class CLS_InterfaseFenmerenDAO
    Inherits CLS_GenericSQLInterfaseDAO
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const DOS_PTOS_SEPARATOR As String = "DOS_PTOS_SEPARATOR"
    ''' <summary>
    ''' Each constant holds its own name as its text, so the exception message, the separator in the
    ''' per-file error message, the date format pattern and the branch-prefix comparison all use
    ''' these literals exactly as written.
    ''' </summary>
    Private Const ERROR_GENERAL_DE_APLICACION As String = "ERROR_GENERAL_DE_APLICACION"
    Private Const FMT_DSHORT As String = "FMT_DSHORT"
    Private Const SUCURSAL_PREFIX_TMI As String = "SUCURSAL_PREFIX_TMI"


    ''' <summary>
    ''' Passes the connection string to the base DAO, then builds an empty table of three string
    ''' columns that is exposed through conv. Nothing in this method fills its rows.
    ''' </summary>
    Public Sub New(SQLConnString As String)
        MyBase.New(SQLConnString)

        conv = New DataTable()
        conv.Columns.Add("Facturak", GetType(System.String))
        conv.Columns.Add("proveedor", GetType(System.String))
        conv.Columns.Add("key_usuario", GetType(System.String))
    End Sub

    ''' <summary>
    ''' Processes every matching file in gSystemConfig.InputDirectory in the order
    ''' Directory.GetFiles returns them. Each file gets its own Try block, so a bad file is reported
    ''' through CoreException and SetNewMensaje without stopping the rest. Only a failure outside
    ''' the per-file loop reaches the outer Catch, which rethrows it to the caller.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            ' The configuration must be loaded before this is called. Both checks throw into the
            ' outer Catch, which prefixes the message with "Error() " and rethrows it.
            If IsNothing(gSystemConfig) Then Throw New Exception(ERROR_GENERAL_DE_APLICACION)

            If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then Throw New Exception("El servicio [MinetraImportaFacturas] requiere la configuración del directorio de impostación.")

            ' This is declared outside the loop and cleared for each file. A failure before the
            ' series folder is assigned passes an empty string.
            Dim NuevaRutaCarpeta As String = String.Empty

            Dim files() As String

            ' Only the top level of the input folder is searched. On Windows a three-letter
            ' pattern such as "*.txt" can also match longer extensions, which is why the extension
            ' is tested again inside the loop.
            files = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")

            ' When the folder has no text files, the loop is skipped and the method returns
            ' without doing anything.
            If Not (files Is Nothing) Then
                If files.Length > 0 Then

                    For Each ArchTxt As String In files
                        Dim fTxt As String
                        Dim fInfo As New IO.FileInfo(ArchTxt)
                        ' This is reset for every file, so the error handler never moves a file
                        ' into the folder of an earlier one.
                        NuevaRutaCarpeta = String.Empty

                        ' These start as Nothing so that the Catch block closes only the readers
                        ' that this file actually opened.
                        Dim SRhea As StreamReader = Nothing
                        Dim SRdet As StreamReader = Nothing
                        Dim SRccd As StreamReader = Nothing

                        Try
                            ' The test is case-insensitive, so "A.TXT" passes, while a name such
                            ' as "A.txtx" that the wildcard may also return is skipped.
                            If (String.Compare(fInfo.Extension, ".txt", True) = 0) Then
                                fTxt = fInfo.FullName
                                ' Replace with start 1, count -1 and binary compare swaps every
                                ' case-sensitive occurrence of the real extension text. For
                                ' example, C:\in\F001.txt becomes C:\in\F001.hea.
                                Dim fHea As String = Replace(fInfo.FullName, fInfo.Extension, ".hea", 1, -1, vbBinaryCompare)
                                ' The same substitution gives the optional foreign-trade
                                ' companion, for example C:\in\F001.ccd.txt.
                                Dim fNextSFC As String = Replace(fInfo.FullName, fInfo.Extension, ".ccd.txt", 1, -1, vbBinaryCompare)

                                ' Both the text file and the ".hea" file must exist. If either is
                                ' missing, the Else branch throws, and the file goes through the
                                ' error path with no series folder set.
                                If File.Exists(fTxt) AndAlso File.Exists(fHea) Then

                                    ' The text file is read as the UTF-8 header and the ".hea"
                                    ' file as the UTF-8 detail source.
                                    SRhea = New StreamReader(fTxt, System.Text.Encoding.UTF8)
                                    SRdet = New StreamReader(fHea, System.Text.Encoding.UTF8)

                                    ' The companion file is opened only when it exists. It uses
                                    ' Encoding.Default rather than UTF-8, so non-ASCII bytes in it
                                    ' decode differently from the other two files.
                                    If (File.Exists(fNextSFC)) Then SRccd = New StreamReader(fNextSFC, System.Text.Encoding.Default)

                                    If Not SRhea Is Nothing Then

                                        ' The whole header file becomes one string. Line breaks
                                        ' are not separators here, so the header must be one
                                        ' record, and any trailing newline stays inside the last
                                        ' field.
                                        Dim Line As String = SRhea.ReadToEnd()
                                        If Not Line Is Nothing Then
                                            Dim Delimitador As Char = "|"c
                                            ' Index 0 is the text before the first pipe and is
                                            ' never read. Fields start at index 1. For
                                            ' "|FA|125|A|3|..." the type is "FA", the folio is
                                            ' 125, the series is "A" and the branch is 3.
                                            Dim words() As String = Line.Split(Delimitador)

                                            Dim Operacion As New CLS_InterfaseGenericOperationInfo()
                                            With Operacion
                                                .TipoComprobante.Descripcion = GetStringValue(words, 1)                              'CFD: Tipo de Comprobante
                                                .FolioNumber = GetDecimalValue(words, 2)                                             'CFD: Folio
                                                .FolioSerie = GetStringValue(words, 3)  'CFD: Serie
                                                ' The stored series joins the trimmed type and the
                                                ' trimmed series. For example, "FA" and " A " give
                                                ' "FAA". The folder at the end of the method still
                                                ' uses only words(3).
                                                .FolioSerie = .TipoComprobante.Descripcion.Trim & .FolioSerie.Trim

                                                ' Fields 1 to 52 are read with no length check.
                                                ' Convert.ToInt32 on a Decimal rounds halves to
                                                ' even, so 2.5 gives 2 and 3.5 gives 4.
                                                .Sucursal.Id = Convert.ToInt32(GetDecimalValue(words, 4))                            'CFD: Sucursal Emisora
                                                .FormaPago = GetStringValue(words, 6)                                                'CFD: Forma de Pago
                                                .CondicionesPago = GetStringValue(words, 7)                                          'CFD: Condiciones de Pago
                                                .MetodoPago = GetStringValue(words, 8)                                               'CFD: Metodo de Pago
                                                .MotivoDescuento = GetStringValue(words, 9)                                          'CFD: Motivo de Descuento
                                                .Moneda = GetStringValue(words, 10)                                                  'CFD: Tipo de Moneda
                                                .Paridad = GetDecimalValue(words, 11)                                                'CFD: Tipo de cambio de la moneda
                                                .NumeroControl = GetStringValue(words, 12)                                           'CFD: Número de control interno.
                                                .NumeroOrden = GetStringValue(words, 13)                                             'CFD: Número de la orden de compra.
                                                .NumeroRemision = GetStringValue(words, 14)                                          'CFD: Número de la remisión.
                                                .Receptor.ClaveCliente = GetStringValue(words, 15)
                                                ' When the ".ccd.txt" companion exists, field 16 is
                                                ' replaced by this fixed RFC literal. IIf evaluates
                                                ' both branches, so field 16 is still read either
                                                ' way.
                                                .Receptor.Rfc = IIf(File.Exists(fNextSFC), "XAXX010101000", GetStringValue(words, 16)) 'CFD: RFC del receptor 
                                                .Receptor.NombreComercial = GetStringValue(words, 17)
                                                .Receptor.RazonSocial = GetStringValue(words, 18)  'CFD: Razón social del receptor
                                                .Receptor.DomicilioFical.Calle = GetStringValue(words, 19)                           'CFD: Calle del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.noExterior = GetStringValue(words, 20)                      'CFD: numero del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.noInterior = GetStringValue(words, 21)                      'CFD: numero del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.Referencia = GetStringValue(words, 22)                      'CFD: Referencia del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.Colonia = GetStringValue(words, 23)                         'CFD: Colonia del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.Localidad = GetStringValue(words, 24)                       'CFD: Localidad del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.Municipio = GetStringValue(words, 25)                       'CFD: Municipio del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.Estado = GetStringValue(words, 26)                          'CFD: Estado del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.Pais = GetStringValue(words, 27)                            'CFD: Pais del domicilio fiscal del receptor
                                                .Receptor.DomicilioFical.CodigoPostal = GetStringValue(words, 28)
                                                .Receptor.Email = GetStringValue(words, 29)
                                                .EntregarA.NombreComercial = GetStringValue(words, 30)                               'CFD: Nombre comercial del cliente
                                                .EntregarA.RazonSocial = GetStringValue(words, 31)                                   'CFD: Razón social del cliente
                                                .EntregarA.DomicilioFical.Calle = GetStringValue(words, 32)                          'CFD: Calle del domicilio
                                                .EntregarA.DomicilioFical.Estado = GetStringValue(words, 33)                         'CFD: Estado del domicilio fiscal
                                                .Subtotal = GetDecimalValue(words, 34)                                               'CFD: Subtotal
                                                .DescuentoPorciento = GetDecimalValue(words, 35)                                     'CFD: Descuento Porcentaje
                                                .DescuentoImporte = GetDecimalValue(words, 36)                                       'CFD: Descuento Importe
                                                .IvaRetenido = GetDecimalValue(words, 37)
                                                .IsrRetenido = GetDecimalValue(words, 38)
                                                .TasaIva = GetDecimalValue(words, 39)
                                                .TotalIva = GetDecimalValue(words, 40)
                                                ' The lodging-tax values start at zero. Fields 56
                                                ' and 57 can overwrite them, and the branch-prefix
                                                ' block below can overwrite them again.
                                                .ISHPorciento = 0
                                                .ISHImporte = 0

                                                .TotalImporte = GetDecimalValue(words, 41)
                                                .Estatus = GetStringValue(words, 42)
                                                .Observaciones1 = GetStringValue(words, 43)
                                                .Observaciones2 = GetStringValue(words, 44)
                                                .Observaciones3 = GetStringValue(words, 45)
                                                .Observaciones4 = GetStringValue(words, 46)
                                                .Observaciones5 = GetStringValue(words, 47)
                                                .ExtraNumerico1 = GetDecimalValue(words, 48)
                                                .ExtraNumerico2 = GetDecimalValue(words, 49)
                                                .ExtraNumerico3 = GetDecimalValue(words, 50)
                                                .ExtraNumerico4 = GetDecimalValue(words, 51)
                                                .ExtraNumerico5 = GetDecimalValue(words, 52)
                                                ' From here on, each field is read only when the
                                                ' array is long enough to contain it. A 58-element
                                                ' header (indices 0 to 57) fills everything up to
                                                ' ISHImporte and leaves NumCtaPago unset. esEditable
                                                ' becomes True only when field 53 equals exactly 1.
                                                If (words.Length > 53) Then .esEditable = IIf(GetDecimalValue(words, 53) = 1, True, False)
                                                If (words.Length > 54) Then .IepsPorciento = GetDecimalValue(words, 54)
                                                If (words.Length > 55) Then .IepsImporte = GetDecimalValue(words, 55)
                                                If (words.Length > 56) Then .ISHPorciento = GetDecimalValue(words, 56)
                                                If (words.Length > 57) Then .ISHImporte = GetDecimalValue(words, 57)
                                                .FacturakFileNameTXT = fInfo.Name

                                                If (words.Length > 58) Then .NumCtaPago = GetStringValue(words, 58)

                                                'CFDI - Folio Fiscal
                                                If (words.Length > 59) Then .SerieFolioFiscalOriginal = GetStringValue(words, 59)
                                                If (words.Length > 60) Then .FolioFiscalOriginal = GetStringValue(words, 60)
                                                If (words.Length > 61) Then .MontoFolioFiscalOriginal = GetDecimalValue(words, 61)
                                                If (words.Length > 62) Then
                                                    ' The original fiscal date is parsed only when the
                                                    ' text is non-empty. A blank field leaves
                                                    ' FechaFolioFiscalOriginal unset, so parsing never
                                                    ' sees an empty string.
                                                    If Not String.IsNullOrEmpty(GetStringValue(words, 62)) Then .FechaFolioFiscalOriginal = LORVAVEX.EVRERA.BusinessLayer.CLS_DateTime.ParseExact(GetStringValue(words, 62))
                                                End If

                                                'Extencion de Layout para Interfase mayor a 1000 bytes
                                                If (words.Length > 63) Then .Observaciones6 = GetStringValue(words, 63)
                                                If (words.Length > 64) Then .Observaciones7 = GetStringValue(words, 64)
                                                If (words.Length > 65) Then .Observaciones8 = GetStringValue(words, 65)
                                                If (words.Length > 66) Then .Observaciones9 = GetStringValue(words, 66)
                                                If (words.Length > 67) Then .Observaciones10 = GetStringValue(words, 67)

                                                If (words.Length > 68) Then .ExtraNumerico6 = GetDecimalValue(words, 68)
                                                If (words.Length > 69) Then .ExtraNumerico7 = GetDecimalValue(words, 69)
                                                If (words.Length > 70) Then .ExtraNumerico8 = GetDecimalValue(words, 70)
                                                If (words.Length > 71) Then .ExtraNumerico9 = GetDecimalValue(words, 71)
                                                If (words.Length > 72) Then .ExtraNumerico10 = GetDecimalValue(words, 72)
                                                If (words.Length > 73) Then .PDFFile = GetStringValue(words, 73)

                                                ' This block runs after fields 56 and 57, so for the
                                                ' matching branch prefix ExtraNumerico1 and
                                                ' ExtraNumerico2 always win over the dedicated
                                                ' lodging-tax fields.
                                                If (gSystemConfig.SucursalPrefix = SUCURSAL_PREFIX_TMI) Then
                                                    .ISHPorciento = .ExtraNumerico1
                                                    .ISHImporte = .ExtraNumerico2
                                                End If
                                            End With

                                            ' Each detail line is split on commas and becomes one
                                            ' CLS_OperacionDetalleInfo. Lines are added in file
                                            ' order.
                                            While Not SRdet.EndOfStream

                                                'Leemos la siguiente línea del archivo de detalle..
                                                Line = SRdet.ReadLine()

                                                'Creamos el arreglo donde se separan las columnas
                                                'del detalle
                                                Dim det() As String = Split(Line, ",", , CompareMethod.Binary)

                                                'Validamos que encontró columnas en la línea..
                                                If det IsNot Nothing AndAlso Line.Trim() <> String.Empty AndAlso Line.Substring(0, 1) = "," Then

                                                    ' For ",x,2,PZA,ID1,C01,Bolt,10,0,0,16,3.2,23.2,"
                                                    ' the line gives quantity 2, unit "PZA", code "C01",
                                                    ' unit value 10 and amount 23.2. Indices 2 to 13 are
                                                    ' read unconditionally, and later ones only when
                                                    ' present.
                                                    Dim Detalle As New CLS_OperacionDetalleInfo()
                                                    With Detalle
                                                        .Cantidad = GetDecimalValue(det, 2)                      '1.Columna
                                                        .Unidades = GetStringValue(det, 3)                        '2.Columna
                                                        .Identificacion = GetStringValue(det, 4)                             '3.Columna
                                                        .Codigo = GetStringValue(det, 5)                              '4.Columna
                                                        .Descripcion = GetStringValue(det, 6)                          '5.Columna
                                                        .ValorUnitario = GetDecimalValue(det, 7)                   '6.Columna
                                                        .DescuentoPorciento = GetDecimalValue(det, 8)                       '7.Columna
                                                        .DescuentoImporte = GetDecimalValue(det, 9)                    '8.Columna
                                                        .IvaPorciento = GetDecimalValue(det, 10)                     '9.Columna
                                                        .IvaImporte = GetDecimalValue(det, 11)                        '10.Columna
                                                        .Importe = GetDecimalValue(det, 12)                        '11.Columna
                                                        .Observaciones = GetStringValue(det, 13)                                    '12.Columna
                                                        If (det.Length > 14) Then .Pedimento = GetStringValue(det, 14)
                                                        If (det.Length > 15) Then .FhaPedimento = GetStringValue(det, 15)
                                                        If (det.Length > 16) Then .AduanaPedimento = GetStringValue(det, 16)
                                                        If (det.Length > 17) Then .IepsPorcentaje = GetDecimalValue(det, 17)
                                                        If (det.Length > 18) Then .IepsImporte = GetDecimalValue(det, 18)
                                                        If (det.Length > 19) Then .Observaciones2 = GetStringValue(det, 19)
                                                        If (det.Length > 20) Then .Observaciones3 = GetStringValue(det, 20)
                                                        If (det.Length > 21) Then .Observaciones4 = GetStringValue(det, 21)
                                                        If (det.Length > 22) Then .Observaciones5 = GetStringValue(det, 22)
                                                        If (det.Length > 23) Then .ExtraNumerico1 = GetDecimalValue(det, 23)
                                                        If (det.Length > 24) Then .ExtraNumerico2 = GetDecimalValue(det, 24)
                                                        If (det.Length > 25) Then .ExtraNumerico3 = GetDecimalValue(det, 25)
                                                        If (det.Length > 26) Then .ExtraNumerico4 = GetDecimalValue(det, 26)
                                                        If (det.Length > 27) Then .ExtraNumerico5 = GetDecimalValue(det, 27)
                                                        ' Convert.ToBoolean on a Decimal gives True for any
                                                        ' non-zero value, so 1 and 2 both exclude the line.
                                                        If (det.Length > 28) Then .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(det, 28))
                                                        If (det.Length > 29) Then .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(det, 29))


                                                        'Extencion de Layout para Interfase mayor a 1000 bytes.
                                                        If (det.Length > 30) Then .Observaciones6 = GetStringValue(det, 30)
                                                        If (det.Length > 31) Then .Observaciones7 = GetStringValue(det, 31)
                                                        If (det.Length > 32) Then .Observaciones8 = GetStringValue(det, 32)
                                                        If (det.Length > 33) Then .Observaciones9 = GetStringValue(det, 33)
                                                        If (det.Length > 34) Then .Observaciones10 = GetStringValue(det, 34)

                                                        If (det.Length > 35) Then .ExtraNumerico6 = GetDecimalValue(det, 35)
                                                        If (det.Length > 36) Then .ExtraNumerico7 = GetDecimalValue(det, 36)
                                                        If (det.Length > 37) Then .ExtraNumerico8 = GetDecimalValue(det, 37)
                                                        If (det.Length > 38) Then .ExtraNumerico9 = GetDecimalValue(det, 38)
                                                        If (det.Length > 39) Then .ExtraNumerico10 = GetDecimalValue(det, 39)
                                                    End With

                                                    Operacion.Detalle.Add(Detalle)

                                                End If

                                            End While

                                            'Si existe el archivo Next SFC...
                                            If (File.Exists(fNextSFC)) Then
                                                ' ReadToEnd consumes the whole companion file on the
                                                ' first pass, so this loop body runs once and treats
                                                ' the entire file as one comma-separated record.
                                                While Not SRccd.EndOfStream
                                                    'Leemos el contenido del archivo..
                                                    Line = SRccd.ReadToEnd()

                                                    'Creamos el arreglo donde se separan las columnas
                                                    'del detalle
                                                    Dim det() As String = Split(Line, ",", , CompareMethod.Binary)

                                                    'Validamos que encontró columnas en la línea..
                                                    If det IsNot Nothing AndAlso Line.Trim() <> String.Empty AndAlso Line.Substring(0, 1) = "," Then

                                                        ' A new list is built for each record and assigned
                                                        ' to Operacion.CCE, so the operation ends up with
                                                        ' exactly one foreign-trade item.
                                                        Dim listaComercioExterior As New List(Of CLS_ComercioExteriorInfo)

                                                        Dim item As New CLS_ComercioExteriorInfo
                                                        With item
                                                            'Cuando son documentos tipo S los que uncamente llevan CCE, la version de CCE S 1.1
                                                            .Version = "1.1"
                                                            'Definir Tipo de Operacion
                                                            .TipoOperacion = det(3).Trim
                                                            'Numero Cliente Clave Pedimento
                                                            .ClaveDePedimento = det(4).Trim
                                                            ' The origin-certificate flag and the subdivision
                                                            ' are set only when their text is non-empty. Text
                                                            ' that is not a whole number makes Convert.ToInt32
                                                            ' throw.
                                                            If Not String.IsNullOrEmpty(det(5).Trim) Then .CertificadoOrigen = Convert.ToInt32(det(5).Trim)
                                                            'Numero de certificado origen
                                                            .NumCertificadoOrigen = det(6).Trim
                                                            .NumeroExportadorConfiable = det(7).Trim
                                                            .Incoterm = det(8).Trim
                                                            If Not String.IsNullOrEmpty(det(9).Trim) Then .Subdivision = Convert.ToInt32(det(9).Trim)
                                                            .Observaciones = det(10).Trim
                                                            ' A blank exchange rate or blank USD total becomes
                                                            ' 0. Non-blank text is converted with the current
                                                            ' culture's number format.
                                                            .TipoCambioUSD = If(Not String.IsNullOrEmpty(det(11).Trim), Convert.ToDecimal(det(11).Trim), 0D)
                                                            .TotalUSD = If(Not String.IsNullOrEmpty(det(12).Trim), Convert.ToDecimal(det(12).Trim), 0D)

                                                            .Emisor = New CLS_Emisor()
                                                            .Emisor.Curp = det(13).Trim
                                                            .Receptor = New CLS_Receptor()
                                                            .Receptor.Curp = det(14).Trim
                                                            .Receptor.NumRegIdTrib = det(15).Trim

                                                            .Destinatario = New CLS_Destinatario()
                                                            .Destinatario.NumRegIdTrib = det(16).Trim
                                                            .Destinatario.Rfc = det(17).Trim
                                                            .Destinatario.Curp = det(18).Trim
                                                            .Destinatario.Nombre = det(19).Trim

                                                            .Destinatario.Domicilio = New CLS_Domicilio()
                                                            .Destinatario.Domicilio.Calle = det(20).Trim
                                                            .Destinatario.Domicilio.NumeroExterior = det(21).Trim
                                                            .Destinatario.Domicilio.NumeroInterior = det(22).Trim
                                                            .Destinatario.Domicilio.Colonia = det(23).Trim
                                                            .Destinatario.Domicilio.Localidad = det(24).Trim
                                                            .Destinatario.Domicilio.Referencia = det(25).Trim
                                                            .Destinatario.Domicilio.Municipio = det(26).Trim
                                                            .Destinatario.Domicilio.Estado = det(27).Trim
                                                            .Destinatario.Domicilio.Pais = det(28).Trim
                                                            .Destinatario.Domicilio.CodigoPostal = det(29).Trim

                                                            ' Goods start at index 32, and each good takes a
                                                            ' block of 12 fields. Indices 30 and 31 are not
                                                            ' read.
                                                            .Mercancias = New List(Of CLS_Mercancia)
                                                            Dim i As Integer = 32
                                                            ' The test guarantees that det(i + 9), the last
                                                            ' index read, exists. With 44 fields, i = 32 reads
                                                            ' indices 32 to 41; at i = 44 the test 44 >= 54
                                                            ' fails, so only one good is built.
                                                            While det.Count() >= i + (10)
                                                                Dim mercancia = New CLS_Mercancia
                                                                mercancia.NoIdentificacion = det(i).Trim
                                                                mercancia.FraccionArancelaria = det(i + 1).Trim
                                                                ' Customs quantity, unit and unit value are always
                                                                ' set to zero or empty, and the block's offsets 2,
                                                                ' 3, 4, 6, 7, 10 and 11 are not read.
                                                                mercancia.CantidadAduana = 0
                                                                mercancia.UnidadAduana = String.Empty
                                                                mercancia.ValorUnitarioAduana = 0
                                                                ' IIf returns an Object, so either the trimmed text
                                                                ' or 0 is converted to the type of ValorDolares on
                                                                ' assignment.
                                                                mercancia.ValorDolares = IIf(Not String.IsNullOrEmpty(det(i + 5).Trim), det(i + 5).Trim, 0)
                                                                mercancia.DescripcionesEspecificas = New List(Of CLS_DescripcionEspecifica)
                                                                ' Each good gets exactly one specific description,
                                                                ' built from offsets 8 (sub-model) and 9 (serial
                                                                ' number).
                                                                Dim descripcion As New CLS_DescripcionEspecifica
                                                                descripcion.SubModelo = det(i + 8).Trim
                                                                descripcion.NumeroSerie = det(i + 9).Trim
                                                                mercancia.DescripcionesEspecificas.Add(descripcion)
                                                                .Mercancias.Add(mercancia)
                                                                i += 12
                                                            End While
                                                        End With
                                                        listaComercioExterior.Add(item)
                                                        Operacion.CCE = listaComercioExterior
                                                    End If
                                                End While
                                            End If


                                            ' All readers are closed before the files are moved,
                                            ' because Windows refuses to move a file that is still
                                            ' open.
                                            SRhea.Close()
                                            SRdet.Close()
                                            If (Not SRccd Is Nothing) Then SRccd.Close()

                                            SRhea.Dispose()
                                            SRdet.Dispose()
                                            If (Not SRccd Is Nothing) Then SRccd.Dispose()


                                            ' The date folder is the result of mod_path_ on the
                                            ' input directory, followed by the current date
                                            ' formatted with FMT_DSHORT. A run that crosses
                                            ' midnight therefore files into two different date
                                            ' folders.
                                            Dim CarpetaFecha As String = mod_path_(gSystemConfig.InputDirectory) & Format(Now, FMT_DSHORT)
                                            ' The raw series field words(3) names the subfolder,
                                            ' not the combined FolioSerie.
                                            Dim RutaSerie As String = String.Format("{0}\{1}", CarpetaFecha, words(3).Trim())

                                            ' A series such as "..\..\tmp" resolves outside the
                                            ' date folder and is rejected here. The exception
                                            ' comes before NuevaRutaCarpeta is set, so the error
                                            ' handler receives an empty folder.
                                            If Not EstaDentroDeCarpeta(CarpetaFecha, RutaSerie) Then
                                                Throw New Exception("[MinetraProcesadorDatosInterfaceFenmeren] La serie del documento no es un nombre de carpeta válido.")
                                            End If

                                            ' The folder is recorded only after it passes
                                            ' validation. From here on, a failure tells the error
                                            ' handler where the files were moved.
                                            NuevaRutaCarpeta = RutaSerie

                                            If Not Directory.Exists(NuevaRutaCarpeta) Then
                                                Directory.CreateDirectory(NuevaRutaCarpeta)
                                            End If

                                            Dim destTxt As String = Path.Combine(NuevaRutaCarpeta, fInfo.Name)
                                            Dim destHea As String = Path.Combine(NuevaRutaCarpeta, Replace(fInfo.Name, fInfo.Extension, ".hea", 1, -1, vbBinaryCompare))
                                            Dim destNextSFC As String = Path.Combine(NuevaRutaCarpeta, Replace(fInfo.Name, fInfo.Extension, ".ccd.txt", 1, -1, vbBinaryCompare))

                                            ' Any earlier copies in the target folder are deleted
                                            ' first, because File.Move fails when the destination
                                            ' already exists. Re-importing the same names replaces
                                            ' the older files.
                                            If File.Exists(destTxt) Then File.Delete(destTxt)
                                            If File.Exists(destHea) Then File.Delete(destHea)
                                            If File.Exists(destNextSFC) Then File.Delete(destNextSFC)

                                            ' The files are moved before Insert runs, so a failed
                                            ' insert leaves them in the series folder, and that
                                            ' folder is what the error handler receives.
                                            File.Move(fTxt, destTxt)
                                            File.Move(fHea, destHea)
                                            ' The companion is moved only when it exists, which
                                            ' matches the condition under which it was opened.
                                            If (File.Exists(fNextSFC)) Then File.Move(fNextSFC, destNextSFC)

                                            ' Persistence is the last step. It runs only after
                                            ' parsing, validation and moving have all succeeded
                                            ' for this file.
                                            Insert(Operacion)

                                        End If

                                    End If

                                Else
                                    ' This is reached when the ".hea" file, or the text file
                                    ' itself, is missing at the time of the check.
                                    Throw New Exception("[MinetraProcesadorDatosInterfaceFenmeren] No se encontro el archivo de Detalle, para completar los datos de la Operación.")
                                End If

                            End If

                        Catch ex As Exception
                            ' Readers that may still be open after a mid-parse failure are
                            ' released here. Readers already closed before the move are closed
                            ' again without harm.
                            If Not SRhea Is Nothing Then
                                SRhea.Close()
                                SRhea.Dispose()
                            End If

                            If Not SRdet Is Nothing Then
                                SRdet.Close()
                                SRdet.Dispose()
                            End If

                            If Not SRccd Is Nothing Then
                                SRccd.Close()
                                SRccd.Dispose()
                            End If

                            ' The message joins "Atención: ", the file name, the separator literal
                            ' and the original message. The same text is passed to CoreException
                            ' and to SetNewMensaje.
                            Dim sDescMsgMov As String = "Atención: " & fInfo.Name & DOS_PTOS_SEPARATOR & ex.Message
                            ex = New CoreException(ex.Message, sDescMsgMov)
                            ' The file name and the series folder, which may be empty, are handed
                            ' over so the import files can be moved to the error location.
                            CoreException.CoreException_MoverArchivosImportacion_AError(fInfo.Name, NuevaRutaCarpeta)
                            ' An error notice is sent with the file name as its subject and an
                            ' empty body argument.
                            CoreException.CoreException_EnviarCorreoError("Atención: " & fInfo.Name, String.Empty)
                            ' The message is recorded and the exception is not rethrown, so the
                            ' For Each loop continues with the next file.
                            SetNewMensaje(sDescMsgMov)
                        End Try

                    Next

                End If
            End If


        Catch ex As Exception
            ' The caller receives a plain Exception whose message starts with "Error() ", after
            ' the same text has been written to the console.
            Dim sDescMsg As String = String.Format("Error() {0}", ex.Message)
            Console.WriteLine(sDescMsg)
            Throw New Exception(sDescMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves both paths to absolute form and strips trailing separators. It then accepts the
    ''' path when it equals the base or starts with the base plus a separator, ignoring case. With
    ''' base C:\in\D, C:\in\D\A passes and C:\in\DX fails. An empty series gives C:\in\D\, which
    ''' trims to the base itself and passes, so such files go directly into the date folder.
    ''' </summary>
    Private Function EstaDentroDeCarpeta(ByVal CarpetaBase As String, ByVal Ruta As String) As Boolean
        Dim baseCompleta As String = Path.GetFullPath(CarpetaBase).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim rutaCompleta As String = Path.GetFullPath(Ruta).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Return String.Equals(rutaCompleta, baseCompleta, StringComparison.OrdinalIgnoreCase) OrElse
            rutaCompleta.StartsWith(baseCompleta & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Reads the whole stream and splits it on pipes, the same way the header is parsed. It returns
    ''' Nothing when the reader is Nothing. Index 0 again holds the text before the first pipe.
    ''' </summary>
    Private Function ObtenerDatos(ByVal Reader As StreamReader) As String()
        Dim words() As String = Nothing
        If Not Reader Is Nothing Then
            Dim Line As String = Reader.ReadToEnd()
            If Not Line Is Nothing Then
                Dim Delimitador As Char = "|"c
                words = Line.Split(Delimitador)
            End If
        End If

        ObtenerDatos = words
    End Function

    ''' <summary>
    ''' Holds the three-column string table created in the constructor. It is public and settable,
    ''' so callers can replace it.
    ''' </summary>
    Public Property conv As DataTable

End Class

End Namespace
