' Reads fixed-width text invoice files from the configured input folder, turns each file into one
' invoice object with its detail lines, hands it to Insert and then moves the file into a dated
' folder. ImportDocuments drives the import: it reads each line, picks a case from the line's
' first six characters, and pulls fields by 1-based position through GetStringValue and
' GetDecimalValue, which share the same length checks and error wrapping. Header lines fill one
' invoice object kept for the whole file, PARTID lines append to its Detalle, and only after the
' last line are the folio and control number rebuilt and Insert called. ExecuteFeedBackProcess
' separately writes a pipe-delimited text file from an invoice and a receipt passed in by the
' caller, one line per detail entry. Both methods read folder paths from the shared gSystemConfig.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessRules
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Cryptography
Imports System.IO
Imports System.Text

Namespace DataLayer.Interfaces
Partial Public Class CLS_VelrazoDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Imports every .txt file in gSystemConfig.InputDirectory, one invoice per file. A failure in
    ''' one file is handled inside the loop: the file goes through the error-move and error-mail
    ''' helpers, and the next file is still processed. Only a missing configuration, an empty input
    ''' path or a failure while listing the folder reaches the outer handler and is rethrown.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            ' validaciones 
            If gSystemConfig IsNot Nothing Then
                ' An empty input path is an error, not a no-op.
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    ' Declared outside the file loop so the per-file error handler can pass it on.
                    ' If a file fails before the dated folder is computed, the handler receives
                    ' the value left from an earlier successful file, or an empty string if no
                    ' file has succeeded yet.
                    Dim folder As String = String.Empty

                    ' With a three-letter extension pattern, GetFiles also matches longer
                    ' extensions such as ".txtx", so the extension is checked again exactly below.
                    Dim files As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                    If files IsNot Nothing Then
                        ' An empty folder simply does nothing.
                        If files.Length > 0 Then
                            For Each fileName As String In files
                                Dim cFile As String = fileName
                                Dim fi As New FileInfo(cFile)
                                Dim sr As StreamReader = Nothing
                                Try

                                    ' Case-insensitive exact comparison, so "A.TXT" is accepted
                                    ' but "A.txtx" is skipped silently without error handling.
                                    If String.Compare(fi.Extension, ".txt", True) = 0 Then
                                        Dim txtFile As String = fi.FullName
                                        ' The file can disappear between listing and opening; the
                                        ' exception thrown in the Else branch is caught by the
                                        ' per-file handler, not the outer one.
                                        If File.Exists(txtFile) Then

                                            sr = New StreamReader(txtFile, System.Text.Encoding.UTF8)
                                            If sr IsNot Nothing Then
                                                Dim line As String = String.Empty
                                                Dim iType As String = String.Empty
                                                ' One invoice object holds the whole file: every
                                                ' header line overwrites the same fields, so if a
                                                ' file has several header lines, the last one wins.
                                                Dim iFacturaVelrazo As New CLS_InterfaseGenericOperationInfo()

                                                Do Until sr.EndOfStream
                                                    line = sr.ReadLine()
                                                    ' Takes characters 1 to 6 as the record type.
                                                    ' GetStringValue throws on an empty line or a
                                                    ' one-character line, so such a line fails the whole
                                                    ' file.
                                                    iType = GetStringValue(line, 1, 6)
                                                    Select Case iType
                                                        ' Header record. Every field is read at a fixed
                                                        ' 1-based column with a fixed width; a line too
                                                        ' short for any column throws and fails the file.
                                                        Case "FACTUR"
                                                            'VERSION  N(3)3    Version del codigo y el diccionario de datos el cual debe constar en el manual de como generar facturas electronicas
                                                            iFacturaVelrazo.Version = GetStringValue(line, 16, 3)
                                                            'No. DE FACTURA AS/400  X(14)  4 letras de sucursal/documento y 10 del número de la factura del AS/400
                                                            iFacturaVelrazo.NumeroControl = GetStringValue(line, 44, 14)
                                                            'FECHA    D(10)DD-MM-AAAA  Fecha del Documento 
                                                            iFacturaVelrazo.FechaFactura = GetStringValue(line, 64, 19)
                                                            'SUBTOTAL  N(12,2)  Subtotal del documento  
                                                            iFacturaVelrazo.Subtotal = GetDecimalValue(line, 389, 35)
                                                            'IMPORTE DESCUENTO  N(12,2)   Cantidad del descuento que se aplica a la factura 
                                                            iFacturaVelrazo.DescuentoImporte = GetDecimalValue(line, 424, 35)
                                                            'TOTAL  N(12,2)   Importe total del documento 
                                                            iFacturaVelrazo.TotalImporte = GetDecimalValue(line, 714, 35)
                                                            'TIPO CAMBIO  N(15,5)   Indica el valor de la moneda ejejemplo si requieren un valor de si es facturado en USD debe de aparecer 15.00000 dependiendo de la moneda 
                                                            iFacturaVelrazo.Paridad = GetDecimalValue(line, 749, 15)

                                                            'MONEDA  X(3)   Moneda que se expresa la factura  
                                                            iFacturaVelrazo.Moneda = GetStringValue(line, 764, 3)
                                                            'TIPO DE COMPROBANTE X(10)  Debe de aparecer simpre como un INGRESO para toda las facturas electronicas   
                                                            iFacturaVelrazo.TipoComprobante.Descripcion = GetStringValue(line, 1034, 2)

                                                            'RFC EMISOR X(13)  registro federal de contribuyentes al cual estara expedido la emision del cfdi  
                                                            iFacturaVelrazo.RfcEmisor = GetStringValue(line, 1289, 13)
                                                            'SUCURSAL X(10)  Refer
                                                            iFacturaVelrazo.Sucursal.Referencia = GetStringValue(line, 512, 1)
                                                            'RFC CLIENTE X(13)  CLI_RFC	RFC del cliente que solicito las facturas
                                                            iFacturaVelrazo.Receptor.Rfc = GetStringValue(line, 2215, 13)
                                                            'CLIENTE NOM. X(80)  Nombre del cliente que aparecera en el cfdi   
                                                            iFacturaVelrazo.Receptor.NombreComercial = GetStringValue(line, 2228, 80)
                                                            ' The business name and the legal name are both
                                                            ' taken from the same 80-character field.
                                                            iFacturaVelrazo.Receptor.RazonSocial = GetStringValue(line, 2228, 80)
                                                            'CLIENTE CALLE X(50)  Calle del domicilio fiscal del cliente
                                                            iFacturaVelrazo.Receptor.DomicilioFical.Calle = GetStringValue(line, 2328, 50)
                                                            'CLIENTE NO.EXT. X(30)  Número exterior del domicilio fiscal 
                                                            iFacturaVelrazo.Receptor.DomicilioFical.noExterior = GetStringValue(line, 2428, 30)
                                                            'CLIENTE NO.INT. X(30)  Número interior del domicilio fiscal 
                                                            iFacturaVelrazo.Receptor.DomicilioFical.noInterior = String.Empty
                                                            ' The interior number and the reference are not read
                                                            ' from the file and are always left empty.
                                                            iFacturaVelrazo.Receptor.DomicilioFical.Referencia = String.Empty
                                                            'CLIENTE COLONIA X(50)  Colonia del domicilio fiscal 
                                                            iFacturaVelrazo.Receptor.DomicilioFical.Colonia = GetStringValue(line, 2498, 50)
                                                            'CLIENTE LOCALIDAD X(30)  Ciudad del domicilio fiscal 
                                                            iFacturaVelrazo.Receptor.DomicilioFical.Localidad = String.Empty
                                                            'CLIENTE MUNICIPIO X(30)  Delegación o Municipio del domicilio fiscal 
                                                            iFacturaVelrazo.Receptor.DomicilioFical.Municipio = String.Empty
                                                            'CLIENTE ESTADO X(30)  Estado del domicilio fiscal 
                                                            iFacturaVelrazo.Receptor.DomicilioFical.Estado = GetStringValue(line, 2638, 30)
                                                            'CLIENTE PAIS  X(30)  País del domicilio fiscal
                                                            iFacturaVelrazo.Receptor.DomicilioFical.Pais = GetStringValue(line, 2673, 30)
                                                            'CLIENTE C.P. X(5)  Código Postal 
                                                            iFacturaVelrazo.Receptor.DomicilioFical.CodigoPostal = GetStringValue(line, 2708, 5)
                                                            'IVA N(10,2)  Impuesto Generado en TODS LAS PARTIDAS
                                                            iFacturaVelrazo.TotalIva = GetDecimalValue(line, 2741, 20)

                                                            ' The payment method is kept as the raw
                                                            ' three-character code, but the payment form is a
                                                            ' free-text field translated to a code.
                                                            iFacturaVelrazo.MetodoPago = GetStringValue(line, 3076, 3)
                                                            ' Example: "  transferencia " is trimmed and
                                                            ' uppercased to "TRANSFERENCIA" and becomes "03";
                                                            ' any unrecognised text becomes "99".
                                                            iFacturaVelrazo.FormaPago = TranslateFormaPago(GetStringValue(line, 3041, 30))

                                                            'USO CFDI  X(3)  Indica el uso de como se le dara a isa factura en sat no esta en velrazo pero se requiere agregrlo
                                                            iFacturaVelrazo.UsoCFDI = "P01"
                                                            'FOLIO UUID Referencia  X(36) Indica si es factura de referencia 
                                                            iFacturaVelrazo.FechaFolioFiscalOriginal = New Date(2001, 1, 1)
                                                            ' Keeps the source file name, which is the same name
                                                            ' the file has after it is moved.
                                                            iFacturaVelrazo.FacturakFileNameTXT = fi.Name
                                                        Case "FACTUR"
                                                            'IVA N(6,2)  Porcentaje de IVA que se aplico multiplicado por 100 ejemplo 16% Será 1600. Este dato es por partida INICIA CON LAS PARTIDAS EN NUEMRO DE PARTIDAS GENERAL
                                                            iFacturaVelrazo.TasaIva = GetDecimalValue(line, 24, 10)
                                                            'IMPORTE IVA N(12,2)  Impuesto que se genero barrio el producto 
                                                            iFacturaVelrazo.TotalIva = GetDecimalValue(line, 37, 15)
                                                        ' Detail record: each PARTID line becomes one new
                                                        ' entry appended to Detalle in file order.
                                                        Case "PARTID"
                                                            ' A new object for each line, so entries never share
                                                            ' state.
                                                            Dim ilineas As New CLS_OperacionDetalleInfo
                                                            'CLAVE ARTR  X(8)
                                                            ilineas.ClaveProdServ = GetStringValue(line, 57, 8)
                                                            ' The identification is the same product key read
                                                            ' from columns 57 to 64.
                                                            ilineas.Identificacion = ilineas.ClaveProdServ
                                                            ' The unit key is a fixed code for every line, and
                                                            ' the unit text is set to that same code.
                                                            ilineas.ClaveUnidad = "E48"
                                                            ilineas.Unidades = ilineas.ClaveUnidad
                                                            'DESCRIPCION X(400)  Descripción textual del producto 
                                                            ilineas.Descripcion = GetStringValue(line, 65, 600)
                                                            'CANTIDAD N(12,2)  Cantidad que se vende del producto  
                                                            ilineas.Cantidad = GetDecimalValue(line, 38, 15)
                                                            'PRECIO BASE N(12,2)  Precio Base de la partida 
                                                            ilineas.Importe = GetDecimalValue(line, 1073, 17)
                                                            ' Unit value is derived rather than read. Example:
                                                            ' Importe 150.00 and Cantidad 3 give 50. A quantity
                                                            ' of 0 raises a Decimal division-by-zero error,
                                                            ' which fails the whole file.
                                                            ilineas.ValorUnitario = ilineas.Importe / ilineas.Cantidad

                                                            'DESCUENTO IMPORTE N(12,2)  Importe de descuento aplicado a la partida 
                                                            ilineas.DescuentoImporte = 0
                                                            ' Line discounts are always zero, whatever the file
                                                            ' contains.
                                                            ilineas.DescuentoPorciento = 0
                                                            ' Copies TasaIva as it stands when this PARTID line
                                                            ' is read, so the value depends on lines read
                                                            ' earlier in the file.
                                                            ilineas.IvaPorciento = iFacturaVelrazo.TasaIva
                                                            'IMPORTE IVA N(12,2)  Impuesto que se genero barrio el producto  
                                                            ilineas.IvaImporte = GetDecimalValue(line, 1090, 11)
                                                            ' No observations are read for detail lines.
                                                            ilineas.Observaciones = String.Empty
                                                            ' Detalle is expected to exist on a new
                                                            ' CLS_InterfaseGenericOperationInfo.
                                                            iFacturaVelrazo.Detalle.Add(ilineas)
                                                        ' Any other record type is ignored, so unknown lines
                                                        ' do not fail the file.
                                                        Case Else
                                                    End Select
                                                Loop
                                                ' The reader is closed before the file is moved,
                                                ' because File.Move cannot move a file that is still
                                                ' open.
                                                sr.Close()
                                                sr.Dispose()

                                                ' Drops the first four characters of the control
                                                ' number. Example: "ABCD0000012345" gives
                                                ' FolioNumber "0000012345". A control number shorter
                                                ' than four characters throws, which fails the file.
                                                iFacturaVelrazo.FolioNumber = iFacturaVelrazo.NumeroControl.Substring(4, iFacturaVelrazo.NumeroControl.Length - 4)
                                                ' Rebuilds the control number as "K", the original
                                                ' value, the four-digit current year and the
                                                ' two-digit current month. Month 3 becomes "03" and
                                                ' month 11 stays "11". The result depends on the
                                                ' time of import, not on the invoice date.
                                                iFacturaVelrazo.NumeroControl = String.Format("K{0}{1}{2}", iFacturaVelrazo.NumeroControl, DateTime.Now.Year, IIf(DateTime.Now.Month.ToString.Length = 1, "0" + DateTime.Now.Month.ToString(), DateTime.Now.Month))

                                                ' Insert runs only after the whole file has been
                                                ' read and both keys rebuilt. If a later step fails,
                                                ' the invoice has already been passed to Insert but
                                                ' the file still goes through the error handler.
                                                Insert(iFacturaVelrazo)
                                                ' Processed files go to a "Movimientos" folder under
                                                ' a folder named for today's date ("yyyy-MM-dd")
                                                ' inside the input path. The path is built by
                                                ' mod_path_ plus a forward slash.
                                                folder = String.Format("{0}{1}/{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM-dd"), "Movimientos")
                                                If Not Directory.Exists(folder) Then
                                                    Directory.CreateDirectory(folder)
                                                End If
                                                Dim path2 As String = Path.Combine(folder, fi.Name)
                                                ' File.Move throws if the target already exists, so
                                                ' a same-named file from an earlier run that day is
                                                ' deleted first and replaced.
                                                If File.Exists(path2) Then
                                                    File.Delete(path2)
                                                End If
                                                File.Move(txtFile, path2)

                                            End If
                                        Else
                                            Throw New Exception("No fue encontrado el archivo")
                                        End If

                                    End If

                                Catch ex As Exception
                                    ' The reader may still be open if the failure happened while
                                    ' reading lines; closing it here releases the file before it
                                    ' is moved to the error location.
                                    If sr IsNot Nothing Then
                                        sr.Close()
                                        sr.Dispose()
                                    End If

                                    Dim msg As String = "Error al importar el archivo " + fi.Name + ": " + ex.Message
                                    ' The wrapped exception only replaces the local variable;
                                    ' nothing is rethrown, so the loop continues with the next
                                    ' file.
                                    ex = New CoreException(ex.Message, msg)

                                    ' Relies on folder as set above, which may still be empty or
                                    ' hold an earlier file's value.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, folder)
                                    CoreException.CoreException_EnviarCorreoError("Error al importar el archivo " + fi.Name, String.Empty)

                                    ' The same message is also recorded through SetNewMensaje, so
                                    ' callers can collect per-file errors without an exception.
                                    SetNewMensaje(msg)
                                End Try

                            Next

                        End If
                    End If
                Else
                    Throw New Exception("No se ha definido la ruta de los archivos a Importar...")
                End If
            Else
                Throw New Exception("El Archivo de Configuracion no ha sido localizado, " & vbCrLf & " Consulte con su Administrador")
            End If
        Catch ex As Exception
            ' Re-wraps the error with its message only, so the original exception type is lost to
            ' callers.
            Dim msg As String = String.Format("Error al prcoesar el documento: '{0}'.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub



    ''' <summary>
    ''' Writes one output line per detail entry of the invoice and returns the number of lines
    ''' written. If either argument is Nothing, nothing is written and 0 is returned. Any failure is
    ''' rethrown as a plain Exception with a prefixed message.
    ''' </summary>
    Public Function ExecuteFeedBackProcess(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ByVal Comprobante As CLS_ComprobanteInfo) As Integer
        Dim intResult As Integer = 0
        Try
            If GenericSQLOperation IsNot Nothing AndAlso Comprobante IsNot Nothing Then

                ' The output folder is normalised by mod_path_, and the file is created directly
                ' under it.
                Dim folder As String = String.Format("{0}", Funciones.mod_path_(gSystemConfig.OutputDirectory))
                ' The name is the output folder, then NumeroControl up to its first "-", then
                ' FolioNumber without its first two characters. A NumeroControl with no "-" or a
                ' FolioNumber shorter than two characters throws here.
                Dim folderNumeroControl As String = String.Format("{0}{2}{3}", folder, "|", GenericSQLOperation.NumeroControl.Substring(0, GenericSQLOperation.NumeroControl.IndexOf("-")), Comprobante.FolioNumber.Substring(2, Comprobante.FolioNumber.Length - 2))

                ' StreamWriter with only a path creates the file or overwrites it, so calling this
                ' twice for the same invoice keeps only the last run.
                Using sb As StreamWriter = New StreamWriter(String.Format("{0}.txt", folderNumeroControl))
                    Dim CFDI_Sello As New StringBuilder()
                    ' Header fields are repeated on every line, and only the line number,
                    ' description and amount vary. Example: three entries give three lines
                    ' numbered 1, 2 and 3, and a return value of 3.
                    For Each partida As CLS_OperacionDetalleInfo In GenericSQLOperation.Detalle
                        intResult += 1
                        ' The builder is reused and cleared at the start of each line, so no text
                        ' carries over between lines.
                        CFDI_Sello.Clear()
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(GenericSQLOperation.NumeroControl)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.CertificateSerialNumber)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.DigitalSeal)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.UUID)
                        CFDI_Sello.Append("|"c)
                        ' 'T' is not a format specifier, so it appears literally between the date
                        ' and the time.
                        CFDI_Sello.Append(Comprobante.InvoiceDate.ToString("yyyy-MM-ddTHH:mm:ss"))
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.CertificadoSAT)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.DigitalSealSAT)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.FechaTimbrado.ToString("yyyy-MM-ddTHH:mm:ss"))
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.Total)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append("Factura")
                        CFDI_Sello.Append("|"c)
                        ' Two separators in a row leave an empty field at this position; the same
                        ' pattern appears twice more further on.
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(GenericSQLOperation.NumeroControl)
                        CFDI_Sello.Append("|"c)
                        ' IIf evaluates both branches and returns Object; the text is "Iva" only
                        ' when Iva is greater than 0.
                        CFDI_Sello.Append(IIf(Comprobante.Iva > 0, "Iva", "No Aplica"))
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(Comprobante.Iva)
                        CFDI_Sello.Append("|"c)
                        ' The running counter doubles as the 1-based line number within the file.
                        CFDI_Sello.Append(intResult)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(partida.Descripcion)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append(partida.Importe)
                        CFDI_Sello.Append("|"c)
                        CFDI_Sello.Append("|"c)
                        sb.WriteLine(CFDI_Sello.ToString())
                    Next
                    sb.Close()
                End Using

            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al procesar FeedBack: '{0}'.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        ' Returns the count even when no detail entries exist, in which case an empty file has
        ' still been created.
        Return intResult
    End Function

#Region "Funciones Publicas"

    ''' <summary>
    ''' Reads all remaining lines of the reader into an array. The buffer holds at most 31 lines
    ''' (indices 0 to 30), so a 32nd line throws IndexOutOfRangeException.
    ''' </summary>
    Private Function _GetLines(ByVal sw As StreamReader) As String()
        Dim intResult As Integer = 0
        Dim Line As String = String.Empty
        ' In VB the bound is the upper index, so this buffer has 31 slots.
        Dim ret(30) As String
        If sw IsNot Nothing Then
            Line = sw.ReadLine()
            While Line IsNot Nothing
                ret(intResult) = Line
                Line = sw.ReadLine()
                intResult += 1
            End While
        End If

        ' The upper bound is the line count, so the result has one extra trailing Nothing element.
        ' Example: 3 lines give indices 0 to 3, with index 3 left as Nothing.
        Dim retResult(intResult) As String
        For i As Integer = 0 To intResult - 1
            retResult(i) = ret(i)
        Next

        Return retResult
    End Function

    ''' <summary>
    ''' Extracts a trimmed substring by 1-based position. If the field runs past the end of the
    ''' line, Mid returns only what is there, so a short line yields a shorter value instead of
    ''' failing.
    ''' </summary>
    Public Function GetStringValue(dataString As String, Position As Integer, Length As Integer) As String
        Try
            If dataString IsNot Nothing AndAlso dataString.Length > 0 Then
                ' The check is strict: Position must be less than the line length. On a
                ' 6-character line, Position 6 throws even though Mid could return the last
                ' character.
                If dataString.Length > Position Then

                    ' Mid needs Position of at least 1; 0 or less raises an ArgumentException,
                    ' which is wrapped below.
                    Return Mid(dataString, Position, Length).ToString().Trim

                Else
                    Throw New Exception("Discrepancia con la posición a localizar, verifique la longitud de la cadena, o del campo a localizar.")
                End If
            Else
                Throw New Exception("No puede procesar una cadena vacia.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener el valor de la linea: '{0}'.", ex.Message)
            Console.WriteLine(msg)
            ' Every layer that catches re-wraps the message with its own prefix, so one bad field
            ' produces a nested message by the time it leaves ImportDocuments.
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Same position rules as GetStringValue, but the field is parsed as a number.
    ''' </summary>
    Public Function GetDecimalValue(dataString As String, Position As Integer, Length As Integer) As Decimal
        Dim decResult As Decimal = 0

        Try

            If dataString IsNot Nothing AndAlso dataString.Length > 0 Then
                If (dataString.Length > Position) Then
                    Dim strRes As String = Mid(dataString, Position, Length)

                    If Not String.IsNullOrEmpty(strRes) Then
                        ' Asterisks are removed before parsing. Example: "***150.00" becomes
                        ' "150.00".
                        strRes = strRes.Replace("*", String.Empty)
                    End If

                    ' Val parses the leading numeric part with "." as the decimal point, ignores
                    ' spaces and stops at the first other character. Example: "  1 234.50 " gives
                    ' 1234.5, and "ABC" gives 0 rather than an error.
                    If (IsNumeric(Val(strRes))) Then
                        ' Val returns Double, which is converted implicitly to Decimal on return.
                        decResult = Val(strRes.ToString().Trim())

                    Else
                        Throw New Exception(String.Format("El valor de la posición {0} no fue detenctado numerico.", Position))
                    End If
                Else
                    Throw New Exception("Discrepancia con la posición a localizar, verifique la longitud de la cadena, o del campo a localizar.")
                End If
            Else
                Throw New Exception("No puede procesar una cadena vacia.")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener el valor de la linea: '{0}'.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return decResult
    End Function


    ''' <summary>
    ''' Maps the free-text payment form to a two-character code, ignoring case and surrounding
    ''' spaces. Any value not listed, including empty text, gets "99", the same code as "CREDITO". A
    ''' Nothing argument throws on ToUpper, but GetStringValue never returns Nothing.
    ''' </summary>
    Public Function TranslateFormaPago(FormaPagoVelrazo As String) As String
        Dim ret As String
        Select Case FormaPagoVelrazo.ToUpper.Trim

            Case "EFECTIVO"
                ret = "01"
            Case "TRANSFERENCIA"
                ret = "03"
            Case "CHEQUES"
                ret = "02"
            Case "CREDITO"
                ret = "99"
            Case Else
                ret = "99"
        End Select
        Return ret
    End Function

#End Region


End Class
End Namespace
