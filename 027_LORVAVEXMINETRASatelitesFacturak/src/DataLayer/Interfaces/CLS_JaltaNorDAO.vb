' Imports invoice text files from the configured input directory into the data layer. Each file
' whose name matches FA*.txt is read line by line as pipe-delimited records. The first field of a
' record picks which part of a pending document object the remaining fields fill. A DTotales
' record closes that document, hands it to Insert and starts a fresh one, so one file can carry
' several documents in sequence. A file that is read through is moved to a dated subfolder. A
' failing file is passed to error helpers without stopping the others, while configuration errors
' are rethrown with a prefix.
Imports System.IO
Imports System.Text
Imports CFDLib
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA
Namespace DataLayer.Interfaces
Partial Public Class CLS_JaltaNorDAO
    Inherits CLS_GenericSQLInterfaseDAO

    Public Sub ImportDocuments()
        Dim fi As FileInfo
        Dim myFacturakFile As StreamReader
        ' Set only after a file has been read to the end, so inside the Catch it holds the folder
        ' computed for the latest file that got that far, or String.Empty if no file has yet.
        Dim currentErrorDirectory As String

        Try
            If gSystemConfig IsNot Nothing Then
                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    currentErrorDirectory = String.Empty
                    Dim currentInputFile As String
                    Dim listFileName As String()
                    ' A three-character extension in a search pattern can also match longer
                    ' extensions such as .txtx, which is why the extension is checked again
                    ' exactly below.
                    listFileName = Directory.GetFiles(gSystemConfig.InputDirectory, "FA*.txt")
                    If listFileName IsNot Nothing Then
                        If listFileName.Length > 0 Then
                            ' Each file gets its own Try, so a failure in one file is recorded and
                            ' the loop continues with the next file.
                            For Each currentInputFile In listFileName
                                fi = New FileInfo(currentInputFile)
                                ' Reset per file so the Catch never closes the reader left over
                                ' from the previous file.
                                myFacturakFile = Nothing
                                Try
                                    If String.Compare(fi.Extension, ".txt", True) = 0 Then
                                        Dim fullName As String = fi.FullName
                                        If File.Exists(fullName) Then
                                            myFacturakFile = New StreamReader(fullName, Encoding.UTF8)
                                            If myFacturakFile IsNot Nothing Then
                                                Dim ActualDataRow As String = String.Empty
                                                Dim cadenas() As String
                                                ' Accumulates fields across several lines until a
                                                ' DTotales record arrives; records after the last
                                                ' DTotales in a file are never inserted.
                                                Dim objDocumentoData As New CLS_InterfaseGenericOperationInfo
                                                Dim objDetalle As CLS_OperacionDetalleInfo
                                                Do Until myFacturakFile.EndOfStream
                                                    ActualDataRow = myFacturakFile.ReadLine
                                                    ' Field 0 is the record tag and the data fields
                                                    ' start at index 1, e.g. "DPartida|2|..." gives tag
                                                    ' DPartida and Cantidad read from index 1.
                                                    cadenas = ActualDataRow.Split("|")
                                                    If ActualDataRow IsNot Nothing Then
                                                        Dim paramName As String = GetStringValue(cadenas, 0)
                                                        ' Tags not listed here are skipped without error, so
                                                        ' blank lines or unknown records do not stop the
                                                        ' import.
                                                        Select Case paramName
                                                            Case "HFactura"
                                                                objDocumentoData.Sucursal.Id = 1
                                                                ' Column 3 equal to "Ingreso" gives series A and
                                                                ' type Ingreso; any other value, including an empty
                                                                ' one, gives series B and type Egreso.
                                                                objDocumentoData.FolioSerie = IIf(GetStringValue(cadenas, 3) = "Ingreso", "A", "B")
                                                                objDocumentoData.FormaPago = GetStringValue(cadenas, 2)
                                                                objDocumentoData.TipoComprobante.Descripcion = IIf(GetStringValue(cadenas, 3) = "Ingreso", "Ingreso", "Egreso")
                                                                objDocumentoData.NumeroControl = GetStringValue(cadenas, 4)
                                                                objDocumentoData.Observaciones1 = GetStringValue(cadenas, 5)
                                                                objDocumentoData.Observaciones2 = GetStringValue(cadenas, 6)

                                                            Case "DCliente"
                                                                ' Column 1 fills both the commercial and legal name;
                                                                ' columns 2 to 9 fill the address, 10 the RFC and 11
                                                                ' the client key.
                                                                objDocumentoData.Receptor.NombreComercial = GetStringValue(cadenas, 1)
                                                                objDocumentoData.Receptor.RazonSocial = GetStringValue(cadenas, 1)
                                                                objDocumentoData.Receptor.DomicilioFical.Calle = GetStringValue(cadenas, 2)
                                                                objDocumentoData.Receptor.DomicilioFical.noExterior = GetStringValue(cadenas, 3)
                                                                objDocumentoData.Receptor.DomicilioFical.noInterior = GetStringValue(cadenas, 4)
                                                                objDocumentoData.Receptor.DomicilioFical.Colonia = GetStringValue(cadenas, 5)
                                                                objDocumentoData.Receptor.DomicilioFical.Municipio = GetStringValue(cadenas, 6)
                                                                objDocumentoData.Receptor.DomicilioFical.Estado = GetStringValue(cadenas, 7)
                                                                objDocumentoData.Receptor.DomicilioFical.Pais = GetStringValue(cadenas, 8)
                                                                objDocumentoData.Receptor.DomicilioFical.CodigoPostal = GetStringValue(cadenas, 9)
                                                                objDocumentoData.Receptor.Rfc = GetStringValue(cadenas, 10)
                                                                objDocumentoData.Receptor.ClaveCliente = GetStringValue(cadenas, 11)

                                                            Case "DCliente2"

                                                                ' Same column layout as DCliente for columns 1 to 9,
                                                                ' but column 10 is read as the address reference and
                                                                ' there is no RFC or client key.
                                                                objDocumentoData.EntregarA.NombreComercial = GetStringValue(cadenas, 1)
                                                                objDocumentoData.EntregarA.RazonSocial = GetStringValue(cadenas, 1)
                                                                objDocumentoData.EntregarA.DomicilioFical.Calle = GetStringValue(cadenas, 2)
                                                                objDocumentoData.EntregarA.DomicilioFical.noExterior = GetStringValue(cadenas, 3)
                                                                objDocumentoData.EntregarA.DomicilioFical.noInterior = GetStringValue(cadenas, 4)
                                                                objDocumentoData.EntregarA.DomicilioFical.Colonia = GetStringValue(cadenas, 5)
                                                                objDocumentoData.EntregarA.DomicilioFical.Municipio = GetStringValue(cadenas, 6)
                                                                objDocumentoData.EntregarA.DomicilioFical.Estado = GetStringValue(cadenas, 7)
                                                                objDocumentoData.EntregarA.DomicilioFical.Pais = GetStringValue(cadenas, 8)
                                                                objDocumentoData.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(cadenas, 9)
                                                                objDocumentoData.EntregarA.DomicilioFical.Referencia = GetStringValue(cadenas, 10)

                                                            Case "DPartida"
                                                                ' A new detail object for every line, so each entry
                                                                ' added to Detalle is a separate instance.
                                                                objDetalle = New CLS_OperacionDetalleInfo
                                                                objDetalle.Cantidad = GetDecimalValue(cadenas, 1)
                                                                objDetalle.Descripcion = GetStringValue(cadenas, 2)
                                                                objDetalle.Observaciones = GetStringValue(cadenas, 3)
                                                                objDetalle.ValorUnitario = GetDecimalValue(cadenas, 4)
                                                                objDetalle.DescuentoImporte = GetDecimalValue(cadenas, 5)
                                                                objDetalle.DescuentoPorciento = GetDecimalValue(cadenas, 6)
                                                                ' Column 7 is assigned after column 4 to the same
                                                                ' ValorUnitario property, so the value from column 7
                                                                ' is the one that remains.
                                                                objDetalle.ValorUnitario = GetDecimalValue(cadenas, 7)
                                                                objDetalle.Importe = GetDecimalValue(cadenas, 8)
                                                                objDocumentoData.Detalle.Add(objDetalle)

                                                            Case "DTotales"
                                                                ' DTotales ends the current document; columns 2 and
                                                                ' 7 are not read.
                                                                objDocumentoData.Subtotal = GetDecimalValue(cadenas, 1)
                                                                objDocumentoData.TasaIva = GetDecimalValue(cadenas, 3)
                                                                objDocumentoData.TotalIva = GetDecimalValue(cadenas, 4)
                                                                objDocumentoData.DescuentoImporte = GetDecimalValue(cadenas, 5)
                                                                objDocumentoData.TotalImporte = GetDecimalValue(cadenas, 6)
                                                                objDocumentoData.Paridad = GetDecimalValue(cadenas, 8)
                                                                ' Only the exact text "USD" keeps USD; any other
                                                                ' value, including an empty column, yields MXN.
                                                                objDocumentoData.Moneda = IIf(GetStringValue(cadenas, 9) = "USD", "USD", "MXN")
                                                                ' Replaces the Observaciones1 value that HFactura
                                                                ' took from its column 5.
                                                                objDocumentoData.Observaciones1 = GetStringValue(cadenas, 10)
                                                                objDocumentoData.esEditable = False
                                                                objDocumentoData.FacturakFileNameTXT = fi.Name
                                                                ' Documents inserted here stay inserted even if a
                                                                ' later line of the same file fails and the file
                                                                ' goes to error handling.
                                                                Insert(objDocumentoData)
                                                                ' A fresh object is needed so the next document in
                                                                ' the file does not reuse the Detalle list or fields
                                                                ' of the one just inserted.
                                                                objDocumentoData = New CLS_InterfaseGenericOperationInfo

                                                        End Select
                                                    End If
                                                Loop

                                                ' The reader must be closed before File.Move,
                                                ' because the open handle would keep the file
                                                ' locked.
                                                myFacturakFile.Close()
                                                myFacturakFile.Dispose()
                                                ' The path is built from the input directory as
                                                ' returned by Funciones.mod_path_, then Err, today's
                                                ' date formatted yyyy-MM-dd, then
                                                ' IMPORTADOS-PROCESAR, so all files processed on the
                                                ' same day share one folder.
                                                currentErrorDirectory = String.Format("{0}Err\{1}\IMPORTADOS-PROCESAR\", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM-dd"), "A")
                                                If Not Directory.Exists(currentErrorDirectory) Then
                                                    Directory.CreateDirectory(currentErrorDirectory)
                                                End If
                                                Dim destinationFileName As String = Path.Combine(currentErrorDirectory, fi.Name)
                                                ' File.Move throws when the destination exists, so
                                                ' an earlier file with the same name is deleted
                                                ' first and a re-import replaces it.
                                                If File.Exists(destinationFileName) Then
                                                    File.Delete(destinationFileName)
                                                End If
                                                File.Move(fullName, destinationFileName)
                                            End If
                                        Else
                                            ' Reached when the file disappears between the
                                            ' directory listing and this check.
                                            Throw New Exception("No existe el archivo.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' The reader is still Nothing if the failure happened before
                                    ' the file was opened, and closing it here releases the lock
                                    ' before the file is handed to the move helper.
                                    If myFacturakFile IsNot Nothing Then
                                        myFacturakFile.Close()
                                        myFacturakFile.Dispose()
                                    End If

                                    Dim sMsg As String = "Error: " & fi.Name & " - " & ex.Message
                                    ex = New CoreException(ex.Message, sMsg)
                                    ' Receives the value of currentErrorDirectory from the latest
                                    ' completed file, or String.Empty if no file has completed yet
                                    ' in this run.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, currentErrorDirectory)
                                    CoreException.CoreException_EnviarCorreoError("Error: " & fi.Name, String.Empty)
                                    ' Records the message, and the For Each then goes on with the
                                    ' next file.
                                    SetNewMensaje(sMsg)
                                End Try
                            Next
                        End If
                    End If

                Else
                    Throw New Exception("El directorio de entrada no ha sido definido.")
                End If
            Else
                Throw New Exception("No hay parámetros de configuración en el sistema.")
            End If
        Catch ex As Exception
            ' Configuration failures and any error outside the per-file handler end up here; a new
            ' Exception is thrown with the "ouch:" prefix, so callers see only the message and not
            ' the original exception type or stack trace.
            Dim sMsg As String = String.Format("ouch:{0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Reads everything that remains in the stream as one string and splits it only on pipes, so a
    ''' line break does not separate fields and the last field of one line joins the first field of
    ''' the next. It returns Nothing when the reader is Nothing.
    ''' </summary>
    Private Function GetStringArrayTXT(ByVal myFacturakFile As StreamReader) As String()
        Dim allContent As String
        Dim result As String() = Nothing
        If myFacturakFile IsNot Nothing Then
            allContent = myFacturakFile.ReadToEnd
            If allContent IsNot Nothing Then
                result = allContent.Split("|")
            End If
        End If
        Return result
    End Function
End Class

End Namespace
