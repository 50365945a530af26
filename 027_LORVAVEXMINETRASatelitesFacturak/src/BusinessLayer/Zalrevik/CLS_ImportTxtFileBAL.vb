' Reads delimited text files of invoice records into lists of CLS_gMaestraInfo, then moves each
' fully read file into a dated processed folder. Both import methods follow the same steps. They
' read the lines, split each one on Chr(124), and skip rows whose column 1 is not "E" or "R". They
' fill one record per kept row through GetStringValue and GetDecimalValue, and they move the file
' only after the last line is read. ImportTxtFileBrinoTix also passes each value through the
' validation helpers, which prefix their messages with the current row held in the error_row
' field. Any bad row ends the whole import with an exception, so no partial list is returned and
' the file stays where it was.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Namespace BusinessLayer.Zalrevik
''' <summary>
''' One instance keeps per-row state in cad and error_row while ImportTxtFileBrinoTix runs, so each
''' row overwrites what the previous one left there.
''' </summary>
Public Class CLS_ImportTxtFileBAL

    Dim ConnString As String
    ''' <summary>
    ''' Holds the raw text of the row ImportTxtFileBrinoTix is reading. After the call it keeps the
    ''' last line read.
    ''' </summary>
    Dim cad As String = String.Empty
    ''' <summary>
    ''' Set for each row to "Fila: " plus the row text and a line break. The validation helpers put
    ''' it in front of their messages so the error quotes the row. ImportTxtFile never sets it.
    ''' </summary>
    Dim error_row As String = String.Empty

    Property ConnectionString() As String
        Get
            Return ConnString
        End Get
        Set(ByVal Value As String)
            ConnString = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the global connection string only when it is non-blank. Otherwise ConnectionString
    ''' stays Nothing until a caller sets it.
    ''' </summary>
    Sub New()
        If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub


    ''' <summary>
    ''' Returns an empty list without error when FilePath is empty or names no existing file. Rows
    ''' are read with the system default encoding, and columns 1 to 23 are mapped without length or
    ''' content checks.
    ''' </summary>
    Function ImportTxtFile(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)
        Dim data As List(Of CLS_gMaestraInfo) = New List(Of CLS_gMaestraInfo)

        If Not String.IsNullOrEmpty(FilePath) Then
            Dim fich As System.IO.FileInfo = New System.IO.FileInfo(FilePath)
            Dim Ruta As String = fich.FullName
            Dim SReader As System.IO.StreamReader = Nothing

            Try
                If System.IO.File.Exists(FilePath) Then
                    SReader = New System.IO.StreamReader(Ruta, System.Text.Encoding.Default)

                    If Not SReader Is Nothing Then
                        Do While Not SReader.EndOfStream

                            Dim line As String = SReader.ReadLine

                            If Not line Is Nothing Then

                                ' Column 0 is whatever comes before the first separator and is
                                ' never read, so the data starts at index 1.
                                Dim linedata() As String = line.Split(Chr(124))

                                ' Length - 2 >= 24 means at least 26 columns, which is 25
                                ' separators. A row with only 24 separators has 25 columns and
                                ' throws below, which ends the whole import.
                                If linedata.Length - 2 >= 24 Then


                                    ' A row whose column 1 is anything other than an exact
                                    ' upper-case "E" or "R" is skipped silently. That same marker
                                    ' is then stored as Version.
                                    If linedata(1) = "E" Or linedata(1) = "R" Then
                                        Dim gMaestra As New CLS_gMaestraInfo
                                        gMaestra.Version = GetStringValue(linedata, 1)
                                        gMaestra.TipoComprobante = GetStringValue(linedata, 2)
                                        gMaestra.Folio = GetStringValue(linedata, 3)
                                        gMaestra.Serie = GetStringValue(linedata, 4)
                                        gMaestra.uuid = GetStringValue(linedata, 5)
                                        gMaestra.Origen = GetStringValue(linedata, 6)
                                        ' Convert.ToDateTime parses with the current culture, so
                                        ' the date text must match the machine's date settings.
                                        ' There is no fixed format list here.
                                        gMaestra.FechaTimbrado = Convert.ToDateTime(GetStringValue(linedata, 7))
                                        gMaestra.RazonSocialEmisor = GetStringValue(linedata, 8)
                                        gMaestra.RazonSocialReceptor = GetStringValue(linedata, 9)
                                        gMaestra.RFCEmisor = GetStringValue(linedata, 10)
                                        gMaestra.RFCReceptor = GetStringValue(linedata, 11)
                                        gMaestra.FechaFacturacion = Convert.ToDateTime(GetStringValue(linedata, 12))
                                        gMaestra.FormaDePago = GetStringValue(linedata, 13)
                                        gMaestra.MetodoDePago = GetStringValue(linedata, 14)
                                        gMaestra.Moneda = GetStringValue(linedata, 15)
                                        ' GetDecimalValue strips "$" and returns 0 for a blank
                                        ' column. For example, " $1234.50 " becomes " 1234.50 ",
                                        ' passes the parse check, and Val gives 1234.5.
                                        gMaestra.TipoDeCambio = Convert.ToDouble(GetDecimalValue(linedata, 16))
                                        gMaestra.Subtotal = Convert.ToDouble(GetDecimalValue(linedata, 17))
                                        gMaestra.Iva = Convert.ToDouble(GetDecimalValue(linedata, 18))
                                        gMaestra.Total = Convert.ToDouble(GetDecimalValue(linedata, 19))
                                        ' Nonzero gives True and zero gives False. A blank
                                        ' field reads as 0, so it gives False.
                                        gMaestra.Cancelado = Convert.ToBoolean(GetDecimalValue(linedata, 20))
                                        gMaestra.ClaveNomina = GetStringValue(linedata, 21)
                                        gMaestra.TipoNomina = GetStringValue(linedata, 22)
                                        gMaestra.PeriodicidadPago = GetStringValue(linedata, 23)
                                        data.Add(gMaestra)
                                    End If

                                Else
                                    ' Throwing here leaves the loop before the move below, so the
                                    ' file stays in place and the rows already parsed are
                                    ' discarded.
                                    Throw New Exception("Registro incompleto.")
                                End If

                            End If
                        Loop

                        ' Closing here releases the file before it is moved. The second Close in
                        ' the Finally block is then a repeat call on a closed reader.
                        SReader.Close()

                        '' Cambiar los archivos de ruta
                        ProcessedPath = ProcessedPath + String.Format("_{0}", Format(Now, "yyyyMMdd"))
                        ' ProcessedPath now ends in "_" plus today's date as yyyyMMdd, so each
                        ' day's files go to their own folder, created on first use.
                        If Not System.IO.Directory.Exists(ProcessedPath) Then
                            System.IO.Directory.CreateDirectory(ProcessedPath)

                        End If

                        Dim newRuta As String = System.IO.Path.Combine(ProcessedPath, fich.Name)
                        ' File.Move throws if the destination exists, so a same-named file already
                        ' moved that day is deleted and replaced.
                        If System.IO.File.Exists(newRuta) Then
                            System.IO.File.Delete(newRuta)
                        End If
                        System.IO.File.Move(Ruta, newRuta)
                    End If

                End If

            Catch exm As Exception
                ' Only the message text reaches the caller. The original exception type and stack
                ' trace are not passed on.
                Throw New Exception(exm.Message)
            Finally
                If SReader IsNot Nothing Then SReader.Close()
            End Try
        End If
        Return data
    End Function

    ''' <summary>
    ''' Returns the trimmed text at Position. The checks for a null or empty array and for a
    ''' Position at or past the end throw inside the Try. Its own Catch writes the message to the
    ''' console and rethrows it with the "Error al procesar el archivo" prefix, so callers always
    ''' get one wrapped message.
    ''' </summary>
    Function GetStringValue(DataArray() As String, Position As Integer) As String
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString.Trim
                Else
                    Throw New Exception("Rango de datos incorrecto")
                End If
            Else
                Throw New Exception("Cadena de texto invalida")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al procesar el archivo con el mensaje: {0} ", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Removes every "$", then accepts the text only if it is blank or parses as an
    ''' invariant-culture decimal in Float style. That style allows a sign, a decimal point and an
    ''' exponent but no thousands separator, so "1,234.50" is rejected and "1e3" gives 1000. The
    ''' Double from Val is converted to Decimal on return, and errors are wrapped as in
    ''' GetStringValue.
    ''' </summary>
    Function GetDecimalValue(DataArray() As String, Position As Integer) As Decimal
        Try
            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then
                If DataArray.Length > Position Then
                    Dim data As String = DataArray(Position)
                    If Not String.IsNullOrEmpty(data) Then
                        data = data.Replace("$", String.Empty)
                    End If
                    Dim parsed As Decimal
                    If String.IsNullOrWhiteSpace(data) OrElse Decimal.TryParse(data.Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, parsed) Then
                        ' Val reads the number always with "." as the decimal separator, and
                        ' yields 0 for empty text.
                        Return Val(data.ToString.Trim())
                    Else
                        ' Position in this message is the zero-based column index.
                        Throw New Exception(String.Format("El {0} registro no es un numero valido, debe verificar la estructura del archivo procesado", Position))
                    End If
                Else
                    Throw New Exception("Rango de datos incorrecto")
                End If
            Else
                Throw New Exception("Cadena de texto invalida")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al procesar el archivo con el mensaje: {0} ", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same read, filter and move steps as ImportTxtFile, but each row needs at least
    ''' 46 columns. Every value passes through the validation helpers, which cut text to field sizes
    ''' and reject missing required values with the row text in the message.
    ''' </summary>
    Function ImportTxtFileBrinoTix(ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String) As List(Of CLS_gMaestraInfo)
        Dim data As List(Of CLS_gMaestraInfo) = New List(Of CLS_gMaestraInfo)

        If Not String.IsNullOrEmpty(FilePath) Then
            Dim fich As System.IO.FileInfo = New System.IO.FileInfo(FilePath)
            Dim Ruta As String = fich.FullName
            Dim SReader As System.IO.StreamReader = Nothing
            Dim linedata() As String

            Try
                If System.IO.File.Exists(FilePath) Then
                    SReader = New System.IO.StreamReader(Ruta, System.Text.Encoding.Default)

                    If Not SReader Is Nothing Then
                        Do While Not SReader.EndOfStream

                            cad = SReader.ReadLine
                            ' Set before any checks so that every helper exception for this row
                            ' can quote it.
                            error_row = "Fila: " & cad & vbCrLf

                            If Not cad Is Nothing Then

                                linedata = cad.Split(Chr(124))

                                ' Length - 2 >= 44 means at least 46 columns, indexes 0 to 45.
                                ' Indexes 0, 24 and 45 are never read.
                                If linedata.Length - 2 >= 44 Then

                                    If linedata(1) = "E" Or linedata(1) = "R" Then
                                        Dim gMaestra As New CLS_gMaestraInfo
                                        gMaestra.Version = StringRequiredValidation(GetStringValue(linedata, 1), 10, True, 0, "Version")
                                        ' Position 2 turns on the content check in
                                        ' StringRequiredValidation, which allows only five type
                                        ' names in any letter case.
                                        gMaestra.TipoComprobante = StringRequiredValidation(GetStringValue(linedata, 2), 40, True, 2, "Tipo de Comprobante")
                                        ' Longer text is cut, not rejected. For example, "1234567"
                                        ' is stored as "123456".
                                        gMaestra.Folio = StringRequiredValidation(GetStringValue(linedata, 3), 6, True, 0, "Folio")
                                        gMaestra.Serie = StringRequiredValidation(GetStringValue(linedata, 4), 10, False)
                                        gMaestra.uuid = StringRequiredValidation(GetStringValue(linedata, 5), 50, True, 0, "UUID")
                                        gMaestra.Origen = StringRequiredValidation(GetStringValue(linedata, 6), 50, True, 0, "Origen")
                                        ' Dates must match one of ParseDate's two exact formats,
                                        ' not the looser culture-based parsing used by
                                        ' ImportTxtFile.
                                        gMaestra.FechaTimbrado = ParseDate(GetStringValue(linedata, 7))
                                        gMaestra.RazonSocialEmisor = StringRequiredValidation(GetStringValue(linedata, 8), 250, True, 0, "Razon social emisor")
                                        gMaestra.RazonSocialReceptor = StringRequiredValidation(GetStringValue(linedata, 9), 250, True, 0, "Razon social receptor")
                                        gMaestra.RFCEmisor = StringRequiredValidation(GetStringValue(linedata, 10), 13, True, 0, "RFC Emisor")
                                        gMaestra.RFCReceptor = StringRequiredValidation(GetStringValue(linedata, 11), 13, True, 0, "RFC Receptor")
                                        gMaestra.FechaFacturacion = ParseDate(GetStringValue(linedata, 12))
                                        gMaestra.FormaDePago = StringRequiredValidation(GetStringValue(linedata, 13), 50, True, 0, "Forma de pago")
                                        gMaestra.MetodoDePago = StringRequiredValidation(GetStringValue(linedata, 14), 50, True, 0, "Metodo de pago")
                                        gMaestra.Moneda = StringRequiredValidation(GetStringValue(linedata, 15), 30, True, 0, "Moneda")
                                        ' GetDecimalValue turns a blank column into 0, which
                                        ' reaches IntValidation as the non-blank string "0". A
                                        ' blank amount therefore passes the required check, while
                                        ' a negative amount fails the range check.
                                        gMaestra.TipoDeCambio = IntValidation(GetDecimalValue(linedata, 16), True, "TipoDeCambio")
                                        gMaestra.Subtotal = IntValidation(GetDecimalValue(linedata, 17), True, "Subtotal")
                                        gMaestra.Iva = IntValidation(GetDecimalValue(linedata, 18), True, "IVA")
                                        gMaestra.Total = IntValidation(GetDecimalValue(linedata, 19), True, "Total")
                                        gMaestra.Cancelado = Convert.ToBoolean(GetDecimalValue(linedata, 20))
                                        gMaestra.ClaveNomina = StringRequiredValidation(GetStringValue(linedata, 21), 50, False)
                                        gMaestra.TipoNomina = StringRequiredValidation(GetStringValue(linedata, 22), 50, False)
                                        gMaestra.PeriodicidadPago = StringRequiredValidation(GetStringValue(linedata, 23), 50, False)
                                        ' Column 24 is skipped. The observations come from columns
                                        ' 25 to 34, each optional and cut to 50 characters.
                                        gMaestra.Observaciones1 = StringRequiredValidation(GetStringValue(linedata, 25), 50, False)
                                        gMaestra.Observaciones2 = StringRequiredValidation(GetStringValue(linedata, 26), 50, False)
                                        gMaestra.Observaciones3 = StringRequiredValidation(GetStringValue(linedata, 27), 50, False)
                                        gMaestra.Observaciones4 = StringRequiredValidation(GetStringValue(linedata, 28), 50, False)
                                        gMaestra.Observaciones5 = StringRequiredValidation(GetStringValue(linedata, 29), 50, False)
                                        gMaestra.Observaciones6 = StringRequiredValidation(GetStringValue(linedata, 30), 50, False)
                                        gMaestra.Observaciones7 = StringRequiredValidation(GetStringValue(linedata, 31), 50, False)
                                        gMaestra.Observaciones8 = StringRequiredValidation(GetStringValue(linedata, 32), 50, False)
                                        gMaestra.Observaciones9 = StringRequiredValidation(GetStringValue(linedata, 33), 50, False)
                                        gMaestra.Observaciones10 = StringRequiredValidation(GetStringValue(linedata, 34), 50, False)
                                        ' Extra numeric fields come through GetStringValue. Unlike
                                        ' columns 16 to 19, a "$" sign here fails
                                        ' the numeric check instead of being stripped.
                                        gMaestra.ExtraNumerico1 = IntValidation(GetStringValue(linedata, 35), False)
                                        gMaestra.ExtraNumerico2 = IntValidation(GetStringValue(linedata, 36), False)
                                        gMaestra.ExtraNumerico3 = IntValidation(GetStringValue(linedata, 37), False)
                                        gMaestra.ExtraNumerico4 = IntValidation(GetStringValue(linedata, 38), False)
                                        gMaestra.ExtraNumerico5 = IntValidation(GetStringValue(linedata, 39), False)
                                        gMaestra.ExtraNumerico6 = IntValidation(GetStringValue(linedata, 40), False)
                                        gMaestra.ExtraNumerico7 = IntValidation(GetStringValue(linedata, 41), False)
                                        gMaestra.ExtraNumerico8 = IntValidation(GetStringValue(linedata, 42), False)
                                        gMaestra.ExtraNumerico9 = IntValidation(GetStringValue(linedata, 43), False)
                                        gMaestra.ExtraNumerico10 = IntValidation(GetStringValue(linedata, 44), False)
                                        data.Add(gMaestra)
                                    End If
                                Else
                                    ' The message starts with error_row, so it quotes the short
                                    ' row.
                                    Throw New Exception(error_row & "Registro incompleto.")
                                End If

                            End If
                        Loop

                        SReader.Close()

                        '' Cambiar los archivos de ruta
                        ProcessedPath = ProcessedPath + String.Format("_{0}", Format(Now, "yyyyMMdd"))
                        If Not System.IO.Directory.Exists(ProcessedPath) Then
                            System.IO.Directory.CreateDirectory(ProcessedPath)

                        End If

                        Dim newRuta As String = System.IO.Path.Combine(ProcessedPath, fich.Name)
                        If System.IO.File.Exists(newRuta) Then
                            System.IO.File.Delete(newRuta)
                        End If
                        System.IO.File.Move(Ruta, newRuta)
                    End If

                End If

            Catch exm As Exception
                Throw New Exception(exm.Message)
            Finally
                If SReader IsNot Nothing Then SReader.Close()
            End Try
        End If
        Return data
    End Function


    ''' <summary>
    ''' Non-blank values come back cut to length characters. A blank value throws only when
    ''' EsObligatorio is True and is otherwise returned as it is, which is usually empty because
    ''' GetStringValue already trimmed it. The return type is not declared, so the result is an
    ''' Object.
    ''' </summary>
    Function StringRequiredValidation(ByVal value As String, ByVal length As String, ByVal EsObligatorio As Boolean, ByVal Optional position As Integer = 0, ByVal Optional name As String = "")
        Dim result As String

        If Not String.IsNullOrWhiteSpace(value) Then

            If position = 2 Then
                Select Case value.ToLower
                    ' An empty Case lets these values pass. The match uses the lower-cased text,
                    ' so "Ingreso" and "INGRESO" both pass, but the original casing is what gets
                    ' stored.
                    Case "egreso", "ingreso", "traslado", "nomina", "peyoraje"
                    Case Else
                        Throw New Exception(error_row & "Elemento requerido con un valor incorrecto")
                End Select
            End If

            ' length arrives as a String and is converted to Short for this call, so it must be
            ' numeric text no greater than 32767.
            result = StringLenghtValidation(value, length)
            Return result
        Else
            If EsObligatorio Then
                Throw New Exception(error_row & "No se encontro una cadena de texto en la columna " & name & ", si es elemento requerido")
            End If
            Return value
        End If

    End Function

    ''' <summary>
    ''' Non-blank input must pass IsNumeric and then lie between 0 and 10^18 inclusive, compared
    ''' numerically, so "-5" is rejected. The same string is returned without parsing. Blank input
    ''' throws only when EsObligatorio is True, and name appears only in that message.
    ''' </summary>
    Function IntValidation(ByVal value As String, ByVal EsObligatorio As Boolean, Optional ByVal name As String = "") As String
        If Not String.IsNullOrWhiteSpace(value) Then
            If Not IsNumeric(value) Then
                Throw New Exception(error_row & "El valor no es numerico")
            End If
            If value < 0 Or value > 1000000000000000000 Then
                Throw New Exception(error_row & "Rango de valores incorrecto")
            End If
            Return value
        Else
            If EsObligatorio Then
                Throw New Exception(error_row & "No se encontro una cadena de texto en la columna " & name & ", si es elemento requerido")
            End If
            Return value
        End If
    End Function

    ''' <summary>
    ''' Keeps the first lenght characters. Strings of that length or shorter are returned as they
    ''' are. Callers pass only non-blank text.
    ''' </summary>
    Function StringLenghtValidation(ByVal value As String, ByVal lenght As Short) As String
        If value.Length > lenght Then
            Return value.Substring(0, lenght)
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Tries each format in order with the current culture, returns on the first exact match and
    ''' ignores each failure. The "/" in "M/d/yyyy" stands for the culture's date separator, so
    ''' under a culture that uses "-" the input needs dashes. Month and day may have one or two
    ''' digits, while "yyyyMMdd" needs exactly eight digits. The result comes back as an Object.
    ''' </summary>
    Function ParseDate(value As String)
        Dim formats = {"M/d/yyyy", "yyyyMMdd"}

        For Each format1 As String In formats
            Try
                Return Date.ParseExact(value.Trim, format1.Trim, Nothing)
            Catch
            End Try
        Next
        ' Unlike the messages from the other validation helpers, this one does not include the row
        ' text.
        Throw New Exception("Formato de fecha incorrecto")
    End Function


End Class


End Namespace
