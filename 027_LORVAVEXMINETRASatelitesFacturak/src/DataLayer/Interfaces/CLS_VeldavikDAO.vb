' Reads pipe-delimited interface files from the configured input directory and turns them into
' records: each .txt file becomes one invoice-operation object with its line items, and each .pag
' file becomes a list of payments with their related documents. Every line is split on "|" and
' dispatched on the tag in field 0, with all field reads going through GetStringValue and
' GetDecimalValue, which throw on a missing field so the whole file fails. A parsed file is moved
' into a dated archive folder under the input directory before Insert or InsertPago receives the
' data. On failure the file is moved to an error folder, an error mail is requested through
' CoreException and SetNewMensaje records the message. IsInsideFolder keeps folio-based folder
' names under Documentos, and GetRfcCompania supplies the issuer RFC outside multi-company mode.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Holds no fields of its own. All parsing state lives in locals of ImportDocuments, and a few
    ''' of those are declared at method scope so a per-file catch can still see the folder, folio
    ''' and path of the file that failed.
    ''' </summary>
    Public Class CLS_VeldavikDAO

        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Imports every .txt invoice file, then .pag payment files, from the configured input
        ''' folder. Nothing runs without a configuration or input directory. Each file fails on its
        ''' own without stopping the others. Errors outside the per-file handlers, such as an
        ''' unreadable directory, end the run and are reported through SetNewMensaje.
        ''' </summary>
        Public Sub ImportDocuments()
            ' Kept outside the file loops, so its value carries over from one file to the next and
            ' into the catch blocks. The payment catch passes it on as is, so there it may still
            ' hold a folder set by an earlier file or by the .txt phase.
            Dim ImporFolder As String
            ' Set from each F record and cleared only once, before the .txt loop. A file with no F
            ' line therefore reuses the folio of the previous file when its archive and error
            ' folders are named.
            Dim FolioSerie As Object
            ' Recorded per .txt file so the catch can get the file name back even if the failure
            ' happened before the local Path variable was used.
            Dim FilePath As Object
            Try

                ' With no global configuration the method returns without reading any file and
                ' without posting a message.
                If gSystemConfig IsNot Nothing Then
                    ' The interface configuration is loaded once per run. Its InterfaseType
                    ' decides, for both invoices and payments, whether the issuer RFC comes from
                    ' the file or from GetRfcCompania.
                    Dim config As New CLS_ConfiguracionBAL
                    Dim configInfo As New CLS_ConfiguracionInfo
                    configInfo = config.LoadConfiguracionInterfase

                    ' An empty or missing input directory also ends the run silently. A directory
                    ' that does not exist makes GetFiles throw, which the outer catch reports.
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ImporFolder = String.Empty
                        FolioSerie = String.Empty
                        FilePath = String.Empty
                        ' A three-letter search pattern such as "*.txt" also matches longer
                        ' extensions like ".txtx" on Windows. That is why the extension is checked
                        ' again inside the loop.
                        Dim FileList As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                        If FileList IsNot Nothing Then
                            If FileList.Length > 0 Then
                                ' Each file runs inside its own Try, so a bad file is moved to the
                                ' error folder and the loop goes on with the next one.
                                For Each currentFile As String In FileList
                                    Dim fileInfo As New FileInfo(currentFile)
                                    ' Declared before the Try so the catch can close a reader left
                                    ' open by a failure in the middle of a read.
                                    Dim myReader As System.IO.StreamReader = Nothing
                                    Try
                                        ' Case-insensitive, so "A.TXT" is accepted while "A.txtx"
                                        ' from the wider pattern is skipped without any message.
                                        If [String].Compare(fileInfo.Extension, ".txt", True) = 0 Then

                                            Dim Path As String = fileInfo.FullName
                                            Dim NewOper As New CLS_OperacionDetalleInfo
                                            FilePath = Path

                                            ' A file deleted between the directory listing and
                                            ' this point is skipped with no error.
                                            If File.Exists(Path) Then

                                                ' Read with the platform's default encoding rather
                                                ' than UTF-8, so accented text must be written in
                                                ' that code page.
                                                myReader = New StreamReader(Path, System.Text.Encoding.Default)
                                                If myReader IsNot Nothing Then
                                                    ' Acts as a separator flag. Only the first appended
                                                    ' value gets no leading separator. It is reset and
                                                    ' reused later for the REF amount list.
                                                    Dim CFDISrelacionados As Decimal = 1
                                                    ' One object per file: the whole file describes a
                                                    ' single document, and a repeated F line overwrites
                                                    ' the header fields instead of starting a new
                                                    ' document.
                                                    Dim info As New CLS_InterfaseGenericOperationInfo

                                                    ' Records are processed in file order, and later
                                                    ' records can overwrite fields set by earlier ones.
                                                    ' For example, RFT replaces the issuer RFC from F,
                                                    ' and E replaces the receiver RFC from F.
                                                    While Not myReader.EndOfStream

                                                        ' A blank line splits into a single empty field. Its
                                                        ' tag then matches no Case, so it is ignored.
                                                        Dim dataArray As String() = myReader.ReadLine().Split(New Char() {"|"c})

                                                        With info
                                                            ' The tag is trimmed by GetStringValue, so " F"
                                                            ' matches "F". Unknown tags are ignored.
                                                            Select Case GetStringValue(dataArray, 0)
                                                                ' An F line needs at least 23 fields (indexes 0 to
                                                                ' 22), because reading index 22 throws on a shorter
                                                                ' line. Fields 14 and 20 are not read. The branch is
                                                                ' fixed to 1. In MultiEmpresa mode the issuer RFC
                                                                ' comes from field 1; otherwise GetRfcCompania
                                                                ' supplies it, and field 1 is never read because
                                                                ' If() evaluates only the chosen branch.
                                                                Case "F"

                                                                    .Sucursal.Id = 1

                                                                    'Datos del Document0
                                                                    .RfcEmisor = If(configInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(dataArray, 1), GetRfcCompania)
                                                                    .FolioSerie = GetStringValue(dataArray, 2)
                                                                    ' A copy is kept outside info so it can still name
                                                                    ' the archive and error folders after the loop or in
                                                                    ' the catch.
                                                                    FolioSerie = GetStringValue(dataArray, 2)
                                                                    .Receptor.Rfc = GetStringValue(dataArray, 3)
                                                                    .Version = GetStringValue(dataArray, 4)
                                                                    .FormaPago = GetStringValue(dataArray, 5)
                                                                    .CondicionesPago = GetStringValue(dataArray, 6)
                                                                    .Subtotal = GetDecimalValue(dataArray, 7)
                                                                    .ExtraNumerico1 = GetDecimalValue(dataArray, 8)
                                                                    .DescuentoImporte = GetDecimalValue(dataArray, 9)
                                                                    .TotalImporte = GetDecimalValue(dataArray, 10)
                                                                    .MetodoPago = GetStringValue(dataArray, 11)
                                                                    .NumeroOrden = GetStringValue(dataArray, 12)
                                                                    .NumeroRemision = GetStringValue(dataArray, 13)
                                                                    .Receptor.ClaveCliente = GetStringValue(dataArray, 15)
                                                                    .Moneda = GetStringValue(dataArray, 16)
                                                                    ' An empty field gives 0. Any other text goes
                                                                    ' through CType to Decimal, so a non-numeric
                                                                    ' exchange rate throws and fails the whole file.
                                                                    ' With 0 here, every REF amount computed later is
                                                                    ' also 0.
                                                                    .Paridad = CType(IIf(GetStringValue(dataArray, 17) = String.Empty, 0, GetStringValue(dataArray, 17)), Decimal)
                                                                    .Observaciones1 = GetStringValue(dataArray, 18)
                                                                    .NumeroControl = GetStringValue(dataArray, 19)
                                                                    ' Only the exact text "Egreso" maps to credit notes.
                                                                    ' Any other value, including an empty one or
                                                                    ' "egreso", becomes "Prefacturas".
                                                                    .TipoComprobante.Descripcion = If(GetStringValue(dataArray, 21) = "Egreso", "Notas de Credito", "Prefacturas")
                                                                    .Confirmacion = GetDecimalValue(dataArray, 22)
                                                                    .FacturakFileNameTXT = fileInfo.Name
                                                                    ' The folio number is the control number from field
                                                                    ' 19, not the folio-series text from field 2.
                                                                    .FolioNumber = .NumeroControl
                                                                Case "RF"
                                                                    .TipoRelacionCFDIRelacionado = GetStringValue(dataArray, 1)
                                                                Case "RFU"
                                                                    ' UUIDs are joined with commas in file order. For
                                                                    ' example, RFU lines with U1 then U2 give "U1,U2".
                                                                    ' VB string concatenation treats the initial Nothing
                                                                    ' as empty.
                                                                    .UUIDCFDIRelacionado += String.Format("{0}{1}", If(CFDISrelacionados > 1, ",", String.Empty), GetStringValue(dataArray, 1))
                                                                    CFDISrelacionados += 1
                                                                Case "RFT"
                                                                    ' Overrides the issuer RFC only if the RFT line
                                                                    ' comes after the F line; an RFT line before F is
                                                                    ' overwritten by F.
                                                                    .RfcEmisor = GetStringValue(dataArray, 1)
                                                                ' An E line needs 17 fields. Field 4 is not read,
                                                                ' and the receiver RFC set here replaces the one
                                                                ' from the F line.
                                                                Case "E"

                                                                    .Receptor.Rfc = GetStringValue(dataArray, 1)
                                                                    .Receptor.RazonSocial = GetStringValue(dataArray, 2)
                                                                    .Receptor.ResidenciaFiscal = GetStringValue(dataArray, 3)

                                                                    .UsoCFDI = GetStringValue(dataArray, 5)

                                                                    .Receptor.DomicilioFical.Calle = GetStringValue(dataArray, 6)
                                                                    .Receptor.DomicilioFical.noExterior = GetStringValue(dataArray, 7)
                                                                    .Receptor.DomicilioFical.noInterior = GetStringValue(dataArray, 8)
                                                                    .Receptor.DomicilioFical.Colonia = GetStringValue(dataArray, 9)
                                                                    .Receptor.DomicilioFical.Localidad = GetStringValue(dataArray, 10)
                                                                    .Receptor.DomicilioFical.Referencia = GetStringValue(dataArray, 11)
                                                                    .Receptor.DomicilioFical.Municipio = GetStringValue(dataArray, 12)
                                                                    .Receptor.DomicilioFical.Estado = GetStringValue(dataArray, 13)
                                                                    .Receptor.DomicilioFical.Pais = GetStringValue(dataArray, 14)
                                                                    .Receptor.DomicilioFical.CodigoPostal = GetStringValue(dataArray, 15)

                                                                    .Receptor.Email = GetStringValue(dataArray, 16)

                                                                ' A C line needs 12 fields. Convert.ToInt32 rounds a
                                                                ' fractional Id to the nearest even integer (2.5
                                                                ' becomes 2) and throws if the value is out of Int32
                                                                ' range.
                                                                Case "C"

                                                                    'Datos de los Productos
                                                                    NewOper.Id = Convert.ToInt32(GetDecimalValue(dataArray, 1))
                                                                    NewOper.ClaveProdServ = GetStringValue(dataArray, 2)
                                                                    NewOper.Identificacion = GetStringValue(dataArray, 3)
                                                                    NewOper.Cantidad = GetStringValue(dataArray, 4)
                                                                    NewOper.ClaveUnidad = GetStringValue(dataArray, 5)
                                                                    With NewOper
                                                                        ' A numeric unit text is replaced by "Pza.". For
                                                                        ' example, "12" becomes "Pza." and "Caja" stays
                                                                        ' "Caja"; an empty field stays empty because
                                                                        ' IsNumeric("") is False.
                                                                        .Unidades = If(IsNumeric(GetStringValue(dataArray, 6)), "Pza.", GetStringValue(dataArray, 6))
                                                                        .Descripcion = GetStringValue(dataArray, 7)
                                                                        .ValorUnitario = GetDecimalValue(dataArray, 8)
                                                                        .Importe = GetDecimalValue(dataArray, 9)
                                                                        .DescuentoImporte = GetDecimalValue(dataArray, 10)
                                                                        .Pedimento = GetStringValue(dataArray, 11)
                                                                    End With

                                                                Case "I"

                                                                    'Datos de Impuestos
                                                                    NewOper.TipoIVATrasladado = GetStringValue(dataArray, 3)
                                                                    With NewOper
                                                                        ' A rate below 1 is taken as a fraction and scaled:
                                                                        ' 0.16 becomes 16, 16 stays 16, and 1 stays 1
                                                                        ' because it is not below 1.
                                                                        .IvaPorciento = If(GetDecimalValue(dataArray, 5) < 1, GetDecimalValue(dataArray, 5) * 100, GetDecimalValue(dataArray, 5))
                                                                        .IvaImporte = GetDecimalValue(dataArray, 6)
                                                                    End With

                                                                    info.Detalle.Add(NewOper)
                                                                    ' A fresh object is needed so that the next C line
                                                                    ' does not change the item already in the list.
                                                                    NewOper = New CLS_OperacionDetalleInfo

                                                                ' Local retained and transferred tax totals for the
                                                                ' document, both read with GetDecimalValue, so an
                                                                ' empty field gives 0.
                                                                Case "T"
                                                                    .ImpLocRetenidoImporte = GetDecimalValue(dataArray, 1)
                                                                    .ImpLocTrasladoImporte = GetDecimalValue(dataArray, 2)
                                                                Case "IVA"
                                                                    .TasaIva = GetDecimalValue(dataArray, 3)
                                                                    .TotalIva = GetDecimalValue(dataArray, 4)
                                                                ' An OB line needs 12 fields, since the last one
                                                                ' read is index 11.
                                                                Case "OB"
                                                                    .Observaciones11 = GetStringValue(dataArray, 1)
                                                                    .Observaciones12 = GetStringValue(dataArray, 2)
                                                                    .Observaciones16 = GetStringValue(dataArray, 3)
                                                                    .Observaciones17 = GetStringValue(dataArray, 4)
                                                                    .Observaciones18 = GetStringValue(dataArray, 5)
                                                                    .Observaciones19 = GetStringValue(dataArray, 6)
                                                                    .Observaciones20 = GetStringValue(dataArray, 7)
                                                                    .Observaciones21 = GetStringValue(dataArray, 8)
                                                                    .Observaciones22 = GetStringValue(dataArray, 9)
                                                                    .Observaciones23 = GetStringValue(dataArray, 10)
                                                                    .Observaciones24 = GetStringValue(dataArray, 11)
                                                                Case "OBC"
                                                                    .Observaciones13 = GetStringValue(dataArray, 1)
                                                                    .Observaciones14 = GetStringValue(dataArray, 2)
                                                                ' An RE line needs 14 fields. Fields 2 to 4 are
                                                                ' skipped, and field 1 goes to Observaciones15 while
                                                                ' fields 5 to 13 fill Observaciones2 to 10.
                                                                Case "RE"
                                                                    .Observaciones15 = GetStringValue(dataArray, 1)
                                                                    .Observaciones2 = GetStringValue(dataArray, 5)
                                                                    .Observaciones3 = GetStringValue(dataArray, 6)
                                                                    .Observaciones4 = GetStringValue(dataArray, 7)
                                                                    .Observaciones5 = GetStringValue(dataArray, 8)
                                                                    .Observaciones6 = GetStringValue(dataArray, 9)
                                                                    .Observaciones7 = GetStringValue(dataArray, 10)
                                                                    .Observaciones8 = GetStringValue(dataArray, 11)
                                                                    .Observaciones9 = GetStringValue(dataArray, 12)
                                                                    .Observaciones10 = GetStringValue(dataArray, 13)
                                                                Case "PF"
                                                                    ' True only for the exact trimmed text "SI". "si" or
                                                                    ' "Si" gives False.
                                                                    .esEditable = GetStringValue(dataArray, 1) = "SI"
                                                            End Select
                                                        End With

                                                    End While
                                                    ' The reader must be closed before File.Move,
                                                    ' because an open handle blocks moving the file.
                                                    myReader.Close()

                                                    ' The archive folder is input dir +
                                                    ' Documentos\yyyyMMdd\HHmmss\Importados\<folio>\ at
                                                    ' the moment the file finishes parsing. Because the
                                                    ' folio is used as a folder name, path characters in
                                                    ' it change where the folder lands.
                                                    ImporFolder = String.Format("{0}Documentos\{1}\{2}\Importados\{3}\", LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "yyyyMMdd"), Format(Now(), "HHmmss"), FolioSerie)

                                                    ' GetFullPath resolves the folio, so a folio such as
                                                    ' ..\..\x points outside Documentos. The file then
                                                    ' fails here, before anything is created or moved.
                                                    If Not IsInsideFolder(LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory) & "Documentos\", ImporFolder) Then
                                                        Throw New Exception(String.Format("El FolioSerie {0} no es válido para una carpeta", FolioSerie))
                                                    End If

                                                    'SE CREA CARPETA PARA GUARDAR LOS ARCHIVOS QUE YA FUERON IMPORTADOS O YA TIENEN PREFACTURA
                                                    'Si no Existe se crea con fecha de Importación
                                                    If Not Directory.Exists(ImporFolder) Then

                                                        ' CreateDirectory also creates every missing
                                                        ' intermediate level of the dated path.
                                                        Directory.CreateDirectory(ImporFolder)
                                                    End If

                                                    ' Replace swaps every occurrence of the extension
                                                    ' text, matched by case, for ".txt". For example,
                                                    ' "FACT.TXT" is archived as "FACT.txt".
                                                    Dim CurrentPath As String = System.IO.Path.Combine(ImporFolder, Replace(fileInfo.Name, fileInfo.Extension, ".txt"))

                                                    'Si Existe el archivo en el directorio de importados se borra para agregar el mas reciente.
                                                    If File.Exists(CurrentPath) Then

                                                        ' File.Move throws if the target exists, so an
                                                        ' earlier copy archived under the same second and
                                                        ' folio is replaced.
                                                        File.Delete(CurrentPath)
                                                    End If

                                                    ' The file is moved before Insert runs. If Insert
                                                    ' fails, the catch finds the file in the archive
                                                    ' folder rather than in the input directory.
                                                    File.Move(Path, CurrentPath)

                                                    ' For relation type REF, MontoCFDisRelacionados gets
                                                    ' one amount per line item, joined by "|". For
                                                    ' example, items with 100 + 16 and 50 + 8 at Paridad
                                                    ' 1 give 116 and 58. The number format follows the
                                                    ' current culture.
                                                    If info.TipoRelacionCFDIRelacionado = "REF" Then
                                                        CFDISrelacionados = 1
                                                        For Each currentDetail As CLS_OperacionDetalleInfo In info.Detalle
                                                            info.MontoCFDisRelacionados += String.Format("{0}{1}", If(CFDISrelacionados > 1, "|", String.Empty), ((currentDetail.Importe + currentDetail.IvaImporte) * info.Paridad))
                                                            CFDISrelacionados += 1
                                                        Next

                                                    End If

                                                    ' Runs last, after the file has been archived. An
                                                    ' exception from Insert is handled by the same
                                                    ' per-file catch as a parse error.
                                                    Insert(info)

                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception

                                        ' A reader already closed after parsing may be closed
                                        ' again; closing or disposing a StreamReader twice does
                                        ' not throw.
                                        If myReader IsNot Nothing Then

                                            myReader.Close()
                                            myReader.Dispose()
                                        End If

                                        ' Messages from the field readers arrive with their
                                        ' "DataLayer_Error:" prefix, so the text shows which check
                                        ' failed but not which line of the file.
                                        Dim ErrorMessage As String = "Error en el archivo (Importación): " + fileInfo.Name + vbNewLine + ex.Message
                                        Dim exCfdi As New CoreException(ex.Message, ErrorMessage)

                                        ' Recomputes the archive folder with the current time unless
                                        ' the file is already in it. It falls back to no folio level
                                        ' when the folio would leave Documentos.
                                        If String.IsNullOrEmpty(ImporFolder) OrElse Not File.Exists(ImporFolder & Path.GetFileName(FilePath)) Then
                                            ImporFolder = String.Format("{0}Documentos\{1}\{2}\Importados\{3}\", LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "yyyyMMdd"), Format(Now(), "HHmmss"), FolioSerie)

                                            If Not IsInsideFolder(LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory) & "Documentos\", ImporFolder) Then
                                                ImporFolder = String.Format("{0}Documentos\{1}\{2}\Importados\{3}\", LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "yyyyMMdd"), Format(Now(), "HHmmss"), String.Empty)
                                            End If
                                        End If

                                        ' The error folder is input dir +
                                        ' Documentos\Errores\HHmmss\<folio>\, with no date level,
                                        ' unlike the archive folder.
                                        Dim pathErrors As String = String.Format("{0}Documentos\Errores\{1}\{2}\", LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "HHmmss"), FolioSerie)

                                        ' A folio that resolves outside Documentos, or that
                                        ' GetFullPath cannot resolve, falls back to an error
                                        ' folder with no folio level.
                                        If Not IsInsideFolder(LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory) & "Documentos\", pathErrors) Then
                                            pathErrors = String.Format("{0}Documentos\Errores\{1}\{2}\", LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "HHmmss"), String.Empty)
                                        End If

                                        If Not Directory.Exists(pathErrors) Then

                                            Directory.CreateDirectory(pathErrors)

                                        End If

                                        ' Taken from FilePath because the loop's own Path variable
                                        ' is scoped inside the Try block.
                                        Dim ExiAr As String = Path.GetFileName(FilePath)

                                        ' A failure during parsing leaves the file in the input
                                        ' directory, so the source becomes the input directory. A
                                        ' failure after the move leaves it in the archive folder
                                        ' set above.
                                        If File.Exists(LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory) & ExiAr) Then

                                            ImporFolder = LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory)

                                        End If

                                        ' File.Move cannot overwrite, so an older error copy with
                                        ' the same name is deleted first.
                                        If File.Exists(LORVAVEX.EVRERA.Funciones.mod_path_(pathErrors) & ExiAr) Then

                                            File.Delete(LORVAVEX.EVRERA.Funciones.mod_path_(pathErrors) & ExiAr)

                                        End If

                                        ' An exception here, or anywhere else in this catch, is
                                        ' not handled per file. It reaches the outer catch and
                                        ' ends the run for all remaining files.
                                        File.Move(ImporFolder & ExiAr, LORVAVEX.EVRERA.Funciones.mod_path_(pathErrors) & ExiAr)

                                        ' Only the file name goes into the mail subject; the
                                        ' detailed message is passed to SetNewMensaje.
                                        CoreException.CoreException_EnviarCorreoError("Error en el archivo (Importación): " + fileInfo.Name, String.Empty)
                                        SetNewMensaje(ErrorMessage)

                                    End Try
                                Next
                                Exit Try
                            End If
                        End If


                        'IMPORTACIÓN PAGOS/COMPLEMENTOS


                        'OBTENER LISTA DE ARCHIVOS

                        Dim FileListPagos = Directory.GetFiles(gSystemConfig.InputDirectory, "*.pag")
                        Dim dao As New CLS_RecepcionPagosDAO

                        If Not FileListPagos Is Nothing Then

                            If FileListPagos.Length > 0 Then

                                For Each currentFile As String In FileListPagos

                                    ' Counts the Pagos lines read so far in this file, so
                                    ' lstPagos(index - 1) is always the payment that pending
                                    ' documents belong to.
                                    Dim index As Integer = 0
                                    Dim fleInfo As New FileInfo(currentFile)
                                    ' Declared before the Try so the catch can close it after a
                                    ' mid-file failure.
                                    Dim PagosReader As StreamReader = Nothing

                                    Try

                                        If [String].Compare(fleInfo.Extension, ".pag", True) = 0 Then

                                            Dim Path As String = fleInfo.FullName

                                            If File.Exists(Path) Then

                                                PagosReader = New StreamReader(Path, System.Text.Encoding.Default)
                                                ' Related documents collect in lstDocumentos until
                                                ' the next Pagos line or the end of the file, then
                                                ' are attached to the latest payment and the list is
                                                ' replaced.
                                                Dim lstPagos As New List(Of CLS_InterphasePago)
                                                Dim lstDocumentos As New List(Of CLS_InterphaseDoctoRelacionado)

                                                While Not PagosReader.EndOfStream

                                                    Dim cadenaObtenida As String = PagosReader.ReadLine()

                                                    ' Uses the VB Split function; for a line read from
                                                    ' the stream this returns an array, so the Nothing
                                                    ' test is only a guard.
                                                    Dim lineaCampos As String() = Split(cadenaObtenida, "|")

                                                    ' Blank or whitespace-only lines are skipped, but
                                                    ' the end-of-file check below still runs for them.
                                                    If Not lineaCampos Is Nothing AndAlso cadenaObtenida.Trim() <> String.Empty Then

                                                        Dim oPago As New CLS_InterphasePago

                                                        With oPago

                                                            ' Unlike the .txt tags, this comparison is exact and
                                                            ' untrimmed. A line starting with " Pagos" is
                                                            ' neither a payment nor a related document, so it is
                                                            ' ignored.
                                                            If lineaCampos(0) = "Pagos" Then

                                                                ' When a new payment starts, the documents gathered
                                                                ' since the previous one are attached to it. For
                                                                ' example, Pagos, Docto, Docto, Pagos, Docto gives
                                                                ' the first payment two documents, and the second
                                                                ' gets its one at end of file.
                                                                If (index >= 1 AndAlso lstDocumentos.Count >= 1) Then

                                                                    lstPagos(index - 1).Documentos = lstDocumentos
                                                                    lstDocumentos = New List(Of CLS_InterphaseDoctoRelacionado)

                                                                ElseIf index >= 1 And lstDocumentos.Count = 0 Then

                                                                    ' A payment immediately followed by another payment
                                                                    ' fails the whole file.
                                                                    Throw New Exception("Los Pagos no contienen documentos relacionados")

                                                                End If

                                                                .Version = GetStringValue(lineaCampos, 1)

                                                                ' A payment without a control number fails the whole
                                                                ' file, even if every other field is valid.
                                                                If GetStringValue(lineaCampos, 2) <> String.Empty Then

                                                                    .NoDeControl = GetStringValue(lineaCampos, 2)

                                                                Else

                                                                    Throw New Exception("El documento no puede carecer de NoDeControl")

                                                                End If

                                                                .CuentaPago = GetStringValue(lineaCampos, 3)
                                                                ' IIf evaluates both arguments, so GetRfcCompania
                                                                ' runs even in MultiEmpresa mode, and field 4 must
                                                                ' exist even when it is not used.
                                                                .EmisorRFC = IIf(configInfo.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(lineaCampos, 4), GetRfcCompania)
                                                                .RFC = GetStringValue(lineaCampos, 5)
                                                                .RazonSocial = GetStringValue(lineaCampos, 6)
                                                                .ReceptorEmail = GetStringValue(lineaCampos, 7)
                                                                .FechaPago = GetStringValue(lineaCampos, 8)
                                                                .FormaDePagoP = GetStringValue(lineaCampos, 9)
                                                                .MonedaP = GetStringValue(lineaCampos, 10)
                                                                .TipoCambioP = GetDecimalValue(lineaCampos, 11)
                                                                ' Convert.ToInt32 rounds a fractional branch id to
                                                                ' the nearest even integer and throws if the value
                                                                ' is out of range. The same applies to every
                                                                ' Extranumerico field.
                                                                .IdSucursal = Convert.ToInt32(GetDecimalValue(lineaCampos, 12))
                                                                .NumOperacion = GetStringValue(lineaCampos, 13)
                                                                .RfcEmisorCtaOrd = GetStringValue(lineaCampos, 14)
                                                                .NomBancoOrdExt = GetStringValue(lineaCampos, 15)
                                                                .CtaOrdenante = GetStringValue(lineaCampos, 16)
                                                                .RfcEmisorCtaBen = GetStringValue(lineaCampos, 17)
                                                                .CtaBeneficiario = GetStringValue(lineaCampos, 18)
                                                                .TipoCadPago = GetStringValue(lineaCampos, 19)
                                                                .CertPago = GetStringValue(lineaCampos, 20)
                                                                .CadPago = GetStringValue(lineaCampos, 21)
                                                                .SelloPago = GetStringValue(lineaCampos, 22)
                                                                .Monto = GetDecimalValue(lineaCampos, 23)
                                                                .FacturakFileNameTXT = fleInfo.Name
                                                                .Estatus = GetStringValue(lineaCampos, 24)
                                                                .Observaciones = GetStringValue(lineaCampos, 25)
                                                                .Observaciones2 = GetStringValue(lineaCampos, 26)
                                                                .Observaciones3 = GetStringValue(lineaCampos, 27)
                                                                .Observaciones4 = GetStringValue(lineaCampos, 28)
                                                                .Observaciones5 = GetStringValue(lineaCampos, 29)
                                                                .Observaciones6 = GetStringValue(lineaCampos, 30)
                                                                .Observaciones7 = GetStringValue(lineaCampos, 31)
                                                                .Observaciones8 = GetStringValue(lineaCampos, 32)
                                                                .Observaciones9 = GetStringValue(lineaCampos, 33)
                                                                .Observaciones10 = GetStringValue(lineaCampos, 34)
                                                                ' Every Pagos line must have at least 48 fields
                                                                ' (indexes 0 to 47), because each read goes through
                                                                ' GetStringValue or GetDecimalValue, which throw
                                                                ' past the end of the array.
                                                                .Extranumerico = Convert.ToInt32(GetDecimalValue(lineaCampos, 35))
                                                                .Extranumerico2 = Convert.ToInt32(GetDecimalValue(lineaCampos, 36))
                                                                .Extranumerico3 = Convert.ToInt32(GetDecimalValue(lineaCampos, 37))
                                                                .Extranumerico4 = Convert.ToInt32(GetDecimalValue(lineaCampos, 38))
                                                                .Extranumerico5 = Convert.ToInt32(GetDecimalValue(lineaCampos, 39))
                                                                .Extranumerico6 = Convert.ToInt32(GetDecimalValue(lineaCampos, 40))
                                                                .Extranumerico7 = Convert.ToInt32(GetDecimalValue(lineaCampos, 41))
                                                                .Extranumerico8 = Convert.ToInt32(GetDecimalValue(lineaCampos, 42))
                                                                .Extranumerico9 = Convert.ToInt32(GetDecimalValue(lineaCampos, 43))
                                                                .Extranumerico10 = Convert.ToInt32(GetDecimalValue(lineaCampos, 44))
                                                                .ERPProcesado = GetDecimalValue(lineaCampos, 45)
                                                                ' The relation type and the UUID are stored as read;
                                                                ' no comma joining is done here, unlike the RFU
                                                                ' handling for invoices.
                                                                .TipoRelacionCFDIRelacionado = GetStringValue(lineaCampos, 46)
                                                                .UUIDCFDIRelacionado = GetStringValue(lineaCampos, 47)
                                                                ' Only lines tagged exactly "Pagos" add a payment
                                                                ' and advance index.
                                                                lstPagos.Add(oPago)
                                                                index += 1

                                                            Else

                                                                ' Built for every line that is not a payment, but
                                                                ' kept only when the tag is exactly
                                                                ' "DoctoRelacionado"; other tags are ignored.
                                                                Dim oDocto As New CLS_InterphaseDoctoRelacionado

                                                                With oDocto

                                                                    ' A DoctoRelacionado line needs at least 32 fields,
                                                                    ' since the last read is index 31.
                                                                    If lineaCampos(0) = "DoctoRelacionado" Then

                                                                        .IdDocumento = GetStringValue(lineaCampos, 1)
                                                                        .NoDeControl = GetStringValue(lineaCampos, 2)
                                                                        .Serie = GetStringValue(lineaCampos, 3)
                                                                        .Folio = GetStringValue(lineaCampos, 4)
                                                                        .MonedaDR = GetStringValue(lineaCampos, 5)
                                                                        .MetodoDePagoDR = GetStringValue(lineaCampos, 6)
                                                                        .TipoCambioDR = GetDecimalValue(lineaCampos, 7)
                                                                        .NumParcialidad = GetDecimalValue(lineaCampos, 8)
                                                                        .ImpSaldoAnt = GetDecimalValue(lineaCampos, 9)
                                                                        .ImpPagado = GetDecimalValue(lineaCampos, 10)
                                                                        .ImpSaldoInsoluto = GetDecimalValue(lineaCampos, 11)
                                                                        .Observaciones = GetStringValue(lineaCampos, 12)
                                                                        .Observaciones2 = GetStringValue(lineaCampos, 13)
                                                                        .Observaciones3 = GetStringValue(lineaCampos, 14)
                                                                        .Observaciones4 = GetStringValue(lineaCampos, 15)
                                                                        .Observaciones5 = GetStringValue(lineaCampos, 16)
                                                                        .Observaciones6 = GetStringValue(lineaCampos, 17)
                                                                        .Observaciones7 = GetStringValue(lineaCampos, 18)
                                                                        .Observaciones8 = GetStringValue(lineaCampos, 19)
                                                                        .Observaciones9 = GetStringValue(lineaCampos, 20)
                                                                        .Observaciones10 = GetStringValue(lineaCampos, 21)
                                                                        .Extranumerico = Convert.ToInt32(GetDecimalValue(lineaCampos, 22))
                                                                        .Extranumerico2 = Convert.ToInt32(GetDecimalValue(lineaCampos, 23))
                                                                        .Extranumerico3 = Convert.ToInt32(GetDecimalValue(lineaCampos, 24))
                                                                        .Extranumerico4 = Convert.ToInt32(GetDecimalValue(lineaCampos, 25))
                                                                        .Extranumerico5 = Convert.ToInt32(GetDecimalValue(lineaCampos, 26))
                                                                        .Extranumerico6 = Convert.ToInt32(GetDecimalValue(lineaCampos, 27))
                                                                        .Extranumerico7 = Convert.ToInt32(GetDecimalValue(lineaCampos, 28))
                                                                        .Extranumerico8 = Convert.ToInt32(GetDecimalValue(lineaCampos, 29))
                                                                        .Extranumerico9 = Convert.ToInt32(GetDecimalValue(lineaCampos, 30))
                                                                        .Extranumerico10 = Convert.ToInt32(GetDecimalValue(lineaCampos, 31))

                                                                        lstDocumentos.Add(oDocto)

                                                                    End If

                                                                End With

                                                            End If

                                                        End With

                                                    End If

                                                    ' Checked after every line, so the last payment gets
                                                    ' its pending documents when the final line is read,
                                                    ' even if that line is blank.
                                                    If PagosReader.EndOfStream Then

                                                        If (index >= 1 AndAlso lstDocumentos.Count >= 1) Then

                                                            lstPagos(index - 1).Documentos = lstDocumentos
                                                            lstDocumentos = New List(Of CLS_InterphaseDoctoRelacionado)

                                                        End If

                                                    End If

                                                End While

                                                ' Closed and disposed before the move, because the
                                                ' open file cannot be moved.
                                                PagosReader.Close()
                                                PagosReader.Dispose()
                                                ' The payment archive is input dir +
                                                ' Pagos\yyyyMMdd\Importados\, with no time or folio
                                                ' level. A same-named file imported the same day
                                                ' replaces the earlier copy.
                                                ImporFolder = String.Format("{0}Pagos\{1}\{2}\", LORVAVEX.EVRERA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "yyyyMMdd"), "Importados")

                                                If Not Directory.Exists(ImporFolder) Then

                                                    Directory.CreateDirectory(ImporFolder)

                                                End If

                                                Dim CurrentPath As String = System.IO.Path.Combine(ImporFolder, fleInfo.Name)

                                                If File.Exists(CurrentPath) Then

                                                    File.Delete(CurrentPath)

                                                End If

                                                ' The file is moved before InsertPago. If the insert
                                                ' fails, the file is already in the archive folder
                                                ' when the catch runs.
                                                File.Move(Path, CurrentPath)
                                                ' Receives every payment of the file at once; a file
                                                ' with no Pagos lines passes an empty list.
                                                InsertPago(lstPagos)

                                            End If

                                        End If

                                    Catch exCfdiPagos As Exception

                                        If PagosReader IsNot Nothing Then

                                            PagosReader.Close()
                                            PagosReader.Dispose()

                                        End If

                                        Dim ErrorMessagePagos As String = "Error en el archivo (Importación): " + fleInfo.Name + vbNewLine + exCfdiPagos.Message
                                        Dim coreCfdi As New CoreException(exCfdiPagos.Message, ErrorMessagePagos)
                                        ' The folder passed is whatever ImporFolder last held: the
                                        ' payment archive if this file got that far, or a value
                                        ' left by an earlier file or by the .txt phase.
                                        CoreException.CoreException_MoverArchivosImportacion_AErrorPago(fleInfo.Name, ImporFolder)
                                        CoreException.CoreException_EnviarCorreoError("Error en el archivo (Importación): " + fleInfo.Name, String.Empty)
                                        SetNewMensaje(ErrorMessagePagos)

                                    End Try
                                Next

                            End If

                        End If

                    End If

                End If

            Catch ex As Exception
                ' Reached by failures outside the per-file handlers, including failures inside a
                ' catch block; the remaining files are not processed.
                SetNewMensaje("Error en la importación: " + ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Reads a fixed-width field with Mid, which counts from 1. For example, "ABCDEF" with
        ''' position 2 and length 3 gives "BCD". A position of 0 or less makes Mid throw, and that
        ''' error is rewrapped like the others.
        ''' </summary>
        Public Function GetStringValue(ByVal dataString As String, ByVal Position As Integer, ByVal Length As Integer) As String

            Try
                If dataString IsNot Nothing AndAlso dataString.Length > 0 Then
                    If dataString.Length > Position Then
                        ' Mid returns only what is left of the string, so "ABCDEF" with position 5
                        ' and length 10 gives "EF".
                        Return Mid(dataString, Position, Length).ToString().Trim()

                    Else
                        Throw New Exception("La Posición ingresada está fuera de los limites del Archivo de Interfase")

                    End If

                Else
                    Throw New Exception("El Archivo de Importación no ha generado información o no es válido")

                End If

            Catch ex As Exception
                ' Every failure, including this method's own, is written to the console and
                ' rethrown as a new exception carrying only the prefixed message, without the
                ' original as InnerException.
                Dim Msj = String.Format("DataLayer_Error: {0}", ex.Message)
                Console.WriteLine(Msj)

                Throw New Exception(Msj)

            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Reads a zero-based field from a split line and trims it. For example, {"F", " A1 "} at
        ''' position 1 gives "A1", and position 2 throws the out-of-bounds message.
        ''' </summary>
        Public Function GetStringValue(ByVal DataArray As String(), ByVal Position As Integer) As String

            Try
                If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                    If DataArray.Length > Position Then
                        ' Elements produced by Split are never Nothing, so an empty field returns
                        ' an empty string.
                        Return DataArray(Position).ToString().Trim()

                    Else
                        Throw New Exception("La Posición ingresada está fuera de los limites del Archivo de Interfase")

                    End If

                Else
                    Throw New Exception("El Archivo de Importación no ha generado información o no es válido")

                End If

            Catch ex As Exception
                ' Rewrapped the same way as in the fixed-width variant, so callers see a single
                ' "DataLayer_Error:" prefix.
                Dim Msj = String.Format("DataLayer_Error: {0}", ex.Message)
                Console.WriteLine(Msj)

                Throw New Exception(Msj)

            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Same bounds rules as GetStringValue. The field is converted with VB Val, so the period
        ''' is the decimal separator whatever the culture.
        ''' </summary>
        Public Function GetDecimalValue(ByVal DataArray As String(), ByVal Position As Integer) As Decimal

            Dim TmpValue As String

            Try
                If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                    If DataArray.Length > Position Then
                        TmpValue = DataArray(Position)

                        If Not String.IsNullOrEmpty(TmpValue) Then

                            ' Commas are removed as thousands separators, so "1,234.50" becomes
                            ' "1234.50". A comma written as a decimal separator is lost too:
                            ' "12,5" becomes 125.
                            TmpValue = TmpValue.Replace(",", String.Empty)

                        End If

                        If IsNumeric(Val(TmpValue)) Then

                            ' Val reads only the leading number and skips spaces, so "12abc" gives
                            ' 12 and an empty field gives 0. Its Double result is converted to
                            ' Decimal on return.
                            Return Val(TmpValue.ToString().Trim())

                        Else
                            Throw New Exception(String.Format("El Valor en la Posición: {0}; no es numerico", Position))

                        End If

                    Else
                        Throw New Exception("La Posición ingresada está fuera de los limites del Archivo de Interfase")

                    End If

                Else
                    Throw New Exception("El Archivo de Importación no ha generado información o no es válido")

                End If

            Catch ex As Exception
                Dim Msj = String.Format("DataLayer_Error: {0}", ex.Message)
                Console.WriteLine(Msj)

                Throw New Exception(Msj)

            End Try

            Return Nothing

        End Function

        ''' <summary>
        ''' Removes accents by decomposing the text and deleting combining marks. For example,
        ''' "Camión" becomes "Camion" and "ñ" becomes "n". A Nothing argument throws.
        ''' </summary>
        Function Eliminar_Acentos(ByVal Str As String) As String

            Dim UTF64value As String = Str.Normalize(NormalizationForm.FormD)
            ' U+0300 to U+036F is the Unicode block of combining diacritical marks, which FormD
            ' splits off from their base letters.
            Return New Regex("[\u0300-\u036f]").Replace(UTF64value, String.Empty)

        End Function

        ''' <summary>
        ''' Decides whether a folder resolves inside a base folder. Both paths go through
        ''' GetFullPath, so ".." segments are resolved before comparing. For example, base
        ''' ...\Documentos\ and folder ...\Documentos\..\x\ resolves outside and gives False.
        ''' </summary>
        Private Function IsInsideFolder(ByVal baseFolder As String, ByVal folder As String) As Boolean

            Try
                Dim basePath As String = System.IO.Path.GetFullPath(baseFolder)
                ' The trailing separator keeps a sibling such as Documentos2 from matching the
                ' prefix Documentos.
                If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                    basePath &= System.IO.Path.DirectorySeparatorChar
                End If
                ' Compared ordinal and case-insensitive, matching how Windows treats path names.
                Return System.IO.Path.GetFullPath(folder).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                ' A path that GetFullPath rejects counts as outside, which sends callers to their
                ' failure or fallback path.
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Supplies the issuer RFC when the interface is not in MultiEmpresa mode, by reading the
        ''' company record through the system connection string.
        ''' </summary>
        Private Function GetRfcCompania() As String

            Dim ORfcCompania As MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
            Dim GetRFC As String = String.Empty

            Try

                ' A new business object is built on every call, so each invoice or payment record
                ' that needs it queries the company again.
                ORfcCompania = New MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString}.GetCompaniaInfo

                If ORfcCompania IsNot Nothing Then
                    GetRFC = ORfcCompania.Rfc
                End If

            Catch ex As Exception
                ' A lookup failure or a missing company yields an empty RFC instead of an error,
                ' so the file still imports with an empty issuer RFC.
                GetRFC = String.Empty
            End Try

            Return GetRFC

        End Function

    End Class

End Namespace
