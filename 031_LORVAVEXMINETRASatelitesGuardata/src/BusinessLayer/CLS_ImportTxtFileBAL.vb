' Reads pipe-delimited text files of comprobante records into lists of CLS_gMaestraInfo, then
' moves each file it has read into a monthly subfolder of a processed folder. The four import
' methods share one skeleton: open the file with the default encoding, split each line on "|",
' reject lines with too few columns, map columns by fixed index through GetStringValue,
' GetDecimalValue and ParseDate, then close the reader and move the file. They differ in how many
' columns they need and which fields they fill: a basic layout, one that adds discount and VAT
' rate, a cancellation list, and a validating layout. Column 0 and column 24 are never read by any
' of them. ImportTxtFileFibraUno stores the current line in StrData and msgerror, so that
' IntValidation and StringRequiredValidation prefix their error messages with the record that
' failed.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Text

Namespace BusinessLayer
#Region "Interfase"
Public Class CLS_ImportTxtFileBAL
    ''' <summary>
    ''' Raw text of the line ImportTxtFileFibraUno is reading; only that method writes it.
    ''' </summary>
    Private StrData As String = String.Empty
    ''' <summary>
    ''' Set for each line by ImportTxtFileFibraUno to "Fallo el registro: " plus the raw line, and
    ''' put in front of every message thrown by IntValidation and StringRequiredValidation. It
    ''' starts empty and afterwards keeps the text of the last line read.
    ''' </summary>
    Private msgerror As String = String.Empty
    ''' <summary>
    ''' Filled by the constructor only when CONFIG.SystemConnectionString is not blank; otherwise it
    ''' stays Nothing unless a caller sets it.
    ''' </summary>
    Public Property ConnectionString() As String
    Public Sub New()
        If String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) = False Then
            ConnectionString = CONFIG.SystemConnectionString
        End If
    End Sub
    ''' <summary>
    ''' Returns one record per line whose column 1 is exactly 4.0, 3.3 or 3.2; other versions are
    ''' skipped silently. A null or empty FilePath, or a file that does not exist, returns an empty
    ''' list and leaves the disk untouched.
    ''' </summary>
    Public Function ImportTxtFile(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)


        Dim result As New List(Of CLS_gMaestraInfo)

        If Not String.IsNullOrEmpty(FilePath) Then
            ' FullName resolves a relative FilePath against the current directory, so the later
            ' move works on an absolute path.
            Dim OriginalFileInfo As New FileInfo(FilePath)
            Dim CompleteFilePath As String = OriginalFileInfo.FullName
            Dim Reader As StreamReader = Nothing

            Dim lineData = ""

            Try

                If File.Exists(FilePath) Then
                    ' The default encoding of the system is used, so a file saved in a different
                    ' encoding may read accented characters wrongly.
                    Reader = New StreamReader(CompleteFilePath, System.Text.Encoding.Default)

                    If Reader IsNot Nothing Then
                        While (Not Reader.EndOfStream)
                            lineData = Reader.ReadLine()
                            If lineData IsNot Nothing Then
                                ' Column 0 is whatever comes before the first pipe and is never
                                ' read. For a line "|4.0|I|...", columnList(1) is "4.0".
                                Dim columnList As String() = lineData.Split("|")
                                ' At least 26 parts (25 pipes) are needed: 26 - 2 = 24 passes and
                                ' 25 - 2 = 23 throws. The check runs before the version filter, so
                                ' even lines that would be skipped, including blank lines, must
                                ' pass it. One failing line aborts the whole import: nothing is
                                ' returned and the file is not moved.
                                If (columnList.Length - 2 < 24) Then
                                    Throw New Exception("El layout no cuenta con el formato adecuado.")
                                End If
                                ' The comparison is exact and untrimmed, so " 4.0" or "4.00" is
                                ' skipped.
                                If (columnList(1) = "4.0" Or columnList(1) = "3.3" Or columnList(1) = "3.2") Then
                                    Dim item As New CLS_gMaestraInfo()
                                    With item
                                        .Version = GetStringValue(columnList, 1)
                                        .TipoComprobante = GetStringValue(columnList, 2)
                                        .Folio = GetStringValue(columnList, 3)
                                        .Serie = GetStringValue(columnList, 4)
                                        .uuid = GetStringValue(columnList, 5)
                                        .Origen = GetStringValue(columnList, 6)
                                        ' The stamp date must match one of ParseDate's two
                                        ' patterns. A blank or differently formatted value throws
                                        ' and aborts the whole file.
                                        .FechaTimbrado = CDate(ParseDate(GetStringValue(columnList, 7)))
                                        .RazonSocialEmisor = GetStringValue(columnList, 8)
                                        .RazonSocialReceptor = GetStringValue(columnList, 9)
                                        .RFCEmisor = GetStringValue(columnList, 10)
                                        .RFCReceptor = GetStringValue(columnList, 11)
                                        .FechaFacturacion = CDate(ParseDate(GetStringValue(columnList, 12)))
                                        .FormaDePago = GetStringValue(columnList, 13)
                                        .MetodoDePago = GetStringValue(columnList, 14)
                                        .Moneda = GetStringValue(columnList, 15)
                                        ' Amounts have their commas stripped and become 0 when
                                        ' blank. Non-numeric text throws and aborts the file.
                                        .TipoDeCambio = Convert.ToDouble(GetDecimalValue(columnList, 16))
                                        .Subtotal = Convert.ToDouble(GetDecimalValue(columnList, 17))
                                        .Iva = Convert.ToDouble(GetDecimalValue(columnList, 18))
                                        .Total = Convert.ToDouble(GetDecimalValue(columnList, 19))
                                        ' Convert.ToBoolean on a Decimal is True for any nonzero
                                        ' value, so "1" gives True and "0" or blank gives False.
                                        .Cancelado = Convert.ToBoolean(GetDecimalValue(columnList, 20))
                                        .ClaveNomina = GetStringValue(columnList, 21)
                                        .TipoNomina = GetStringValue(columnList, 22)
                                        .PeriodicidadPago = GetStringValue(columnList, 23)
                                    End With
                                    result.Add(item)
                                End If
                            End If
                        End While

                        ' The reader is closed before the move because File.Move fails while the
                        ' reader still holds the file open.
                        Reader.Close()

                        ' The target folder is ProcessedPath plus "\_" followed by the current
                        ' four-digit year and two-digit month, so each month gets its own folder.
                        ' The folder is created if it is missing.
                        ProcessedPath = ProcessedPath & String.Format("\{0}", Format(Now, "_yyyyMM"))
                        If Not Directory.Exists(ProcessedPath) Then
                            Directory.CreateDirectory(ProcessedPath)
                        End If

                        ' File.Move throws if the destination exists, so a previous copy with the
                        ' same name in this month's folder is deleted first. Re-importing a file
                        ' of the same name therefore replaces the earlier copy.
                        Dim ProcessedFullPath As String = Path.Combine(ProcessedPath, OriginalFileInfo.Name)
                        If File.Exists(ProcessedFullPath) Then
                            File.Delete(ProcessedFullPath)
                        End If

                        'Mover el archivo a la carpeta de los procesados
                        File.Move(CompleteFilePath, ProcessedFullPath)

                    End If
                End If
            Catch ex As Exception
                ' The caller receives a new Exception that carries only the original message, not
                ' its type or stack. Records parsed before the failure are not returned.
                Throw New Exception(ex.Message)
            Finally
                ' Close on a reader that is already closed does nothing, so closing it again after
                ' the normal path is harmless.
                If Reader IsNot Nothing Then
                    Reader.Close()
                    Reader.Dispose()
                    Reader = Nothing
                End If
            End Try
        End If
        Return result

    End Function
    ''' <summary>
    ''' Same flow as ImportTxtFile, and it also fills Descuento and a VAT-rate tag.
    ''' </summary>
    Public Function ImportTxtFile2(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)


        Dim result As New List(Of CLS_gMaestraInfo)

        If Not String.IsNullOrEmpty(FilePath) Then
            Dim OriginalFileInfo As New FileInfo(FilePath)
            Dim CompleteFilePath As String = OriginalFileInfo.FullName
            Dim Reader As StreamReader = Nothing

            Dim lineData = ""

            Try


                If File.Exists(FilePath) Then
                    Reader = New StreamReader(CompleteFilePath, System.Text.Encoding.Default)

                    If Reader IsNot Nothing Then
                        While (Not Reader.EndOfStream)
                            lineData = Reader.ReadLine()
                            If lineData IsNot Nothing Then
                                Dim columnList As String() = lineData.Split("|")
                                ' This check still accepts 26 parts, but column 26 is read below.
                                ' An accepted line with exactly 26 parts therefore makes
                                ' GetDecimalValue throw and fails the import, so lines need 27
                                ' parts in practice.
                                If (columnList.Length - 2 < 24) Then
                                    Throw New Exception("El layout no cuenta con el formato adecuado.")
                                End If
                                If (columnList(1) = "4.0" Or columnList(1) = "3.3" Or columnList(1) = "3.2") Then
                                    Dim item As New CLS_gMaestraInfo()
                                    With item
                                        .Version = GetStringValue(columnList, 1)
                                        .TipoComprobante = GetStringValue(columnList, 2)
                                        .Folio = GetStringValue(columnList, 3)
                                        .Serie = GetStringValue(columnList, 4)
                                        .uuid = GetStringValue(columnList, 5)
                                        .Origen = GetStringValue(columnList, 6)
                                        .FechaTimbrado = CDate(ParseDate(GetStringValue(columnList, 7)))
                                        .RazonSocialEmisor = GetStringValue(columnList, 8)
                                        .RazonSocialReceptor = GetStringValue(columnList, 9)
                                        .RFCEmisor = GetStringValue(columnList, 10)
                                        .RFCReceptor = GetStringValue(columnList, 11)
                                        .FechaFacturacion = CDate(ParseDate(GetStringValue(columnList, 12)))
                                        .FormaDePago = GetStringValue(columnList, 13)
                                        .MetodoDePago = GetStringValue(columnList, 14)
                                        .Moneda = GetStringValue(columnList, 15)
                                        .TipoDeCambio = Convert.ToDouble(GetDecimalValue(columnList, 16))
                                        .Subtotal = Convert.ToDouble(GetDecimalValue(columnList, 17))
                                        .Iva = Convert.ToDouble(GetDecimalValue(columnList, 18))
                                        .Total = Convert.ToDouble(GetDecimalValue(columnList, 19))
                                        .Cancelado = Convert.ToBoolean(GetDecimalValue(columnList, 20))
                                        .ClaveNomina = GetStringValue(columnList, 21)
                                        .TipoNomina = GetStringValue(columnList, 22)
                                        .PeriodicidadPago = GetStringValue(columnList, 23)
                                        ' Discount comes from column 25; column 24 is skipped.
                                        .Descuento = Convert.ToDouble(GetDecimalValue(columnList, 25))
                                        ' The rate is kept as a text tag: a column "16" gives
                                        ' "[TasaIVA=16]" and a blank column gives "[TasaIVA=0]".
                                        .Observaciones1 = String.Format("[TasaIVA={0}]", GetDecimalValue(columnList, 26))
                                    End With
                                    result.Add(item)
                                End If
                            End If
                        End While

                        Reader.Close()

                        ProcessedPath = ProcessedPath & String.Format("\{0}", Format(Now, "_yyyyMM"))
                        If Not Directory.Exists(ProcessedPath) Then
                            Directory.CreateDirectory(ProcessedPath)
                        End If

                        Dim ProcessedFullPath As String = Path.Combine(ProcessedPath, OriginalFileInfo.Name)
                        If File.Exists(ProcessedFullPath) Then
                            File.Delete(ProcessedFullPath)
                        End If

                        'Mover el archivo a la carpeta de los procesados
                        File.Move(CompleteFilePath, ProcessedFullPath)

                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            Finally
                ' The reader is also closed here when an exception left it open, which releases
                ' the file before the caller sees the error.
                If Reader IsNot Nothing Then Reader.Close()
            End Try
        End If
        Return result

    End Function
    ''' <summary>
    ''' Builds one record per line with no version filter, keeping uuid, cancelled flag, issuer RFC
    ''' and an optional cancellation date.
    ''' </summary>
    Public Function ImportTxtFileCancelUUIS(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)


        Dim result As New List(Of CLS_gMaestraInfo)

        If Not String.IsNullOrEmpty(FilePath) Then
            Dim OriginalFileInfo As New FileInfo(FilePath)
            Dim CompleteFilePath As String = OriginalFileInfo.FullName
            Dim Reader As StreamReader = Nothing



            Try
                If File.Exists(FilePath) Then
                    Reader = New StreamReader(CompleteFilePath, System.Text.Encoding.Default)
                    If Reader IsNot Nothing Then
                        While (Not Reader.EndOfStream)
                            Dim lineData = Reader.ReadLine()
                            If lineData IsNot Nothing Then
                                Dim columnList As String() = lineData.Split("|")
                                ' At least 6 parts are needed: "|uuid|1|RFC|date|" splits into "",
                                ' uuid, 1, RFC, date and "", which is 6 parts, and 6 - 2 = 4
                                ' passes.
                                If (columnList.Length - 2 < 4) Then
                                    Throw New Exception("El layout no cuenta con el formato adecuado.")
                                End If
                                Dim sUuid = GetStringValue(columnList, 1)
                                Dim item As New CLS_gMaestraInfo()
                                With item
                                    .uuid = GetStringValue(columnList, 1)
                                    ' Any nonzero value in column 2 marks the record as cancelled;
                                    ' blank gives False.
                                    .Cancelado = Convert.ToBoolean(GetDecimalValue(columnList, 2))
                                    ' A blank value or one that is not a date leaves
                                    ' FechaCancelacion unset. IsDate accepts more forms than
                                    ' ParseDate's two patterns, so a value like a date without a
                                    ' time passes here and then makes ParseDate throw, which
                                    ' aborts the file.
                                    If Not String.IsNullOrEmpty(GetStringValue(columnList, 4)) And IsDate(GetStringValue(columnList, 4)) Then
                                        .FechaCancelacion = ParseDate(GetStringValue(columnList, 4))
                                    End If
                                    ' The issuer RFC is column 3, after the cancellation flag,
                                    ' which is a different position from the full layouts.
                                    .RFCEmisor = GetStringValue(columnList, 3)
                                End With
                                Dim ss As String = GetStringValue(columnList, 3)
                                ss = GetStringValue(columnList, 3).ToString()
                                result.Add(item)
                            End If

                        End While

                        Reader.Close()

                        ProcessedPath = ProcessedPath & String.Format("\{0}", Format(Now, "_yyyyMM"))
                        If Not Directory.Exists(ProcessedPath) Then
                            Directory.CreateDirectory(ProcessedPath)
                        End If

                        Dim ProcessedFullPath As String = Path.Combine(ProcessedPath, OriginalFileInfo.Name)
                        If File.Exists(ProcessedFullPath) Then
                            File.Delete(ProcessedFullPath)
                        End If

                        'Mover el archivo a la carpeta de los procesados
                        File.Move(CompleteFilePath, ProcessedFullPath)

                    End If
                End If
            Catch ex As Exception
                ' Layout, number and date errors from every line all arrive here and are rethrown
                ' with this fixed prefix in front of the message.
                Throw New Exception("error de uuid GetStringValue(HeaderData, 1) " + ex.Message)

            Finally
                If Reader IsNot Nothing Then Reader.Close()
            End Try

        End If
        Return result

    End Function

    ''' <summary>
    ''' Returns the trimmed text at Position. Every failure, including a negative Position or one at
    ''' or past the array length, is rethrown once with the
    ''' "CLS_GenericSQLInterfaseDAO.GetStringValue: " prefix and also written to the console.
    ''' </summary>
    Public Function GetStringValue(DataArray As String(), Position As Integer) As String
        Try
            If (DataArray IsNot Nothing AndAlso DataArray.Length > 0) Then
                ' Valid positions run from 0 to Length - 1; a split with 26 parts allows 0 through
                ' 25.
                If (DataArray.Length > Position) Then
                    Return DataArray(Position).ToString().Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' Exceptions thrown just above are caught here too, so every message leaving this
            ' method carries the prefix exactly once.
            Dim ErrorMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function

    ''' <summary>
    ''' Commas are removed as thousands separators before Val, so "1,234.50" gives 1234.50. Blank
    ''' gives 0, and text that is not a number, such as "12abc", raises.
    ''' </summary>
    Public Function GetDecimalValue(DataArray As String(), Position As Integer) As Decimal
        Try
            If (DataArray IsNot Nothing AndAlso DataArray.Length > 0) Then
                If (DataArray.Length > Position) Then
                    ' Split never yields Nothing, so the value is at worst an empty string.
                    Dim value As String = DataArray(Position)

                    If Not String.IsNullOrEmpty(value) Then
                        value = value.Replace(",", "")
                    End If

                    ' The whitespace test comes first so that a blank column becomes 0 instead of
                    ' failing IsNumeric.
                    If String.IsNullOrWhiteSpace(value) OrElse IsNumeric(value) Then
                        ' Val always uses '.' as the decimal point and returns a Double, so digits
                        ' beyond roughly 15 significant figures are lost before CDec.
                        Return CDec(Val(value.ToString.Trim))
                    Else
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            ' Same wrapping as GetStringValue, using the GetDecimalValue prefix.
            Dim ErrorMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function

    ''' <summary>
    ''' Tries "yyyyMMdd HH:mm:ss" first and then "yyyy-MM-dd HH:mm:ss", and returns the first match
    ''' as a boxed DateTime. Callers use CDate or assign it directly. Both patterns require the time
    ''' part, so a date-only value is rejected.
    ''' </summary>
    Public Function ParseDate(ByVal value As String) As Object
        Dim Resultado As Object
        Dim Formatos As String() = New String() {"yyyyMMdd HH:mm:ss", "yyyy-MM-dd HH:mm:ss"}
        For Each Formato In Formatos
            Try
                ' The provider Nothing means the current culture. A failure from a pattern
                ' mismatch or a null value is swallowed, and the next pattern is tried.
                Resultado = DateTime.ParseExact(value.Trim, Formato.Trim, Nothing)
            Catch ex As Exception
                Continue For
            End Try
            Return Resultado
        Next
        ' This is reached only when neither pattern matched, including for null or blank input.
        Throw New Exception("Ha ocurrido un error al transformar la fecha")
    End Function

    ''' <summary>
    ''' Reads a 46-part layout and validates and truncates each field. A record that fails
    ''' validation is written to an error log and left out of the result, rather than aborting the
    ''' file. Only layout, reading and moving errors abort the import.
    ''' </summary>
    Public Function ImportTxtFileFibraUno(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)
        Dim result As New List(Of CLS_gMaestraInfo)
        If Not String.IsNullOrEmpty(FilePath) Then
            Dim OriginalFileInfo As New FileInfo(FilePath)
            Dim CompleteFilePath As String = OriginalFileInfo.FullName
            Dim Reader As StreamReader = Nothing
            Dim ErrorLog As String = String.Empty
            Try
                If File.Exists(FilePath) Then
                    Reader = New StreamReader(CompleteFilePath, System.Text.Encoding.Default)

                    If Reader IsNot Nothing Then
                        While (Not Reader.EndOfStream)
                            ' The field is set before any parsing, so every validator message for
                            ' this line starts with "Fallo el registro: " followed by the raw
                            ' line.
                            StrData = Reader.ReadLine()
                            msgerror = "Fallo el registro: " & StrData & " " & vbCrLf
                            If StrData IsNot Nothing Then
                                Dim columnList As String() = StrData.Split("|")
                                ' At least 46 parts are needed (46 - 2 = 44). This check sits
                                ' outside the per-record handler, so a short line aborts the whole
                                ' file, and the message includes the line.
                                If (columnList.Length - 2 < 44) Then
                                    Throw New Exception(msgerror & "El layout no cuenta con el formato adecuado.")
                                End If
                                If (columnList(1) = "4.0" Or columnList(1) = "3.3" Or columnList(1) = "3.2") Then
                                    Dim item As New CLS_gMaestraInfo()
                                    With item

                                        ' The UUID is truncated to 50 characters and set before
                                        ' the per-record Try, so the error-log entry at the
                                        ' handler can name it. It stays "" when column 5 is blank.
                                        .uuid = ""
                                        If (Not String.IsNullOrEmpty(GetStringValue(columnList, 5))) Then
                                            .uuid = StringRequiredValidation(GetStringValue(columnList, 5), 50, True, 0, "UUID")
                                        End If
                                        ' Any exception from here through column 44 is logged
                                        ' against this record, and the record is skipped.
                                        Try
                                            If (Not String.IsNullOrEmpty(GetStringValue(columnList, 5))) Then
                                                Try
                                                    .FechaTimbrado = CDate(ParseDate(GetStringValue(columnList, 7)))
                                                Catch ex As Exception
                                                    'la mayoria de los que van con UUID no llevan fecha de timbrado, entonces se deja nula       
                                                End Try
                                            Else
                                                ' With no UUID, a stamp date counts as an error for
                                                ' the record.
                                                If Not String.IsNullOrEmpty(GetStringValue(columnList, 7)) Then
                                                    Throw New FieldAccessException("Error comprobante sin UUID pero con Fecha de Timbrado, revisar información del archivo")
                                                End If
                                                If Not String.IsNullOrEmpty(GetStringValue(columnList, 5)) Then
                                                    Throw New FieldAccessException("Error comprobante Con UUID pero sin Fecha de Timbrado, revisar información del archivo")
                                                End If
                                            End If
                                            .Version = StringRequiredValidation(GetStringValue(columnList, 1), 10, True, 0, "Version")
                                            ' Position 2 makes StringRequiredValidation accept
                                            ' only ingreso, egreso, traslado, pago or nomina, in
                                            ' any case: "Ingreso" passes and "I" is rejected.
                                            .TipoComprobante = StringRequiredValidation(GetStringValue(columnList, 2), 40, True, 2, "TipoComprobante")
                                            ' The limit is the raw length of the column, which is
                                            ' never shorter than the trimmed value, so Folio is
                                            ' only required, never truncated.
                                            .Folio = StringRequiredValidation(GetStringValue(columnList, 3), columnList(3).Length, True, 0, "Folio")
                                            ' An optional field: a blank Serie is kept as "", and
                                            ' longer values are cut to 10 characters.
                                            .Serie = StringRequiredValidation(GetStringValue(columnList, 4), 10, False)
                                            .Origen = StringRequiredValidation(GetStringValue(columnList, 6), 50, True, 0, "Origen")
                                            .RazonSocialEmisor = StringRequiredValidation(GetStringValue(columnList, 8), 250, True, 0, "RazonSocialEmisor")
                                            .RazonSocialReceptor = StringRequiredValidation(GetStringValue(columnList, 9), 250, True, 0, "RazonSocialReceptor")
                                            .RFCEmisor = StringRequiredValidation(GetStringValue(columnList, 10), 13, True, 0, "RFCEmisor")
                                            .RFCReceptor = StringRequiredValidation(GetStringValue(columnList, 11), 13, True, 0, "RFCReceptor")
                                            ' The billing date is required; a value that matches
                                            ' neither ParseDate pattern logs and skips the record.
                                            .FechaFacturacion = CDate(ParseDate(GetStringValue(columnList, 12)))
                                            ' Payment form is optional: it starts as "" and is
                                            ' only validated and truncated when present.
                                            .FormaDePago = ""
                                            If (Not String.IsNullOrEmpty(GetStringValue(columnList, 13))) Then
                                                .FormaDePago = StringRequiredValidation(GetStringValue(columnList, 13), 50, True, 0, "FormaDePago")
                                            End If
                                            .MetodoDePago = StringRequiredValidation(GetStringValue(columnList, 14), 50, True, 0, "MetodoDePago")
                                            .Moneda = StringRequiredValidation(GetStringValue(columnList, 15), 30, True, 0, "Moneda")
                                            ' The Decimal is turned into text for IntValidation.
                                            ' Because a blank column is already 0, the required
                                            ' flag never fires here, but a negative amount such as
                                            ' "-5.00" is rejected and the record skipped.
                                            .TipoDeCambio = CDbl(IntValidation(GetDecimalValue(columnList, 16), True, "TipoDeCambio"))
                                            .Subtotal = CDbl(IntValidation(GetDecimalValue(columnList, 17), True, "SubTotal"))
                                            .Iva = CDbl(IntValidation(GetDecimalValue(columnList, 18), True, "Iva"))
                                            .Total = CDbl(IntValidation(GetDecimalValue(columnList, 19), True, "Total"))
                                            ' Any nonzero value means cancelled.
                                            .Cancelado = Convert.ToBoolean(GetDecimalValue(columnList, 20))
                                            .ClaveNomina = StringRequiredValidation(GetStringValue(columnList, 21), 50, False)
                                            .TipoNomina = StringRequiredValidation(GetStringValue(columnList, 22), 50, False)
                                            .PeriodicidadPago = StringRequiredValidation(GetStringValue(columnList, 23), 50, False)
                                            ' Observation fields come from columns 25 to 34, are
                                            ' optional, and are cut to 50 characters.
                                            .Observaciones1 = StringRequiredValidation(GetStringValue(columnList, 25), 50, False)
                                            .Observaciones2 = StringRequiredValidation(GetStringValue(columnList, 26), 50, False)
                                            .Observaciones3 = StringRequiredValidation(GetStringValue(columnList, 27), 50, False)
                                            .Observaciones4 = StringRequiredValidation(GetStringValue(columnList, 28), 50, False)
                                            .Observaciones5 = StringRequiredValidation(GetStringValue(columnList, 29), 50, False)
                                            .Observaciones6 = StringRequiredValidation(GetStringValue(columnList, 30), 50, False)
                                            .Observaciones7 = StringRequiredValidation(GetStringValue(columnList, 31), 50, False)
                                            .Observaciones8 = StringRequiredValidation(GetStringValue(columnList, 32), 50, False)
                                            .Observaciones9 = StringRequiredValidation(GetStringValue(columnList, 33), 50, False)
                                            .Observaciones10 = StringRequiredValidation(GetStringValue(columnList, 34), 50, False)
                                            ' The extra numeric fields are the trimmed raw text of
                                            ' columns 35 to 44. A blank column passes; otherwise
                                            ' the value must be numeric and between 0 and the
                                            ' upper bound, and it is stored as the text
                                            ' IntValidation returns.
                                            .ExtraNumerico1 = IntValidation(GetStringValue(columnList, 35), False)
                                            .ExtraNumerico2 = IntValidation(GetStringValue(columnList, 36), False)
                                            .ExtraNumerico3 = IntValidation(GetStringValue(columnList, 37), False)
                                            .ExtraNumerico4 = IntValidation(GetStringValue(columnList, 38), False)
                                            .ExtraNumerico5 = IntValidation(GetStringValue(columnList, 39), False)
                                            .ExtraNumerico6 = IntValidation(GetStringValue(columnList, 40), False)
                                            .ExtraNumerico7 = IntValidation(GetStringValue(columnList, 41), False)
                                            .ExtraNumerico8 = IntValidation(GetStringValue(columnList, 42), False)
                                            .ExtraNumerico9 = IntValidation(GetStringValue(columnList, 43), False)
                                            .ExtraNumerico10 = IntValidation(GetStringValue(columnList, 44), False)

                                        Catch ex As Exception
                                            ' Each entry is a newline, the UUID (empty when
                                            ' absent), a space and the message. Continue While
                                            ' skips result.Add, so the record is dropped.
                                            ErrorLog = String.Format("{0}{1}{2}", ErrorLog, vbCrLf, .uuid & " " & ex.Message)
                                            Continue While
                                        End Try
                                    End With
                                    result.Add(item)
                                End If
                            End If
                        End While
                        ' Written only when at least one record failed, to Temp under the current
                        ' directory, named after the file plus day, hour, minute and second
                        ' without padding: day 5 at 9:07:03 gives "5973". The source file is still
                        ' moved afterwards.
                        If Not String.IsNullOrEmpty(ErrorLog) Then
                            CLS_FileAccess.WriteTextFile(System.IO.Path.Combine(Environment.CurrentDirectory, "Temp", String.Format("{0}_Error_{1}{2}{3}{4}.txt", OriginalFileInfo.Name, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second)), ErrorLog)
                        End If
                        Reader.Close()

                        ProcessedPath = ProcessedPath & String.Format("\{0}", Format(Now, "_yyyyMM"))
                        If Not Directory.Exists(ProcessedPath) Then
                            Directory.CreateDirectory(ProcessedPath)
                        End If

                        Dim ProcessedFullPath As String = Path.Combine(ProcessedPath, OriginalFileInfo.Name)
                        If File.Exists(ProcessedFullPath) Then
                            File.Delete(ProcessedFullPath)
                        End If

                        'Mover el archivo a la carpeta de los procesados
                        File.Move(CompleteFilePath, ProcessedFullPath)

                    End If
                End If
            Catch ex As Exception
                ' Only errors that abort the whole file arrive here; records parsed before the
                ' failure are not returned.
                Throw New Exception(ex.Message)
            Finally
                If Reader IsNot Nothing Then Reader.Close()
            End Try
        End If
        Return result

    End Function

    ''' <summary>
    ''' Despite the name, decimals are accepted: "12.5" passes and is returned unchanged, "-1" and
    ''' "abc" throw. The input text is returned as given, so callers receive the same string they
    ''' passed in.
    ''' </summary>
    Public Function IntValidation(ByVal value As String, ByVal EsObligatorio As Boolean, Optional ByVal name As String = "") As String
        If String.IsNullOrWhiteSpace(value) = False Then
            If Not IsNumeric(value) Then
                Throw New Exception(msgerror & "Los campos extra numéricos sólo permiten números")
            ElseIf (CDbl(value) < 0 Or CDbl(value) > 999999999999999999.99) Then
                Throw New Exception(msgerror & "Los campos extra numéricos deben estar en el rango de 0 a 999999999999999999.99")
            End If
            Return value
        Else
            ' A blank required value throws with the field name; a blank optional value is
            ' returned unchanged.
            If EsObligatorio Then
                Throw New Exception(msgerror & "El campo " & name & " no debe estar vacio")
            End If
            Return value
        End If
    End Function
    ''' <summary>
    ''' Has no declared return type, so it returns Object. The length arrives as a String and
    ''' becomes a Short in StringLenghtValidation, so a limit above 32767 fails that conversion.
    ''' name is used only in the empty-field message.
    ''' </summary>
    Public Function StringRequiredValidation(value As String, length As String, EsObligatorio As Boolean, Optional ByVal position As Integer = 0, Optional ByVal name As String = "")
        If String.IsNullOrWhiteSpace(value) = False Then
            ' Only the TipoComprobante caller passes 2; every other caller passes 0 or omits it,
            ' which skips this whitelist.
            If (position = 2) Then
                Select Case value.ToLower
                    Case "ingreso" : Exit Select
                    Case "egreso" : Exit Select
                    Case "traslado" : Exit Select
                    Case "pago" : Exit Select
                    Case "nomina" : Exit Select
                    Case Else
                        Throw New Exception(msgerror & "Los tipos de comprobantes permitidos son ingreso,egreso,traslado,pago,nomina")
                End Select
            End If

            ' Non-blank values are returned truncated to the limit; they are never rejected for
            ' being too long.
            Return StringLenghtValidation(value, length)
        Else
            If EsObligatorio Then
                Throw New Exception(msgerror & "El campo " & name & " no debe estar vacio")
            End If
            Return value
        End If
    End Function
    ''' <summary>
    ''' Keeps the first lenght characters, so "ABCDEFGHIJKLMNO" with 13 gives "ABCDEFGHIJKLM";
    ''' values that are not longer than the limit are returned as they are.
    ''' </summary>
    Public Function StringLenghtValidation(value As String, lenght As Short) As String
        If value.Length > lenght Then
            Return value.Substring(0, lenght)
        Else
            Return value
        End If
    End Function
End Class
#End Region
End Namespace
