' Imports invoices dropped as file pairs in the configured input directory. Each .txt file needs a
' .csv of the same name beside it: the .csv holds one ';'-separated header record and the .txt
' holds the detail lines. ImportDocuments maps both files into a CLS_InterfaseGenericOperationInfo
' and moves the pair into a backup folder named from the current time and the series field. It
' then hands the operation to Me.Insert. Each pair runs in its own Try, so a failing pair is
' reported through the CoreException helpers and SetNewMensaje while the loop continues. The
' shared gSystemConfig must be set before the call.
Imports System.IO
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces
Partial Public Class CLS_ZalviTorDAO
    Inherits CLS_GenericSQLInterfaseDAO
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const _CSVFileExt As String = "CSVFileExt"
    ''' <summary>
    ''' _CSVSeparator is the string each detail line is split on, and each line's first character is
    ''' compared against it.
    ''' </summary>
    Private Const _CSVSeparator As String = "CSVSeparator"
    Private Const _FORMAT_DATE_CF As String = "FORMAT_DATE_CF"
    Private Const errLorvavexException As String = "errLorvavexException"
    Private Const errSolicitudDescargaSQLTXTNoEncontrado As String = "errSolicitudDescargaSQLTXTNoEncontrado"
    Private Const errSystemConfigNotFound As String = "errSystemConfigNotFound"

    ''' <summary>
    ''' Throws when gSystemConfig is Nothing or InputDirectory is empty, and those errors come back
    ''' wrapped with errLorvavexException. Failures inside a single file pair are handled by the
    ''' inner Catch instead.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    ' Declared outside the loop, so it keeps the previous pair's backup folder
                    ' until the current pair reaches the backup step. A pair that fails earlier
                    ' therefore passes that earlier folder to the error helper, or an empty string
                    ' if it is the first pair.
                    Dim importDir As String = String.Empty
                    ' Only *.txt files drive the loop, so a .csv without a matching .txt is never
                    ' picked up. A three-letter extension pattern in GetFiles can also match
                    ' longer extensions that start with txt, and the Extension check below filters
                    ' those out.
                    Dim filesIncoming() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                    If filesIncoming IsNot Nothing Then
                        If filesIncoming.Length > 0 Then
                            For Each fileIncomingItem As String In filesIncoming
                                Dim fileInfoItem As FileInfo = New FileInfo(fileIncomingItem)
                                Dim csvReader As StreamReader = Nothing
                                Dim txtReader As StreamReader = Nothing
                                Try
                                    If String.Compare(fileInfoItem.Extension, ".txt", True) = 0 Then
                                        ' The companion path comes from replacing the extension
                                        ' text in the full path: C:\in\F001.txt becomes
                                        ' C:\in\F001.csv.
                                        Dim strCSVFile As String = Replace(fileInfoItem.FullName, fileInfoItem.Extension, ".csv")
                                        Dim fileTXT As String = fileInfoItem.FullName
                                        If File.Exists(strCSVFile) AndAlso File.Exists(fileTXT) Then
                                            ' Both files are opened with the system default
                                            ' encoding. The readers stay open until after the
                                            ' detail loop, and the Catch closes them if anything
                                            ' fails first.
                                            csvReader = New StreamReader(strCSVFile, System.Text.Encoding.Default)
                                            txtReader = New StreamReader(fileTXT, System.Text.Encoding.Default)
                                            If csvReader IsNot Nothing Then
                                                Dim row As String = csvReader.ReadToEnd
                                                If row IsNot Nothing Then
                                                    ' The whole CSV content is treated as one record:
                                                    ' ReadToEnd followed by a split on ';' makes line
                                                    ' breaks part of the fields. Index 0 is never read,
                                                    ' so mapped fields start at index 1.
                                                    Dim items() As String = row.Split(";"c)
                                                    Dim operacion As New CLS_InterfaseGenericOperationInfo
                                                    With operacion
                                                        .TipoComprobante.Descripcion = GetStringValue(items, 1)
                                                        .FolioNumber = GetDecimalValue(items, 2)
                                                        .FolioSerie = GetStringValue(items, 3)
                                                        ' The branch id arrives as a number and is converted
                                                        ' to Int32. Convert.ToInt32 rounds halves to the
                                                        ' even integer, so 2.5 becomes 2.
                                                        .Sucursal.Id = Convert.ToInt32(GetDecimalValue(items, 4))
                                                        .FormaPago = GetStringValue(items, 6)
                                                        .CondicionesPago = GetStringValue(items, 7)
                                                        .MetodoPago = GetStringValue(items, 8)
                                                        .MotivoDescuento = GetStringValue(items, 9)
                                                        .Moneda = GetStringValue(items, 10)
                                                        .Paridad = GetDecimalValue(items, 11)
                                                        .NumeroControl = GetStringValue(items, 12)
                                                        .NumeroOrden = GetStringValue(items, 13)
                                                        .NumeroRemision = GetStringValue(items, 14)

                                                        .Receptor.ClaveCliente = GetStringValue(items, 15)
                                                        .Receptor.Rfc = GetStringValue(items, 16)
                                                        .Receptor.NombreComercial = GetStringValue(items, 17)
                                                        .Receptor.RazonSocial = GetStringValue(items, 18)
                                                        .Receptor.DomicilioFical.Calle = GetStringValue(items, 19)
                                                        .Receptor.DomicilioFical.noExterior = GetStringValue(items, 20)
                                                        .Receptor.DomicilioFical.noInterior = GetStringValue(items, 21)
                                                        .Receptor.DomicilioFical.Referencia = GetStringValue(items, 22)
                                                        .Receptor.DomicilioFical.Colonia = GetStringValue(items, 23)
                                                        .Receptor.DomicilioFical.Localidad = GetStringValue(items, 24)
                                                        .Receptor.DomicilioFical.Municipio = GetStringValue(items, 25)
                                                        .Receptor.DomicilioFical.Estado = GetStringValue(items, 26)
                                                        .Receptor.DomicilioFical.Pais = GetStringValue(items, 27)
                                                        .Receptor.DomicilioFical.CodigoPostal = GetStringValue(items, 28)
                                                        .Receptor.Email = GetStringValue(items, 29)

                                                        .EntregarA.NombreComercial = GetStringValue(items, 30)
                                                        .EntregarA.RazonSocial = GetStringValue(items, 31)
                                                        .EntregarA.DomicilioFical.Calle = GetStringValue(items, 32)
                                                        .EntregarA.DomicilioFical.Estado = GetStringValue(items, 33)

                                                        .Subtotal = GetDecimalValue(items, 34)
                                                        .DescuentoPorciento = GetDecimalValue(items, 35)
                                                        .DescuentoImporte = GetDecimalValue(items, 36)
                                                        .IvaRetenido = GetDecimalValue(items, 37)
                                                        .IsrRetenido = GetDecimalValue(items, 38)
                                                        .TasaIva = GetDecimalValue(items, 39)
                                                        .TotalIva = GetDecimalValue(items, 40)
                                                        ' ISH fields start at zero and change only through
                                                        ' the optional indices 56 and 57 or the TELEX rule
                                                        ' below.
                                                        .ISHPorciento = Decimal.Zero
                                                        .ISHImporte = Decimal.Zero
                                                        .TotalImporte = GetDecimalValue(items, 41)
                                                        .Estatus = GetStringValue(items, 42)
                                                        .Observaciones1 = GetStringValue(items, 43)
                                                        .Observaciones2 = GetStringValue(items, 44)
                                                        .Observaciones3 = GetStringValue(items, 45)
                                                        .Observaciones4 = GetStringValue(items, 46)
                                                        .Observaciones5 = GetStringValue(items, 47)

                                                        .ExtraNumerico1 = GetDecimalValue(items, 48)
                                                        .ExtraNumerico2 = GetDecimalValue(items, 49)
                                                        .ExtraNumerico3 = GetDecimalValue(items, 50)
                                                        .ExtraNumerico4 = GetDecimalValue(items, 51)
                                                        .ExtraNumerico5 = GetDecimalValue(items, 52)

                                                        ' Fields from index 53 on are optional and read only
                                                        ' when the record is long enough. With 55 items,
                                                        ' indices 53 and 54 are read, while IepsImporte and
                                                        ' both ISH fields keep their earlier values.
                                                        If items.Length > 53 Then
                                                            ' Any value other than exactly 1 leaves esEditable
                                                            ' False.
                                                            .esEditable = IIf(GetDecimalValue(items, 53) = 1, True, False)
                                                        End If
                                                        If items.Length > 54 Then .IepsPorciento = GetDecimalValue(items, 54)
                                                        If items.Length > 55 Then .IepsImporte = GetDecimalValue(items, 55)
                                                        If items.Length > 56 Then .ISHPorciento = GetDecimalValue(items, 56)
                                                        If items.Length > 57 Then .ISHImporte = GetDecimalValue(items, 57)
                                                        'asignamos las propiedades propias de la clase de importacion.
                                                        .FacturakFileNameTXT = fileInfoItem.Name

                                                        ' For the TELEX branch prefix, the ISH percentage
                                                        ' and amount come from ExtraNumerico1 and
                                                        ' ExtraNumerico2. This overrides any values read
                                                        ' from indices 56 and 57.
                                                        If gSystemConfig.SucursalPrefix = "TELEX" Then
                                                            .ISHPorciento = .ExtraNumerico1
                                                            .ISHImporte = .ExtraNumerico2
                                                        End If
                                                    End With
                                                    'Leer el detalle de la factua.
                                                    While txtReader.EndOfStream = False
                                                        ' Every remaining line of the TXT is a candidate
                                                        ' detail line. row is reused here, so after the loop
                                                        ' it no longer holds the CSV text.
                                                        row = txtReader.ReadLine
                                                        Dim items2() As String = Split(row, _CSVSeparator)
                                                        ' A line counts as detail only when it is non-blank
                                                        ' and its first character equals _CSVSeparator; all
                                                        ' other lines are skipped silently. Because the
                                                        ' blank test comes first with AndAlso, Substring is
                                                        ' never called on an empty line.
                                                        If items2 IsNot Nothing AndAlso row.Trim <> String.Empty AndAlso row.Substring(0, 1) = _CSVSeparator Then
                                                            Dim detalle As New CLS_OperacionDetalleInfo
                                                            With detalle
                                                                .Cantidad = GetDecimalValue(items2, 2)
                                                                .Unidades = GetStringValue(items2, 3)
                                                                .Identificacion = GetStringValue(items2, 4)
                                                                .Codigo = GetStringValue(items2, 5)
                                                                .Descripcion = GetStringValue(items2, 6)
                                                                .ValorUnitario = GetDecimalValue(items2, 7)
                                                                .DescuentoPorciento = GetDecimalValue(items2, 8)
                                                                .DescuentoImporte = GetDecimalValue(items2, 9)
                                                                .IvaPorciento = GetDecimalValue(items2, 10)
                                                                .IvaImporte = GetDecimalValue(items2, 11)
                                                                .Importe = GetDecimalValue(items2, 12)
                                                                .Observaciones = GetStringValue(items2, 13)
                                                                ' Indices 14 to 29 are optional, like the header's
                                                                ' trailing fields. A line with 20 items fills fields
                                                                ' up to Observaciones2 at index 19.
                                                                If items2.Length > 14 Then .Pedimento = GetStringValue(items2, 14)
                                                                If items2.Length > 15 Then .FhaPedimento = GetStringValue(items2, 15)
                                                                If items2.Length > 16 Then .AduanaPedimento = GetStringValue(items2, 16)
                                                                If items2.Length > 17 Then .IepsPorcentaje = GetDecimalValue(items2, 17)
                                                                If items2.Length > 18 Then .IepsImporte = GetDecimalValue(items2, 18)
                                                                If items2.Length > 19 Then .Observaciones2 = GetStringValue(items2, 19)
                                                                If items2.Length > 20 Then .Observaciones3 = GetStringValue(items2, 20)
                                                                If items2.Length > 21 Then .Observaciones4 = GetStringValue(items2, 21)
                                                                If items2.Length > 22 Then .Observaciones5 = GetStringValue(items2, 22)
                                                                If items2.Length > 23 Then .ExtraNumerico1 = GetDecimalValue(items2, 23)
                                                                If items2.Length > 24 Then .ExtraNumerico2 = GetDecimalValue(items2, 24)
                                                                If items2.Length > 25 Then .ExtraNumerico3 = GetDecimalValue(items2, 25)
                                                                If items2.Length > 26 Then .ExtraNumerico4 = GetDecimalValue(items2, 26)
                                                                If items2.Length > 27 Then .ExtraNumerico5 = GetDecimalValue(items2, 27)
                                                                ' The exclusion flags are numeric in the file, and
                                                                ' Convert.ToBoolean turns any nonzero value into
                                                                ' True.
                                                                If items2.Length > 28 Then .ExcluirDelCFD = Convert.ToBoolean(GetDecimalValue(items2, 28))
                                                                If items2.Length > 29 Then .ExcluirDeImpresion = Convert.ToBoolean(GetDecimalValue(items2, 29))
                                                            End With
                                                            operacion.Detalle.Add(detalle)
                                                        End If
                                                    End While
                                                    ' The readers are closed before the moves below,
                                                    ' because moving a file still held open by them
                                                    ' would fail.
                                                    csvReader.Close()
                                                    txtReader.Close()
                                                    csvReader.Dispose()
                                                    txtReader.Dispose()
                                                    'Obtener el  folder de respaldo.
                                                    Dim backupFolderName As String = String.Format("{0}_{1}", Format(Now, _FORMAT_DATE_CF), items(3).Trim)
                                                    ' A series containing a character such as / could
                                                    ' not form a single folder name, so the pair is
                                                    ' rejected through the per-file Catch.
                                                    If backupFolderName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                                                        Throw New Exception("El nombre de la carpeta de respaldo no es válido: " & backupFolderName)
                                                    End If
                                                    importDir = String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), backupFolderName)

                                                    ' Pairs with the same series imported within the
                                                    ' same formatted time share one folder.
                                                    If Not Directory.Exists(importDir) Then Directory.CreateDirectory(importDir)

                                                    Dim csvFileRespaldo As String = Path.Combine(importDir, Replace(fileInfoItem.Name, fileInfoItem.Extension, _CSVFileExt))
                                                    Dim txtFileRespaldo As String = Path.Combine(importDir, fileInfoItem.Name)
                                                    ' Existing backups with the same names are deleted
                                                    ' first because File.Move throws when the
                                                    ' destination file already exists.
                                                    If File.Exists(csvFileRespaldo) Then File.Delete(csvFileRespaldo)
                                                    If File.Exists(txtFileRespaldo) Then File.Delete(txtFileRespaldo)
                                                    'Mover el archivo original.
                                                    File.Move(strCSVFile, csvFileRespaldo)
                                                    ' Both files are moved before Insert runs, so if
                                                    ' Insert fails the pair is already in the backup
                                                    ' folder when the Catch runs.
                                                    File.Move(fileTXT, txtFileRespaldo)
                                                    'Importar la operacion.
                                                    Me.Insert(operacion)
                                                End If
                                            End If
                                        Else
                                            ' A .txt without its .csv raises
                                            ' errSolicitudDescargaSQLTXTNoEncontrado, which the
                                            ' per-file Catch handles like any other failure.
                                            Throw New Exception(errSolicitudDescargaSQLTXTNoEncontrado)
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Closing here releases the file handles when parsing, moving
                                    ' or inserting failed partway through.
                                    If csvReader IsNot Nothing Then
                                        csvReader.Close()
                                        csvReader.Dispose()
                                    End If
                                    If txtReader IsNot Nothing Then
                                        txtReader.Close()
                                        txtReader.Dispose()
                                    End If
                                    ' The message names the failing file. It is passed with
                                    ' importDir to CoreException_MoverArchivosImportacion_AError,
                                    ' its title goes to CoreException_EnviarCorreoError, and it is
                                    ' recorded through SetNewMensaje before the loop moves on to
                                    ' the next file.
                                    Dim errImportFileMessage As String = "Error al importar el archivo " & fileInfoItem.Name & ": " & ex.Message
                                    ex = New CoreException(ex.Message, errImportFileMessage)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fileInfoItem.Name, importDir)
                                    CoreException.CoreException_EnviarCorreoError("Error al importar el archivo " & fileInfoItem.Name, String.Empty)
                                    SetNewMensaje(errImportFileMessage)
                                End Try
                            Next
                        End If
                    End If
                Else
                    Throw New Exception("No se ha especificado el directorio de entrada.")
                End If
            Else
                Throw New Exception(errSystemConfigNotFound)
            End If

        Catch ex As Exception
            ' Reached only by configuration errors or failures outside the per-file Try, such as
            ' Directory.GetFiles on a directory that does not exist.
            Console.WriteLine(String.Format(errLorvavexException, ex.Message))
            Throw New Exception(String.Format(errLorvavexException, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Reads everything left in reader and splits it on '|' into fields. It returns Nothing when
    ''' reader is Nothing and leaves closing the reader to the caller.
    ''' </summary>
    Private Function ReadMinetraCSVToArray(ByVal reader As StreamReader) As String()
        Dim _rowItem As String = Nothing
        Dim _result As String() = Nothing
        If reader IsNot Nothing Then
            _rowItem = reader.ReadToEnd
            If _rowItem IsNot Nothing Then
                'leemos la opcion obligatorios del bloque delimitado de la informacion.
                _result = _rowItem.Split("|"c)
            End If
        End If
        Return _result
    End Function
End Class
End Namespace
