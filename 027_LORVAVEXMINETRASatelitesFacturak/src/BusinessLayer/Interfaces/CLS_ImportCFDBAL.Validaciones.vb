' Helpers for the CFD import: two functions convert accented letters and a few symbols to HTML
' entity text and back, and a third swaps one entity for a fixed marker. SetVerificationStatus
' records each validation step's outcome on a DataRow and appends user messages. Step 0 clears the
' previous results, so it is expected before steps 1–8 and 777 are recorded again. Certificate
' lookup resolves a certificate number to a .cer file cached under TempPath, downloading it over
' FTP only when no cached copy exists, and returns it as Base64. GetSelloDigitaltrimCR strips the
' line breaks from such Base64 text.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Entities
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports System.IO
Imports System.Xml
Imports DevExpress.Spreadsheet
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports LORVAVEX.EVRERA.BusinessLayer
Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL

#Region "Validaciones"

    ''' <summary>
    ''' Borra caracteres especiales
    ''' </summary>
    ''' <param name="OriginalString">Original String</param>
    ''' <returns>String limpio</returns>

    Public Function ReplaceSpecialCharacters(ByVal OriginalString As String) As String
        ' "&#10;" is stripped first and "|" is dropped outright, so neither can be restored by
        ' ReplaceSpecialCharacters2. Adding a pair here means adding its reverse there.
        Return OriginalString.Replace("&#10;", String.Empty) _
                           .Replace("á", "&aacute;") _
                           .Replace("é", "&eacute;") _
                           .Replace("í", "&iacute;") _
                           .Replace("ó", "&oacute;") _
                           .Replace("ú", "&uacute;") _
                           .Replace("Á", "&Aacute;") _
                           .Replace("É", "&Eacute;") _
                           .Replace("Í", "&Iacute;") _
                           .Replace("Ó", "&Oacute;") _
                           .Replace("Ú", "&Uacute;") _
                           .Replace("ñ", "&ntilde;") _
                           .Replace("Ñ", "&Ntilde;") _
                           .Replace("ü", "&uuml;") _
                           .Replace("Ü", "&Uuml;") _
                           .Replace("°", "&deg;") _
                           .Replace("$", "&#36;") _
                           .Replace("º", "&ordm;") _
                           .Replace("´", "&#180;") _
                           .Replace("|", String.Empty) _
                           .Replace("‘", "&#145;") _
                           .Replace("’", "&#146;") _
                           .Replace("•", "&#149;") _
                           .Replace("·", "&middot;") _
                           .Replace("&#250;", "&uacute;") _
                           .Replace("&#243;", "&oacute;") _
                           .Replace("&#193;", "&Aacute;")
    End Function

    ''' <summary>
    ''' Función que conteste caracteres especiales
    ''' </summary>
    ''' <remarks>Se creo para poder reemplazar caracteres especiales por caracteres especiales</remarks>

    Public Function ReplaceSpecialCharacters2(ByVal OriginalString As String) As String
        ' Decodes the entities that ReplaceSpecialCharacters emits, e.g. "Tel&eacute;fono &#36;5"
        ' becomes "Teléfono $5". The forward function never escapes "&", so entity text that was
        ' already in the original input is decoded here as well.
        Return OriginalString.Replace("&aacute;", "á") _
                           .Replace("&eacute;", "é") _
                           .Replace("&iacute;", "í") _
                           .Replace("&oacute;", "ó") _
                           .Replace("&uacute;", "ú") _
                           .Replace("&Aacute;", "Á") _
                           .Replace("&Eacute;", "É") _
                           .Replace("&Iacute;", "Í") _
                           .Replace("&Oacute;", "Ó") _
                           .Replace("&Uacute;", "Ú") _
                           .Replace("&ntilde;", "ñ") _
                           .Replace("&Ntilde;", "Ñ") _
                           .Replace("&uuml;", "ü") _
                           .Replace("&Uuml;", "Ü") _
                           .Replace("&deg;", "°") _
                           .Replace("&#36;", "$") _
                           .Replace("&ordm;", "º") _
                           .Replace("&#180;", "´") _
                           .Replace("&#145;", "‘") _
                           .Replace("&#146;", "’") _
                           .Replace("&#149;", "•") _
                           .Replace("&middot;", "·") _
                           .Replace("&uacute;", "&#250;") _
                           .Replace("&oacute;", "&#243;") _
                           .Replace("&Aacute;", "&#193;")
    End Function

    ''' <summary>
    ''' Remplaza Caracteres no validos en XML
    ''' </summary>
    Public Function ReplaceSpecialCharacters3(ByVal OriginalString As String) As String
        ' Only the "&#13;" entity text is swapped for the fixed marker. A literal carriage return
        ' character is left as it is.
        Return OriginalString.Replace("&#13;", "&\Xq.&")
    End Function

    ''' <summary>
    ''' Pone el mensaje de la validación
    ''' </summary>
    ''' <param name="row">Row</param>
    ''' <param name="Step">Paso de la validación</param>
    ''' <param name="IsValid">Si es válido o no</param>
    ''' <param name="Message">Mensaje para el usuario</param>

    Public Sub SetVerificationStatus(row As DataRow, ByVal [Step] As Int16, ByVal IsValid As Boolean, ByVal Message As String)
        Try
            ' Each step number owns one flag column. Missing columns are skipped without error, so
            ' one routine serves tables with different schemas. An unlisted step number changes no
            ' flag but still appends its message.
            Select Case [Step]
                ' Step 0 resets every flag except ValidoProdServ, and clears the message column.
                ' It runs before the append below, so a message passed with step 0 becomes the
                ' only text left in MensajeImport.
                Case 0
                    If row.Table.Columns.Contains("ValidoPre") Then
                        row("ValidoPre") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("ValidoPAC") Then
                        row("ValidoPAC") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("ValidoProv") Then
                        row("ValidoProv") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("ValidoSAT") Then
                        row("ValidoSAT") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("ValidoDup") Then
                        row("ValidoDup") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("ValidoTPDR") Then
                        row("ValidoTPDR") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("Valido") Then
                        row("Valido") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("ValidoComprobante") Then
                        row("ValidoComprobante") = DBNull.Value
                    End If

                    If row.Table.Columns.Contains("MensajeImport") Then
                        row("MensajeImport") = DBNull.Value
                    End If

                ' Steps 1 to 8 each store one check's Boolean result. Later calls for the same
                ' step overwrite the earlier value.
                Case 1
                    If row.Table.Columns.Contains("ValidoPre") Then
                        row("ValidoPre") = IsValid
                    End If
                Case 2
                    If row.Table.Columns.Contains("ValidoPAC") Then
                        row("ValidoPAC") = IsValid
                    End If
                Case 3
                    If row.Table.Columns.Contains("ValidoProv") Then
                        row("ValidoProv") = IsValid
                    End If
                Case 4
                    If row.Table.Columns.Contains("ValidoSAT") Then
                        row("ValidoSAT") = IsValid
                    End If
                Case 5
                    If row.Table.Columns.Contains("ValidoDup") Then
                        row("ValidoDup") = IsValid
                    End If
                Case 6
                    If row.Table.Columns.Contains("ValidoTPDR") Then
                        row("ValidoTPDR") = IsValid
                    End If
                Case 7
                    If row.Table.Columns.Contains("ValidoProdServ") Then
                        row("ValidoProdServ") = IsValid
                    End If
                Case 8
                    If row.Table.Columns.Contains("ValidoComprobante") Then
                        row("ValidoComprobante") = IsValid
                    End If
                ' 777 sets the overall Valido flag, kept apart from the per-step flags.
                Case 777
                    If row.Table.Columns.Contains("Valido") Then
                        row("Valido") = IsValid
                    End If
            End Select

            ' Messages accumulate in call order, each followed by a newline. For example, two
            ' failing steps leave "msgA" & vbNewLine & "msgB" & vbNewLine. A null or empty message
            ' leaves the column untouched.
            If row.Table.Columns.Contains("MensajeImport") AndAlso Not String.IsNullOrEmpty(Message) Then
                row("MensajeImport") = row("MensajeImport") & String.Format("{0}{1}", Message, vbNewLine)
            End If

            ' Pumps the Windows Forms message loop so the UI can repaint while many rows are
            ' validated. Event handlers may run here, in the middle of this call.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' The new exception carries only the text of the original error, not the original
            ' exception object, so the stack trace of the failure is not kept.
            Dim mensaje As String = String.Format("Error al setar el estado de los comprobantes erroneos. {0}", ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
    End Sub


#Region "OBTENER CERTIFICADO DE BASE64"

    ''' <summary>The issuer's certificate (Base64) by its number, as the SAT publishes it.</summary>
    Private Function GetSelloDigital(ByVal noCertificado As String) As String
        ' Thin wrapper over the cached download. Every call reaches the file system, and it
        ' reaches the network only on a cache miss.
        Return ObtenerCertificadoBase64(noCertificado)
    End Function

    ''' <summary>A seal or certificate (Base64) without the line breaks it was read with.</summary>
    Private Function GetSelloDigitaltrimCR(ByVal Sello As String) As String
        ' CR and LF are removed wherever they occur, not just at the ends, and Trim then drops
        ' outer whitespace. For example, "AB" & vbCrLf & "CD " becomes "ABCD".
        Return Sello.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty).Trim
    End Function

    Private Function ObtenerCertificadoBase64(ByVal noCertificado As String) As String

        Try
            ' A null or empty number skips the lookup. The exception thrown below is caught by
            ' this same Try, so callers only ever see the generic download error.
            If Not String.IsNullOrEmpty(noCertificado) Then
                ' The cache key is the certificate number itself. Once a file with that name
                ' exists in TempPath it is reused on every later call and is never checked against
                ' the remote copy.
                Dim rutaLocal As String = System.IO.Path.Combine(TempPath, String.Format("{0}.cer", noCertificado))
                If Not File.Exists(rutaLocal) Then
                    ' The remote path splits the number into folders of 6, 6, 2, 2 and 2
                    ' characters, followed by the full number. For example, "ABCDEFGHIJKLMNOPQRST"
                    ' maps to "ABCDEF/GHIJKL/MN/OP/QR/ABCDEFGHIJKLMNOPQRST.cer". A number shorter
                    ' than 18 characters makes Substring throw, which ends in the same generic
                    ' error.
                    Dim rutaRemota As String = String.Format("{0}/{1}/{2}/{3}/{4}/{5}.cer",
                        noCertificado.Substring(0, 6),
                        noCertificado.Substring(6, 6),
                        noCertificado.Substring(12, 2),
                        noCertificado.Substring(14, 2),
                        noCertificado.Substring(16, 2),
                        noCertificado)
                    ' The download writes straight to rutaLocal. If it throws, the catch below
                    ' reports failure and nothing is returned.
                    CLS_FTP.DownLoadFile(rutaRemota, rutaLocal, String.Empty, String.Empty)
                End If
                ' A new cryptography component is created on each call. The cached file path is
                ' handed to it, and its result is returned unchanged.
                Dim cripto As New Cryptography.Components.FirebirdCryptography

                Return cripto.GetBase64Certificate(rutaLocal)

            Else
                Throw New Exception("No hay Fecha")
            End If
        Catch ex As Exception
            ' The detailed cause goes only to the console. Callers receive a fixed message with no
            ' inner exception attached, whether the cause was an empty number, a short number, a
            ' download failure or a conversion failure.
            Console.WriteLine(String.Format("Error al descargar el certificado {0}", ex.Message))
            Throw New Exception("No se pudo descargar el certificado")
        End Try
    End Function


#End Region
#End Region


End Class
End Namespace
