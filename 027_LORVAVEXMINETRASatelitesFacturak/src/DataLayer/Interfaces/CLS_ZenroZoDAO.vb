' Turns text exports dropped in the configured input folder into operation records.
' ImportDocuments lists the folder and reads each qualifying file line by line as key=value pairs,
' filling one CLS_InterfaseGenericOperationInfo with issuer, branch, client, delivery, total and
' item data; it then passes that record to Insert and moves the file into a per-day folder. Two
' keys open multi-line blocks of '|'-separated rows, which are read from the same StreamReader up
' to an end marker before the outer line loop carries on. Several fields depend on keys read
' earlier in the same file, so key order matters. A failure in one file is reported through
' CoreException and SetNewMensaje while the batch goes on, and LeerClientes is a separate helper
' that splits a reader's remaining text on '|'.
Imports CFDII
Imports LORVAVEX.MINETRA.Core.Objects
Imports LORVAVEX.EVRERA
Imports System.IO
Imports LORVAVEX.MINETRA.Core.EntityObjects

Namespace DataLayer.Interfaces
    Partial Public Class CLS_ZenroZoDAO : Inherits CLS_GenericSQLInterfaseDAO
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const CURRENCY_COIN_DOLARES As String = "CURRENCY_COIN_DOLARES"
        ''' <summary>
        ''' The CURRENCY_COIN pair is what Moneda receives: the dollar value when the file's
        ''' currency value equals MCP_MONEDA_DOLARES, and the national value for any other value.
        ''' </summary>
        Private Const CURRENCY_COIN_NACIONALES As String = "CURRENCY_COIN_NACIONALES"
        ''' <summary>
        ''' Used as the suffix of the per-day folder that each fully parsed file is moved into.
        ''' </summary>
        Private Const DIRECTORY_PROCESS_PREFIX As String = "DIRECTORY_PROCESS_PREFIX"
        ''' <summary>
        ''' The factura and credit-note codes are the only two values ever written to
        ''' TipoComprobante.Descripcion, whether by the comprobante type key or by the NC serie key.
        ''' </summary>
        Private Const DOCUMENT_FACTURA_CODE As String = "DOCUMENT_FACTURA_CODE"
        Private Const DOCUMENT_NC_CODE As String = "DOCUMENT_NC_CODE"
        ''' <summary>
        ''' Stored as FolioSerie when the file's serie value is blank after trimming, so it then
        ''' becomes the prefix of NumeroControl.
        ''' </summary>
        Private Const FACTURAK_SERIE_CODE_BAZ As String = "FACTURAK_SERIE_CODE_BAZ"
        ''' <summary>
        ''' Compared, ignoring case, with FileInfo.Extension to decide whether a file is imported.
        ''' FileInfo.Extension includes the leading dot.
        ''' </summary>
        Private Const FILE_TXT_EXT As String = "FILE_TXT_EXT"
        ''' <summary>
        ''' Constants ending in _EMPRESA fill the Sucursal object, those ending in _CLIENTE fill
        ''' Receptor and its DomicilioFical, and those ending in _ENTREGA_CLIENTE fill EntregarA, as
        ''' the Select Case in ImportDocuments maps them.
        ''' </summary>
        Private Const MCP_CALLE_CLIENTE As String = "MCP_CALLE_CLIENTE"
        Private Const MCP_CALLE_EMPRESA As String = "MCP_CALLE_EMPRESA"
        Private Const MCP_CALLE_ENTREGA_CLIENTE As String = "MCP_CALLE_ENTREGA_CLIENTE"
        Private Const MCP_CIUDAD_CLIENTE As String = "MCP_CIUDAD_CLIENTE"
        Private Const MCP_CIUDAD_EMPRESA As String = "MCP_CIUDAD_EMPRESA"
        Private Const MCP_CIUDAD_ENTRGA_CLIENTE As String = "MCP_CIUDAD_ENTRGA_CLIENTE"
        Private Const MCP_COD_POSTAL_CLIENTE As String = "MCP_COD_POSTAL_CLIENTE"
        Private Const MCP_COD_POSTAL_EMPRESA As String = "MCP_COD_POSTAL_EMPRESA"
        Private Const MCP_COD_POSTAL_ENTREGA_CLIENTE As String = "MCP_COD_POSTAL_ENTREGA_CLIENTE"
        Private Const MCP_COLONIA_CLIENTE As String = "MCP_COLONIA_CLIENTE"
        Private Const MCP_COLONIA_EMPRESA As String = "MCP_COLONIA_EMPRESA"
        Private Const MCP_COLONIA_ENTREGA_CLIENTE As String = "MCP_COLONIA_ENTREGA_CLIENTE"
        ''' <summary>
        ''' Matched against only the first seven characters of the comprobante type value, so longer
        ''' values that start with it still count as a factura.
        ''' </summary>
        Private Const MCP_COMPROBANTE_FACTURA As String = "MCP_COMPROBANTE_FACTURA"
        Private Const MCP_COMPROBANTE_TYPE As String = "MCP_COMPROBANTE_TYPE"
        Private Const MCP_CONDICIONES_PAGO As String = "MCP_CONDICIONES_PAGO"
        ''' <summary>
        ''' Opens the IVA block. The '|'-separated rows that follow run until a row whose first
        ''' field equals MCP_DETALLE_IVA_END.
        ''' </summary>
        Private Const MCP_DETALLE_IVA As String = "MCP_DETALLE_IVA"
        Private Const MCP_DETALLE_IVA_END As String = "MCP_DETALLE_IVA_END"
        Private Const MCP_EMAIL_CLIENTE As String = "MCP_EMAIL_CLIENTE"
        Private Const MCP_ESTADO_CLIENTE As String = "MCP_ESTADO_CLIENTE"
        Private Const MCP_ESTADO_EMPRESA As String = "MCP_ESTADO_EMPRESA"
        Private Const MCP_ESTADO_ENTREGA_CLIENTE As String = "MCP_ESTADO_ENTREGA_CLIENTE"
        Private Const MCP_FISCAL_CBB As String = "MCP_FISCAL_CBB"
        ''' <summary>
        ''' When the folio number key is read, it is joined to whatever serie has already been
        ''' stored to form NumeroControl.
        ''' </summary>
        Private Const MCP_FOLIO_NUMBER As String = "MCP_FOLIO_NUMBER"
        Private Const MCP_FOLIO_SERIE As String = "MCP_FOLIO_SERIE"
        Private Const MCP_FORMA_PAGO As String = "MCP_FORMA_PAGO"
        Private Const MCP_IVA_RETENIDO As String = "MCP_IVA_RETENIDO"
        Private Const MCP_LOCALIDAD_CLIENTE As String = "MCP_LOCALIDAD_CLIENTE"
        Private Const MCP_LOCALIDAD_ENTREGA_CLIENTE As String = "MCP_LOCALIDAD_ENTREGA_CLIENTE"
        Private Const MCP_METODO_PAGO As String = "MCP_METODO_PAGO"
        ''' <summary>
        ''' The currency key. Its value is tested for equality with MCP_MONEDA_DOLARES and mapped to
        ''' one of the two CURRENCY_COIN values.
        ''' </summary>
        Private Const MCP_MONEDA As String = "MCP_MONEDA"
        Private Const MCP_MONEDA_DOLARES As String = "MCP_MONEDA_DOLARES"
        Private Const MCP_NOMBRE_CLIENTE As String = "MCP_NOMBRE_CLIENTE"
        Private Const MCP_NOMBRE_ENTREGA_CLIENTE As String = "MCP_NOMBRE_ENTREGA_CLIENTE"
        Private Const MCP_NUM_CTA_PAGO As String = "MCP_NUM_CTA_PAGO"
        Private Const MCP_NUM_EXTERIOR_CLIENTE As String = "MCP_NUM_EXTERIOR_CLIENTE"
        Private Const MCP_NUM_EXTERIOR_EMPRESA As String = "MCP_NUM_EXTERIOR_EMPRESA"
        Private Const MCP_NUM_EXTERIOR_ENTREGA_CLIENTE As String = "MCP_NUM_EXTERIOR_ENTREGA_CLIENTE"
        Private Const MCP_NUM_INTERIOR_CLIENTE As String = "MCP_NUM_INTERIOR_CLIENTE"
        Private Const MCP_NUM_INTERIOR_EMPRESA As String = "MCP_NUM_INTERIOR_EMPRESA"
        Private Const MCP_OBSERVACION10 As String = "MCP_OBSERVACION10"
        Private Const MCP_OBSERVACION5 As String = "MCP_OBSERVACION5"
        Private Const MCP_OBSERVACION6 As String = "MCP_OBSERVACION6"
        Private Const MCP_OBSERVACION7 As String = "MCP_OBSERVACION7"
        Private Const MCP_OBSERVACION8 As String = "MCP_OBSERVACION8"
        Private Const MCP_OBSERVACION9 As String = "MCP_OBSERVACION9"
        Private Const MCP_PAIS_CLIENTE As String = "MCP_PAIS_CLIENTE"
        Private Const MCP_PAIS_EMPRESA As String = "MCP_PAIS_EMPRESA"
        Private Const MCP_PAIS_ENTREGA_CLIENTE As String = "MCP_PAIS_ENTREGA_CLIENTE"
        ''' <summary>
        ''' Paridad and the total keys are converted with CDec, so their values must be numbers in
        ''' the current culture's format or the file fails.
        ''' </summary>
        Private Const MCP_PARIDAD As String = "MCP_PARIDAD"
        ''' <summary>
        ''' Opens the item block. Each following '|' row becomes one detail line until a row whose
        ''' first field equals MCP_PARTIDA_END.
        ''' </summary>
        Private Const MCP_PARTIDA As String = "MCP_PARTIDA"
        Private Const MCP_PARTIDA_END As String = "MCP_PARTIDA_END"
        Private Const MCP_REFERENCIA_CLIENTE As String = "MCP_REFERENCIA_CLIENTE"
        Private Const MCP_RFC_CLIENTE As String = "MCP_RFC_CLIENTE"
        Private Const MCP_RFC_EMISOR As String = "MCP_RFC_EMISOR"
        Private Const MCP_RFC_EMISOR_V1 As String = "MCP_RFC_EMISOR_V1"
        Private Const MCP_RFC_EMISOR_V2 As String = "MCP_RFC_EMISOR_V2"
        Private Const MCP_SERIE_NC As String = "MCP_SERIE_NC"
        ''' <summary>
        ''' When the NC serie value equals this text in full, the record is typed as a factura. Any
        ''' other value types it as a credit note.
        ''' </summary>
        Private Const MCP_SERIE_NC_OCT As String = "MCP_SERIE_NC_OCT"
        ''' <summary>
        ''' The branch key's value is a branch name. It is looked up in the SucursalDatabase of each
        ''' configuration whose RfcCompany matches the RfcEmisor read so far.
        ''' </summary>
        Private Const MCP_SUCURSAL As String = "MCP_SUCURSAL"
        Private Const MCP_TOTAL_IMPORTE As String = "MCP_TOTAL_IMPORTE"
        Private Const MCP_TOTAL_IVA As String = "MCP_TOTAL_IVA"
        Private Const MCP_TOTAL_PRESENTADO As String = "MCP_TOTAL_PRESENTADO"
        ''' <summary>
        ''' Imports every .txt file in the configured input folder as one operation record each,
        ''' then moves the file to a dated folder. Throws if the configuration or its input folder
        ''' is not set.
        ''' </summary>
        Public Sub ImportDocuments()
            ' Wraps the whole run, so the configuration errors thrown below and anything escaping
            ' the per-file handler all end up in the Catch at the bottom.
            Try
                ' gSystemConfig must be loaded before this method is called. Without it, no folder
                ' is read and an exception is raised.
                If Not gSystemConfig Is Nothing Then
                    ' A blank InputDirectory raises the path error below. The folder's existence
                    ' is not checked here, so a folder that does not exist surfaces as an
                    ' exception from GetFiles instead.
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' Declared outside the file loop, so it keeps the day folder computed for
                        ' the most recent file that finished parsing. That value is what the
                        ' per-file handler hands to the error helper.
                        Dim DestinationPath As String = String.Empty
                        ' GetFiles without a SearchOption lists only the top-level folder, not its
                        ' subfolders.
                        Dim lsFiles() As String = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*")

                        ' An empty folder skips the loop, so the run ends without error and
                        ' without moving anything.
                        If Not lsFiles Is Nothing Then
                            If lsFiles.Length > 0 Then
                                ' Because the loop variable is named File, the File class is
                                ' reached by its full name, System.IO.File, inside this loop.
                                For Each File As String In lsFiles
                                    Dim CurrentPath As String = File
                                    ' FileInfo supplies the extension for the filter, the full
                                    ' path to open and move, and the bare name used for the
                                    ' destination path and for error messages.
                                    Dim fInfo As New System.IO.FileInfo(CurrentPath)
                                    ' Starts as Nothing so the Catch can tell whether a reader was
                                    ' opened for this file before the error.
                                    Dim str As System.IO.StreamReader = Nothing

                                    ' Errors are caught per file so one bad file does not stop the
                                    ' rest of the batch.
                                    Try
                                        ' The extension compare ignores case, so ".TXT" also
                                        ' qualifies. Other files are skipped and left in the input
                                        ' folder.
                                        If String.Compare(fInfo.Extension, FILE_TXT_EXT, True) = 0 Then
                                            Dim rPath As String = fInfo.FullName

                                            If System.IO.File.Exists(rPath) Then
                                                ' The reader holds a handle on the file until it is
                                                ' closed. This StreamReader constructor also honours
                                                ' a byte-order mark, so a file marked as another
                                                ' Unicode encoding is read in that encoding rather
                                                ' than UTF-8.
                                                str = New System.IO.StreamReader(rPath, System.Text.Encoding.UTF8)

                                                If Not str Is Nothing Then
                                                    Dim line As String = String.Empty
                                                    ' A new record is created for each file, so no field
                                                    ' carries over from the previous file.
                                                    Dim objTemp As New EntityObjects.CLS_InterfaseGenericOperationInfo

                                                    ' The block handlers below call ReadLine on this
                                                    ' same reader. When they return, this loop resumes
                                                    ' at the line after the block's end marker.
                                                    Do While str.EndOfStream = False
                                                        ' ReadLine strips the line terminator, so stored
                                                        ' values never carry a trailing carriage return or
                                                        ' line feed.
                                                        line = str.ReadLine

                                                        If Not line Is Nothing Then
                                                            ' Splitting on '=' keeps only the text between the
                                                            ' first and second '='. Anything after a second '='
                                                            ' in a value is dropped.
                                                            Dim lsCadena() As String = line.Split("="c)
                                                            ' The key is the text before the first '='. A line
                                                            ' without '=' gives the whole line as its key and is
                                                            ' ignored unless that text equals one of the
                                                            ' constants.
                                                            Dim KeyName As String = GetStringValue(lsCadena, 0)

                                                            ' Keys not listed here are ignored. A repeated key
                                                            ' overwrites the earlier value. The three issuer RFC
                                                            ' keys all write RfcEmisor, and the comprobante type
                                                            ' and NC serie keys both write TipoComprobante, so
                                                            ' the last line read wins.
                                                            Select Case KeyName
                                                                Case MCP_COMPROBANTE_TYPE
                                                                    ' Only the first seven characters are compared, and
                                                                    ' any other value is treated as a credit note.
                                                                    Dim TipoComprobante As String = IIf(Mid(GetStringValue(lsCadena, 1), 1, 7) = MCP_COMPROBANTE_FACTURA, DOCUMENT_FACTURA_CODE, DOCUMENT_NC_CODE)

                                                                    objTemp.TipoComprobante.Descripcion = TipoComprobante
                                                                Case MCP_OBSERVACION10
                                                                    objTemp.Observaciones10 = GetStringValue(lsCadena, 1)
                                                                Case MCP_OBSERVACION9
                                                                    objTemp.Observaciones9 = GetStringValue(lsCadena, 1)
                                                                Case MCP_OBSERVACION8
                                                                    objTemp.Observaciones8 = GetStringValue(lsCadena, 1)
                                                                Case MCP_OBSERVACION7
                                                                    objTemp.Observaciones7 = GetStringValue(lsCadena, 1)
                                                                Case MCP_OBSERVACION6
                                                                    objTemp.Observaciones6 = GetStringValue(lsCadena, 1)
                                                                Case MCP_RFC_EMISOR
                                                                    objTemp.RfcEmisor = GetStringValue(lsCadena, 1)
                                                                Case MCP_RFC_EMISOR_V1
                                                                    objTemp.RfcEmisor = GetStringValue(lsCadena, 1)
                                                                Case MCP_FISCAL_CBB
                                                                    GetStringValue(lsCadena, 1)
                                                                Case MCP_FOLIO_NUMBER
                                                                    ' The folio is stored exactly as read. Trimming is
                                                                    ' applied only to the copy used for NumeroControl.
                                                                    objTemp.FolioNumber = GetStringValue(lsCadena, 1)
                                                                    ' NumeroControl is built from whatever FolioSerie
                                                                    ' holds when this line is read, so the serie key
                                                                    ' must come earlier in the file. Serie "A" and folio
                                                                    ' " 123 " give "A123".
                                                                    objTemp.NumeroControl = objTemp.FolioSerie.Trim + objTemp.FolioNumber.Trim
                                                                Case MCP_FOLIO_SERIE
                                                                    ' A blank serie falls back to
                                                                    ' FACTURAK_SERIE_CODE_BAZ; any other value is stored
                                                                    ' trimmed.
                                                                    If GetStringValue(lsCadena, 1).Trim = String.Empty Then
                                                                        objTemp.FolioSerie = FACTURAK_SERIE_CODE_BAZ
                                                                    Else
                                                                        objTemp.FolioSerie = GetStringValue(lsCadena, 1).Trim
                                                                    End If
                                                                Case MCP_OBSERVACION5
                                                                    objTemp.Observaciones5 = GetStringValue(lsCadena, 1)
                                                                Case MCP_FORMA_PAGO
                                                                    ' The payment form, conditions, method and account
                                                                    ' number are stored as read, with no mapping or
                                                                    ' validation.
                                                                    objTemp.FormaPago = GetStringValue(lsCadena, 1)
                                                                Case MCP_CONDICIONES_PAGO
                                                                    objTemp.CondicionesPago = GetStringValue(lsCadena, 1)
                                                                Case MCP_SERIE_NC
                                                                    ' Unlike the comprobante type key, this compares the
                                                                    ' whole value. For example, a value that only starts
                                                                    ' with MCP_SERIE_NC_OCT still yields the credit-note
                                                                    ' code.
                                                                    Dim TipoComprobante As String = IIf(GetStringValue(lsCadena, 1) = MCP_SERIE_NC_OCT, DOCUMENT_FACTURA_CODE, DOCUMENT_NC_CODE)

                                                                    objTemp.TipoComprobante.Descripcion = TipoComprobante
                                                                Case MCP_METODO_PAGO
                                                                    objTemp.MetodoPago = GetStringValue(lsCadena, 1)
                                                                Case MCP_NUM_CTA_PAGO
                                                                    objTemp.NumCtaPago = GetStringValue(lsCadena, 1)
                                                                Case MCP_PARIDAD
                                                                    ' CDec uses the current culture and throws on text
                                                                    ' that is not a number. The per-file handler then
                                                                    ' reports the file and moves it aside. The same
                                                                    ' holds for the other CDec keys.
                                                                    objTemp.Paridad = CDec(GetStringValue(lsCadena, 1))
                                                                Case MCP_MONEDA
                                                                    ' Only an exact match with the dollar marker selects
                                                                    ' dollars. Every other value of this key selects the
                                                                    ' national currency.
                                                                    objTemp.Moneda = IIf(GetStringValue(lsCadena, 1) = MCP_MONEDA_DOLARES, CURRENCY_COIN_DOLARES, CURRENCY_COIN_NACIONALES)
                                                                Case MCP_SUCURSAL
                                                                    ' The configuration list is fetched again each time
                                                                    ' a branch line is read. Every configuration in it
                                                                    ' is scanned, not just the first one that matches.
                                                                    Dim lsConfig As List(Of CLS_ConfiguracionInfo) = CLS_ConfiguracionBAL.GetProjectConfigurationList
                                                                    Dim pCfg As CLS_ConfiguracionInfo

                                                                    ' The branch lookup matches on RfcEmisor, so an
                                                                    ' issuer RFC key must appear before the branch key.
                                                                    ' Otherwise no configuration matches and Sucursal.Id
                                                                    ' stays unchanged.
                                                                    For Each pCfg In lsConfig
                                                                        ' Only the configured RFC is trimmed. RfcEmisor is
                                                                        ' compared exactly as read from the file, so spaces
                                                                        ' around it in the file prevent a match.
                                                                        If objTemp.RfcEmisor = pCfg.RfcCompany.Trim Then
                                                                            ' SucursalDatabase holds "id,name" pairs separated
                                                                            ' by '|'. With "10,Centro|20,Norte" and a file value
                                                                            ' of "norte", Id becomes "20". Names compare without
                                                                            ' regard to case, and when several match, the last
                                                                            ' one wins. An entry with no comma makes sucursal(1)
                                                                            ' throw and fails the file.
                                                                            Dim lsSucursales() As String = pCfg.SucursalDatabase.Split("|"c)
                                                                            Dim y As Integer = 0

                                                                            For y = 0 To lsSucursales.Count - 1
                                                                                Dim sucursal() As String = lsSucursales(y).Split(","c)

                                                                                ' Both sides are upper-cased with UCase, but neither
                                                                                ' is trimmed, so a file value of "norte " does not
                                                                                ' match a configured name "Norte".
                                                                                If UCase(sucursal(1)) = UCase(GetStringValue(lsCadena, 1)) Then
                                                                                    ' The Id is the text before the comma exactly as it
                                                                                    ' appears in the configuration. With "10, Centro"
                                                                                    ' the stored name is " Centro" with a leading space,
                                                                                    ' which matches only a file value that has the same
                                                                                    ' space.
                                                                                    objTemp.Sucursal.Id = sucursal(0)
                                                                                End If
                                                                            Next
                                                                        End If
                                                                    Next
                                                                Case MCP_EMAIL_CLIENTE
                                                                    objTemp.Receptor.Email = GetStringValue(lsCadena, 1)
                                                                Case MCP_RFC_EMISOR_V2
                                                                    objTemp.RfcEmisor = GetStringValue(lsCadena, 1)
                                                                ' The company address keys write into the same
                                                                ' Sucursal object whose Id the branch key sets, so
                                                                ' the issuer address and the branch id end up on one
                                                                ' object.
                                                                Case MCP_CALLE_EMPRESA
                                                                    objTemp.Sucursal.Calle = GetStringValue(lsCadena, 1)
                                                                Case MCP_NUM_EXTERIOR_EMPRESA
                                                                    objTemp.Sucursal.NoExterior = GetStringValue(lsCadena, 1)
                                                                Case MCP_NUM_INTERIOR_EMPRESA
                                                                    objTemp.Sucursal.NoInterior = GetStringValue(lsCadena, 1)
                                                                Case MCP_COLONIA_EMPRESA
                                                                    objTemp.Sucursal.Colonia = GetStringValue(lsCadena, 1)
                                                                Case MCP_CIUDAD_EMPRESA
                                                                    objTemp.Sucursal.Municipio = GetStringValue(lsCadena, 1)
                                                                Case MCP_ESTADO_EMPRESA
                                                                    objTemp.Sucursal.Estado = GetStringValue(lsCadena, 1)
                                                                Case MCP_PAIS_EMPRESA
                                                                    objTemp.Sucursal.Pais = GetStringValue(lsCadena, 1)
                                                                Case MCP_COD_POSTAL_EMPRESA
                                                                    objTemp.Sucursal.CodigoPostal = GetStringValue(lsCadena, 1)
                                                                Case MCP_RFC_CLIENTE
                                                                    objTemp.Receptor.Rfc = GetStringValue(lsCadena, 1)
                                                                ' The same value fills both the commercial and the
                                                                ' legal name.
                                                                Case MCP_NOMBRE_CLIENTE
                                                                    objTemp.Receptor.NombreComercial = GetStringValue(lsCadena, 1)
                                                                    objTemp.Receptor.RazonSocial = GetStringValue(lsCadena, 1)
                                                                Case MCP_CALLE_CLIENTE
                                                                    ' The client's address goes into
                                                                    ' Receptor.DomicilioFical, with one key for each
                                                                    ' field.
                                                                    objTemp.Receptor.DomicilioFical.Calle = GetStringValue(lsCadena, 1)
                                                                Case MCP_NUM_EXTERIOR_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.noExterior = GetStringValue(lsCadena, 1)
                                                                Case MCP_NUM_INTERIOR_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.noInterior = GetStringValue(lsCadena, 1)
                                                                Case MCP_COLONIA_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.Colonia = GetStringValue(lsCadena, 1)
                                                                Case MCP_LOCALIDAD_CLIENTE
                                                                    ' Localidad and Referencia are set only for the
                                                                    ' client address; the company address has no keys
                                                                    ' for them.
                                                                    objTemp.Receptor.DomicilioFical.Localidad = GetStringValue(lsCadena, 1)
                                                                Case MCP_REFERENCIA_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.Referencia = GetStringValue(lsCadena, 1)
                                                                Case MCP_CIUDAD_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.Municipio = GetStringValue(lsCadena, 1)
                                                                Case MCP_ESTADO_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.Estado = GetStringValue(lsCadena, 1)
                                                                Case MCP_PAIS_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.Pais = GetStringValue(lsCadena, 1)
                                                                Case MCP_COD_POSTAL_CLIENTE
                                                                    objTemp.Receptor.DomicilioFical.CodigoPostal = GetStringValue(lsCadena, 1)
                                                                ' Only NombreComercial is set for the delivery
                                                                ' party, unlike the client name, which also fills
                                                                ' RazonSocial. The delivery address also has no
                                                                ' interior-number or reference key.
                                                                Case MCP_NOMBRE_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.NombreComercial = GetStringValue(lsCadena, 1)
                                                                Case MCP_CALLE_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.Calle = GetStringValue(lsCadena, 1)
                                                                Case MCP_NUM_EXTERIOR_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.noExterior = GetStringValue(lsCadena, 1)
                                                                Case MCP_COLONIA_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.Colonia = GetStringValue(lsCadena, 1)
                                                                Case MCP_LOCALIDAD_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.Localidad = GetStringValue(lsCadena, 1)
                                                                Case MCP_CIUDAD_ENTRGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.Municipio = GetStringValue(lsCadena, 1)
                                                                Case MCP_ESTADO_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.Estado = GetStringValue(lsCadena, 1)
                                                                Case MCP_PAIS_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.Pais = GetStringValue(lsCadena, 1)
                                                                Case MCP_COD_POSTAL_ENTREGA_CLIENTE
                                                                    objTemp.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(lsCadena, 1)
                                                                Case MCP_TOTAL_IVA
                                                                    ' TotalIva, IvaRetenido and the presented total are
                                                                    ' taken from the file as given. They are not checked
                                                                    ' against the item amounts or the IVA rate.
                                                                    objTemp.TotalIva = CDec(GetStringValue(lsCadena, 1))
                                                                Case MCP_IVA_RETENIDO
                                                                    objTemp.IvaRetenido = CDec(GetStringValue(lsCadena, 1))
                                                                Case MCP_TOTAL_PRESENTADO
                                                                    ' The presented total is kept in ExtraNumerico1.
                                                                    objTemp.ExtraNumerico1 = CDec(GetStringValue(lsCadena, 1))
                                                                Case MCP_TOTAL_IMPORTE
                                                                    ' TotalImporte comes straight from the file, while
                                                                    ' Subtotal is computed from the item rows. The two
                                                                    ' therefore agree only if the file's own figures do.
                                                                    objTemp.TotalImporte = CDec(GetStringValue(lsCadena, 1))
                                                                Case MCP_DETALLE_IVA
                                                                    Dim KeySubName As String
                                                                    ' Lines after the IVA key are read straight from the
                                                                    ' reader until one whose first '|' field is the end
                                                                    ' marker. Each row overwrites TasaIva, so only the
                                                                    ' last rate is kept. Without an end marker, ReadLine
                                                                    ' returns Nothing at end of file and Split throws,
                                                                    ' failing the whole file.
                                                                    Dim lsSubCadena() As String = str.ReadLine.Split("|"c)

                                                                    ' Do ... Loop While runs the body before testing, so
                                                                    ' the row read just above is always examined. A
                                                                    ' block whose first row is already the end marker
                                                                    ' leaves TasaIva unchanged.
                                                                    Do
                                                                        ' Field 0 of each row serves only as the end-marker
                                                                        ' test, so ordinary rows may carry any text there.
                                                                        KeySubName = GetStringValue(lsSubCadena, 0)

                                                                        If KeySubName <> MCP_DETALLE_IVA_END Then
                                                                            ' The rate is taken from field 1 of the row. A value
                                                                            ' that is not a number makes CDec throw and fails
                                                                            ' the whole file.
                                                                            objTemp.TasaIva = CDec(GetStringValue(lsSubCadena, 1))
                                                                            ' Reads the next row before the loop test. When that
                                                                            ' row is the end marker, the next pass sets
                                                                            ' KeySubName to it and the loop exits without
                                                                            ' touching TasaIva.
                                                                            lsSubCadena = str.ReadLine.Split("|"c)
                                                                        End If
                                                                    Loop While KeySubName <> MCP_DETALLE_IVA_END
                                                                Case MCP_PARTIDA
                                                                    Dim lsSubCadena() As String
                                                                    Dim KeySubName As String
                                                                    ' Running sum of this block's line amounts. It
                                                                    ' starts at zero each time an item key is met.
                                                                    Dim Importe As Double = 0

                                                                    ' Same end-marker rule as the IVA block: if the
                                                                    ' marker is missing, ReadLine returns Nothing and
                                                                    ' the Split call throws.
                                                                    lsSubCadena = str.ReadLine.Split("|"c)

                                                                    ' As in the IVA loop, each row is tested before use.
                                                                    ' An end marker directly after the item key adds no
                                                                    ' lines and sets Subtotal to zero.
                                                                    Do
                                                                        KeySubName = GetStringValue(lsSubCadena, 0)

                                                                        If KeySubName <> MCP_PARTIDA_END Then
                                                                            ' One detail object is created per row, and rows are
                                                                            ' added to Detalle in file order.
                                                                            Dim detalle As New CLS_OperacionDetalleInfo

                                                                            ' Row layout after the key field: 1 description, 2
                                                                            ' quantity, 3 units, 4 note, 5 unit price. Field 0
                                                                            ' is only checked against the end marker, so any
                                                                            ' other value there counts as a row.
                                                                            detalle.Descripcion = GetStringValue(lsSubCadena, 1)
                                                                            detalle.Cantidad = GetDecimalValue(lsSubCadena, 2)
                                                                            detalle.Unidades = GetStringValue(lsSubCadena, 3)
                                                                            detalle.ValorUnitario = GetDecimalValue(lsSubCadena, 5)
                                                                            ' The amount is quantity times unit price, e.g. 3 ×
                                                                            ' 12.50 = 37.50.
                                                                            detalle.Importe = detalle.Cantidad * detalle.ValorUnitario
                                                                            ' Field 4 of the row, the note, is stored in the
                                                                            ' detail's Observaciones10.
                                                                            detalle.Observaciones10 = GetStringValue(lsSubCadena, 4)

                                                                            ' For example, rows with 2 × 10.00 and 3 × 12.50 add
                                                                            ' 20.00 and then 37.50, leaving 57.50, which becomes
                                                                            ' Subtotal after the end marker.
                                                                            Importe += detalle.Importe
                                                                            objTemp.Detalle.Add(detalle)
                                                                            ' Fetches the next row from the shared reader. The
                                                                            ' end-marker row is consumed here too, so the outer
                                                                            ' loop continues with the line after it.
                                                                            lsSubCadena = str.ReadLine.Split("|"c)
                                                                        End If
                                                                    Loop While KeySubName <> MCP_PARTIDA_END

                                                                    ' Subtotal is the sum of the computed line amounts,
                                                                    ' not a total read from the file. A second item
                                                                    ' block replaces it with that block's sum only,
                                                                    ' while Detalle keeps the lines of both blocks.
                                                                    objTemp.Subtotal = Importe
                                                            End Select
                                                        End If
                                                    Loop

                                                    ' Insert runs only after the whole file is parsed,
                                                    ' so a parse error anywhere means nothing is saved
                                                    ' for this file.
                                                    Insert(objTemp)
                                                    ' Replaces the reference after Insert, so nothing
                                                    ' later in this iteration writes to the record that
                                                    ' was just inserted.
                                                    objTemp = New EntityObjects.CLS_InterfaseGenericOperationInfo

                                                    ' The reader must be closed before the move, because
                                                    ' an open handle keeps the file locked and File.Move
                                                    ' would throw.
                                                    str.Close()
                                                    str.Dispose()
                                                    ' One folder per day, named with the local date as
                                                    ' yyyy_MM_dd, an underscore, then
                                                    ' DIRECTORY_PROCESS_PREFIX.
                                                    DestinationPath = String.Format("{0}\{1}_{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy_MM_dd"), DIRECTORY_PROCESS_PREFIX)
                                                    ' The folder is created on first use each day.
                                                    ' CreateDirectory also creates any missing parent
                                                    ' folders.
                                                    If Not System.IO.Directory.Exists(DestinationPath) Then
                                                        System.IO.Directory.CreateDirectory(DestinationPath)
                                                    End If

                                                    ' The moved file keeps its original name inside the
                                                    ' day's folder.
                                                    Dim rDestinationPath As String = Path.Combine(DestinationPath, fInfo.Name)

                                                    ' File.Move on .NET Framework throws if the target
                                                    ' exists, so an earlier file with the same name in
                                                    ' the day's folder is deleted and replaced.
                                                    If System.IO.File.Exists(rDestinationPath) Then
                                                        ' Only the earlier copy in today's folder is
                                                        ' removed. Copies in other days' folders are left as
                                                        ' they are.
                                                        System.IO.File.Delete(rDestinationPath)
                                                    End If

                                                    ' Moves the file from its full source path, taking
                                                    ' it out of the input folder so the next run does
                                                    ' not import it again.
                                                    System.IO.File.Move(rPath, rDestinationPath)
                                                End If
                                            Else
                                                ' The file can disappear between the directory
                                                ' listing and this check, e.g. when another process
                                                ' moves it.
                                                Throw New Exception("El archivo de configuración ya no existe en su ruta original.")
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' The reader is released first so the file can be moved to
                                        ' the error folder.
                                        If Not str Is Nothing Then
                                            ' Closing a StreamReader that was already closed in
                                            ' the Try does no harm, so this also covers failures
                                            ' raised after the reader was closed, such as during
                                            ' the move.
                                            str.Close()
                                            str.Dispose()
                                        End If

                                        ' The message names the failing file and carries the
                                        ' original exception text, so it can be matched to the
                                        ' file afterwards.
                                        Dim sMessage As String = "Error al importar el archivo " + fInfo.Name + ": " + ex.Message

                                        ex = New CoreException(ex.Message, sMessage)
                                        ' Hands the file name and the current DestinationPath to
                                        ' CoreException's helper for moving a failed import.
                                        CoreException.CoreException_MoverArchivosImportacion_AError(fInfo.Name, DestinationPath)
                                        ' The error-mail helper is called once for each failed
                                        ' file, with the file name in its subject text.
                                        CoreException.CoreException_EnviarCorreoError("Error al importar el archivo " + fInfo.Name, String.Empty)

                                        ' Records the message through SetNewMensaje; the loop then
                                        ' moves on to the next file.
                                        SetNewMensaje(sMessage)
                                    End Try
                                Next
                            End If
                        End If
                    Else
                        ' Thrown inside the outer Try, so the Catch below rethrows it with the
                        ' sales-import prefix added in front.
                        Throw New Exception("La ruta de origen de archivos no ha sido definida, verifique su configuración y vuelva a intentar.")
                    End If
                Else
                    ' Follows the same path as the missing-folder error: it is caught below and
                    ' rethrown with the prefix.
                    Throw New Exception("No se ha cargado la configuración del proyecto. Favor de verificar que existe su archivo de configuración.")
                End If
            Catch ex As Exception
                ' Besides the two configuration errors, this also catches anything thrown inside
                ' the per-file handler, which ends the batch for the remaining files.
                Dim sMessage As String = String.Format("Error al importar archivos de ventas. {0}", ex.Message)

                ' The combined message is written to the console and then raised to the caller as
                ' a plain Exception with the same text.
                Console.WriteLine(sMessage)
                ' Callers therefore see a failed run only for configuration errors or errors that
                ' escape the per-file handler. A failure inside a single file is reported but not
                ' rethrown.
                Throw New Exception(sMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Reads everything left in the reader and splits it on '|', line breaks included. Returns
        ''' Nothing when no reader is given.
        ''' </summary>
        Private Function LeerClientes(ByVal str As StreamReader) As String()
            ' Stays Nothing when no reader is passed, and that is what the caller receives, so
            ' callers must handle Nothing as well as an array.
            Dim lsCadena() As String = Nothing

            If Not str Is Nothing Then
                ' ReadToEnd consumes the rest of the stream from the reader's current position.
                ' Lines already read by the caller are not included, and the reader is left at its
                ' end.
                Dim Cadena As String = str.ReadToEnd()

                If Not Cadena Is Nothing Then
                    ' Line breaks are not separators, so the fields on either side of a break are
                    ' joined. "a|b", a line break, then "c|d" gives "a", then "b" followed by the
                    ' line break and "c", then "d".
                    lsCadena = Cadena.Split("|"c)
                End If
            End If

            Return lsCadena
        End Function
    End Class
End Namespace
