' Imports pipe-delimited "*.in" files from the configured input folder and turns their lines into
' operations that are passed to Insert, then moves each processed file into a dated history
' folder. ImportDocuments reads a file one line at a time, and the first field of each line
' selects the record type. Header, receiver, delivery, detail and totals records fill one
' CLS_InterfaseGenericOperationInfo in turn. A totals record (27) closes that operation, calls
' Insert on it and starts a fresh one. A type 20 record switches later receiver and totals records
' to a second column layout for the rest of that file. A failure in one file is reported and
' processing moves to the next file, while configuration or listing failures abort the whole run.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace DataLayer.Interfaces
    Partial Public Class CLS_MelvaTra2012DAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Precondition: gSystemConfig must be loaded and must have a non-empty InputDirectory.
        ''' Otherwise an exception is thrown, caught by the outer handler and rethrown with the
        ''' history-move message.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig Is Nothing Then
                    Throw New Exception("No se pudieron cargar las configuraciones del catálogo")
                End If

                If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Throw New Exception("No se ha especificado el directorio de importación")
                End If

                Dim outDirectory As String = String.Empty
                ' Only files directly in the input folder are listed, not files in its subfolders.
                Dim files() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.in")
                If files IsNot Nothing Then
                    If files.Length > 0 Then
                        For Each currentFile As String In files
                            'Obtener el archivo
                            Dim fileRenteno As String = currentFile
                            ' fi supplies the extension check, the full path to open and move, and
                            ' the bare Name used for the history file, FacturakFileNameTXT and
                            ' error messages.
                            Dim fi As New IO.FileInfo(fileRenteno)

                            ' Declared outside the inner Try so that the Catch can close the
                            ' reader when parsing or Insert throws partway through the file.
                            Dim myStreamReader As IO.StreamReader = Nothing
                            Dim operacion As EntityObjects.CLS_InterfaseGenericOperationInfo

                            'Validar la terminación del archivo Facturak
                            Try
                                ' The comparison ignores case, so a file ending in .IN is
                                ' processed too. Files whose extension is not .in fall through
                                ' without being read, moved or reported.
                                If String.Compare(fi.Extension, ".in", True) = 0 Then
                                    Dim facturakFileName As String = fi.FullName

                                    'Validar si el archivo existe
                                    If IO.File.Exists(facturakFileName) = False Then
                                        ' The file can disappear between the listing and this
                                        ' point. Throwing here sends it through the per-file error
                                        ' path instead of stopping the batch.
                                        Throw New Exception("El archivo no existe")
                                    End If

                                    'Realizar la carga del archivo
                                    myStreamReader = New IO.StreamReader(facturakFileName, System.Text.Encoding.UTF8)

                                    'Validar si el archivo se levanto
                                    If myStreamReader Is Nothing Then
                                        Exit Try
                                    End If

                                    'Realizar la iteracion
                                    Dim rowLine As String = String.Empty
                                    Dim fields() As String
                                    ' Starts at 0 for each file. A 20 record sets it to 1 and
                                    ' nothing resets it, so every later 23 and 27 record in that
                                    ' file uses the second layout.
                                    Dim tipoDocOld As Integer = 0
                                    operacion = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                    ' Each line is one record whose first pipe-separated field is
                                    ' its code. For example, a line starting "25|2|" is a detail
                                    ' line with quantity 2.
                                    While (myStreamReader.EndOfStream = False)
                                        rowLine = myStreamReader.ReadLine
                                        fields = rowLine.Split("|"c)

                                        If Not rowLine Is Nothing Then
                                            ' Lines whose code matches no Case are ignored and
                                            ' leave the current operation unchanged.
                                            Select Case GetStringValue(fields, 0)
                                                Case "20"
                                                    ' A 20 record carries no data of its own; it only
                                                    ' selects the layout used by later 23 and 27
                                                    ' records.
                                                    tipoDocOld = 1
                                                Case "21"
                                                    ' Header layout 21 fixes the branch to 1. Field 3
                                                    ' equal to "F2012" (exact case) yields series F and
                                                    ' type Factura; anything else yields an empty series
                                                    ' and Remisión. Field 2 is the payment form and
                                                    ' field 4 the control number.
                                                    operacion.Sucursal.Id = 1
                                                    operacion.FolioSerie = IIf(GetStringValue(fields, 3) = "F2012", "F", "")
                                                    operacion.FormaPago = GetStringValue(fields, 2)
                                                    operacion.TipoComprobante.Descripcion = IIf(GetStringValue(fields, 3) = "F2012", "Factura", "Remisión")
                                                    operacion.NumeroControl = GetStringValue(fields, 4)
                                                    operacion.Observaciones2 = GetStringValue(fields, 5)
                                                    operacion.Observaciones3 = GetStringValue(fields, 6)
                                                Case "22"
                                                    ' Header layout 22 uses other columns. The
                                                    ' series/type code is in field 6 and is upper-cased
                                                    ' first, so "f2012" also yields Factura. The control
                                                    ' number comes from field 3, and payment terms,
                                                    ' method and account come from fields 5, 7 and 9.
                                                    operacion.Sucursal.Id = 1
                                                    operacion.FolioSerie = IIf(GetStringValue(fields, 6).ToUpper = "F2012", "F", "")
                                                    operacion.FormaPago = GetStringValue(fields, 4)
                                                    operacion.CondicionesPago = GetStringValue(fields, 5)
                                                    operacion.MetodoPago = GetStringValue(fields, 7)
                                                    operacion.NumCtaPago = GetStringValue(fields, 9)
                                                    operacion.TipoComprobante.Descripcion = IIf(GetStringValue(fields, 6).ToUpper = "F2012", "Factura", "Remisión")
                                                    operacion.NumeroControl = GetStringValue(fields, 3)
                                                Case "23"
                                                    If tipoDocOld = 0 Then
                                                        ' First receiver layout: the name in field 1 fills
                                                        ' both trade and legal name, the address is in
                                                        ' fields 2–9 and the RFC in field 10. Fields 11 and
                                                        ' 12 overwrite any payment method and account set
                                                        ' earlier by a 22 header.
                                                        operacion.Receptor.NombreComercial = GetStringValue(fields, 1)
                                                        operacion.Receptor.RazonSocial = GetStringValue(fields, 1)
                                                        operacion.Receptor.DomicilioFical.Calle = GetStringValue(fields, 2)
                                                        operacion.Receptor.DomicilioFical.noExterior = GetStringValue(fields, 3)
                                                        operacion.Receptor.DomicilioFical.noInterior = GetStringValue(fields, 4)
                                                        operacion.Receptor.DomicilioFical.Colonia = GetStringValue(fields, 5)
                                                        operacion.Receptor.DomicilioFical.Municipio = GetStringValue(fields, 6)
                                                        operacion.Receptor.DomicilioFical.Estado = GetStringValue(fields, 7)
                                                        operacion.Receptor.DomicilioFical.Pais = GetStringValue(fields, 8)
                                                        operacion.Receptor.DomicilioFical.CodigoPostal = GetStringValue(fields, 9)
                                                        operacion.Receptor.Rfc = GetStringValue(fields, 10)
                                                        operacion.MetodoPago = GetStringValue(fields, 11)
                                                        operacion.NumCtaPago = GetStringValue(fields, 12)
                                                    Else
                                                        ' Layout after a 20 record: the RFC moves to field 1
                                                        ' and the name to field 2. Fields 7 and 8 are not
                                                        ' read, and municipality through postal code come
                                                        ' from fields 9–12.
                                                        operacion.Receptor.NombreComercial = GetStringValue(fields, 2)
                                                        operacion.Receptor.RazonSocial = GetStringValue(fields, 2)
                                                        operacion.Receptor.DomicilioFical.Calle = GetStringValue(fields, 3)
                                                        operacion.Receptor.DomicilioFical.noExterior = GetStringValue(fields, 4)
                                                        operacion.Receptor.DomicilioFical.noInterior = GetStringValue(fields, 5)
                                                        operacion.Receptor.DomicilioFical.Colonia = GetStringValue(fields, 6)
                                                        operacion.Receptor.DomicilioFical.Municipio = GetStringValue(fields, 9)
                                                        operacion.Receptor.DomicilioFical.Estado = GetStringValue(fields, 10)
                                                        operacion.Receptor.DomicilioFical.Pais = GetStringValue(fields, 11)
                                                        operacion.Receptor.DomicilioFical.CodigoPostal = GetStringValue(fields, 12)
                                                        operacion.Receptor.Rfc = GetStringValue(fields, 1)
                                                    End If
                                                Case "24"
                                                    ' The delivery address uses one layout whatever
                                                    ' tipoDocOld is, with the name in field 1 and a
                                                    ' reference in field 10.
                                                    operacion.EntregarA.NombreComercial = GetStringValue(fields, 1)
                                                    operacion.EntregarA.RazonSocial = GetStringValue(fields, 1)
                                                    operacion.EntregarA.DomicilioFical.Calle = GetStringValue(fields, 2)
                                                    operacion.EntregarA.DomicilioFical.noExterior = GetStringValue(fields, 3)
                                                    operacion.EntregarA.DomicilioFical.noInterior = GetStringValue(fields, 4)
                                                    operacion.EntregarA.DomicilioFical.Colonia = GetStringValue(fields, 5)
                                                    operacion.EntregarA.DomicilioFical.Municipio = GetStringValue(fields, 6)
                                                    operacion.EntregarA.DomicilioFical.Estado = GetStringValue(fields, 7)
                                                    operacion.EntregarA.DomicilioFical.Pais = GetStringValue(fields, 8)
                                                    operacion.EntregarA.DomicilioFical.CodigoPostal = GetStringValue(fields, 9)
                                                    operacion.EntregarA.DomicilioFical.Referencia = GetStringValue(fields, 10)
                                                Case "25"
                                                    ' Each 25 or 26 record appends a new line item, so
                                                    ' items keep file order and repeated lines stay
                                                    ' separate entries.
                                                    Dim conceptoDetalle As New CLS_OperacionDetalleInfo
                                                    conceptoDetalle.Cantidad = GetDecimalValue(fields, 1)
                                                    conceptoDetalle.Unidades = GetStringValue(fields, 2)
                                                    conceptoDetalle.Descripcion = GetStringValue(fields, 3)
                                                    conceptoDetalle.Observaciones = GetStringValue(fields, 4)
                                                    conceptoDetalle.ValorUnitario = GetDecimalValue(fields, 5)
                                                    conceptoDetalle.DescuentoImporte = GetDecimalValue(fields, 6)
                                                    conceptoDetalle.DescuentoPorciento = GetDecimalValue(fields, 7)
                                                    conceptoDetalle.ValorUnitario = GetDecimalValue(fields, 8)
                                                    conceptoDetalle.Importe = GetDecimalValue(fields, 9)
                                                    operacion.Detalle.Add(conceptoDetalle)
                                                Case "26"
                                                    ' Detail layout 26 takes the description from field
                                                    ' 4, observations from field 10, unit value from
                                                    ' field 5 and amount from field 6. Field 3 and the
                                                    ' discount columns are not read.
                                                    Dim conceptoDetalle As New CLS_OperacionDetalleInfo
                                                    conceptoDetalle.Cantidad = GetDecimalValue(fields, 1)
                                                    conceptoDetalle.Unidades = GetStringValue(fields, 2)
                                                    conceptoDetalle.Descripcion = GetStringValue(fields, 4)
                                                    conceptoDetalle.Observaciones = GetStringValue(fields, 10)
                                                    conceptoDetalle.ValorUnitario = GetDecimalValue(fields, 5)
                                                    conceptoDetalle.Importe = GetDecimalValue(fields, 6)
                                                    operacion.Detalle.Add(conceptoDetalle)
                                                Case "27"
                                                    ' First totals layout. Any currency code other than
                                                    ' exactly "MXP", including an empty one, is stored
                                                    ' as USD.
                                                    If tipoDocOld = 0 Then
                                                        operacion.Subtotal = GetDecimalValue(fields, 1)
                                                        operacion.TasaIva = GetDecimalValue(fields, 3)
                                                        operacion.TotalIva = GetDecimalValue(fields, 4)
                                                        operacion.DescuentoImporte = GetDecimalValue(fields, 5)
                                                        operacion.TotalImporte = GetDecimalValue(fields, 6)
                                                        operacion.Paridad = GetDecimalValue(fields, 8)
                                                        operacion.Moneda = IIf(GetStringValue(fields, 9) = "MXP", "MXP", "USD")
                                                        operacion.Observaciones1 = GetStringValue(fields, 10)
                                                        ' Every inserted operation is marked non-editable
                                                        ' and tagged with the source file name, whichever
                                                        ' layout it used.
                                                        operacion.esEditable = False
                                                        operacion.FacturakFileNameTXT = fi.Name
                                                    Else
                                                        ' Second totals layout reads VAT from fields 15/16,
                                                        ' the total from 23, the rate from 24 and the
                                                        ' currency from 25. Discount and Observaciones1 are
                                                        ' left unset.
                                                        operacion.Subtotal = GetDecimalValue(fields, 1)
                                                        operacion.TasaIva = GetDecimalValue(fields, 15)
                                                        operacion.TotalIva = GetDecimalValue(fields, 16)
                                                        operacion.TotalImporte = GetDecimalValue(fields, 23)
                                                        operacion.Paridad = GetDecimalValue(fields, 24)
                                                        operacion.Moneda = IIf(GetStringValue(fields, 25) = "MXP", "MXP", "USD")
                                                        operacion.esEditable = False
                                                        operacion.FacturakFileNameTXT = fi.Name
                                                    End If

                                                    'Segmento para realizar el procesamiento de importacion
                                                    Insert(operacion)

                                                    ' A 27 record ends a document. A new object is
                                                    ' started after Insert so the next header does not
                                                    ' inherit the previous receiver, items or totals.
                                                    ' Records after the last 27 in a file are never
                                                    ' inserted.
                                                    operacion = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                                    Exit Select
                                            End Select
                                        End If
                                    End While

                                    'Cerrar el archivo
                                    myStreamReader.Close()
                                    ' The reader is released before the move because moving a file
                                    ' that is still open for reading fails on Windows.
                                    myStreamReader.Dispose()

                                    'Una vez que se realiza el procesamiento del archivo entoces se mueve a la carpeta historico
                                    outDirectory = String.Format("{0}Historico\{1}\{2}", PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "dd.MM.yyyy"), "F")
                                    If (System.IO.Directory.Exists(outDirectory) = False) Then
                                        System.IO.Directory.CreateDirectory(outDirectory)
                                    End If

                                    Dim outFileName As String = System.IO.Path.Combine(outDirectory, fi.Name)
                                    ' File.Move throws if the target already exists. A file of the
                                    ' same name already moved that day is therefore deleted and
                                    ' replaced.
                                    If System.IO.File.Exists(outFileName) = True Then
                                        System.IO.File.Delete(outFileName)
                                    End If

                                    System.IO.File.Move(facturakFileName, outFileName)
                                End If
                            Catch ex As Exception
                                ' The reader is still Nothing when the failure happened before
                                ' opening, for example at the missing-file check.
                                If myStreamReader IsNot Nothing Then
                                    myStreamReader.Close()
                                    myStreamReader.Dispose()
                                End If

                                Dim msg As String = "No se pudo procesar el archivo [" & fi.Name & "] " & ex.Message
                                ex = New CoreException(ex.Message, msg)
                                ' If the failure came before the history path was built,
                                ' outDirectory still holds the previous file's path, or is empty
                                ' if no file has reached that step.
                                CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, outDirectory)
                                CoreException.CoreException_EnviarCorreoError("No se pudo procesar el archivo [" & fi.Name, String.Empty)
                                ' The error is recorded and the loop goes on with the next file.
                                ' If one of these reporting calls throws, the exception escapes to
                                ' the outer handler and the remaining files are not processed.
                                SetNewMensaje(msg)
                            End Try
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Reached for configuration errors, a failed directory listing, or an exception
                ' from the per-file error handling. The message is printed and rethrown as a plain
                ' Exception, so the original exception type is lost.
                Dim mensaje As String = String.Format("No se pudeo moverArchivos a historico . {0}", ex.Message)
                Console.WriteLine(mensaje)

                Throw New Exception(mensaje)
            End Try
        End Sub

        ''' <summary>
        ''' Consumes everything left in the reader and splits it on '|' only, so line breaks stay
        ''' inside fields. Returns Nothing when no reader is given.
        ''' </summary>
        Private Function getDetailByIndex(reader As IO.StreamReader) As String()
            Dim retVal() As String = Nothing

            If reader IsNot Nothing Then
                Dim Datos As String = reader.ReadToEnd
                If Datos IsNot Nothing Then
                    retVal = Datos.Split("|"c)
                End If
            End If

            Return retVal
        End Function

    End Class
End Namespace
