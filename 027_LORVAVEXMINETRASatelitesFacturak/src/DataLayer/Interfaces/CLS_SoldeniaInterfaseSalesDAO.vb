' Imports sales operations from text files in the configured input directory, one file at a time.
' ImportDocuments lists the matching files and has GetOperationData parse each one into two parts:
' a header hashtable keyed by section and field, and a list of detail items. It maps the header
' into a CLS_InterfaseGenericOperationInfo, moves the file into a destination folder whose name is
' built from the current time, and passes the operation to Insert. A failure in one file is caught
' inside the loop, reported through CoreException and SetNewMensaje, and processing continues with
' the next file. Only failures outside the loop, such as missing configuration or an unreadable
' directory, abort the whole import.
Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.DAOs
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.Funciones

Namespace DataLayer.Interfaces


    Public Class CLS_SoldeniaInterfaseSalesDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Funcion para importar operaciones (Ventas).
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ImportDocuments()

            Try
                ' Both configuration checks run before any file is touched. Throwing here lands in
                ' the outer catch and stops the whole import, not just one file.
                If gSystemConfig Is Nothing Then
                    Throw New Exception(p.a(917001432))
                End If

                If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                    Throw New Exception(p.a(917001501))
                End If

                ' CurrentDestinationFile holds the destination folder path, not a file path, and
                ' it is not reset between files.
                Dim DirFile As String = String.Empty
                Dim CurrentDestinationFile As String = DirFile
                Dim CurrentFiles As String()
                Dim CurrentFile As String
                Dim DirectoryInfoFile As FileInfo
                Dim src As StreamReader = Nothing
                Dim CurrentDestinationPath As String
                Dim ImportHeader As Hashtable
                Dim ImportDetail As List(Of CLS_OperacionDetalleInfo)
                Dim CurrrentOperation As CLS_InterfaseGenericOperationInfo = Nothing

                ' Directory.GetFiles returns an empty array when nothing matches. It throws if the
                ' directory does not exist, and the outer catch turns that into an abort.
                CurrentFiles = Directory.GetFiles(gSystemConfig.InputDirectory, p.a(917379001))

                If CurrentFiles IsNot Nothing Then
                    If CurrentFiles.Length > 0 Then
                        For Each CurrentFile In CurrentFiles
                            DirectoryInfoFile = New FileInfo(CurrentFile)
                            ' Clearing both for each file keeps the catch block from closing the
                            ' previous file's reader. It also keeps Insert from receiving the
                            ' previous file's operation.
                            src = Nothing
                            CurrrentOperation = Nothing

                            Try
                                ' Besides the search pattern, the extension is compared
                                ' case-insensitively, and files that fail this test are skipped
                                ' without any error.
                                If String.Compare(DirectoryInfoFile.Extension, p.a(917378997), True) = 0 Then
                                    Dim DataFile As String = DirectoryInfoFile.FullName

                                    ' The file can disappear between listing and opening. In that
                                    ' case the Else branch throws, so the file goes through the
                                    ' per-file error handling.
                                    If File.Exists(DataFile) Then
                                        src = New StreamReader(DataFile, Encoding.UTF8)

                                        If src IsNot Nothing Then
                                            ImportHeader = New Hashtable
                                            ImportDetail = New List(Of CLS_OperacionDetalleInfo)

                                            ' The hashtable and list are filled in place, and the
                                            ' Integer result is not used.
                                            GetOperationData(src, ImportHeader, ImportDetail)

                                            If ImportHeader IsNot Nothing Then
                                                ' With an empty header no operation object is built,
                                                ' so CurrrentOperation is still Nothing when it
                                                ' reaches Insert.
                                                If ImportHeader.Count > 0 Then

                                                    CurrrentOperation = New CLS_InterfaseGenericOperationInfo

                                                    ' Each header value is an Object fetched by a
                                                    ' section-and-field key. A key absent from the file
                                                    ' yields Nothing instead of an error. Conversion to
                                                    ' each property's type happens on assignment, and a
                                                    ' failed conversion reaches the per-file catch.
                                                    With CurrrentOperation
                                                        'Numero Consecutivo 1 
                                                        .TipoComprobante.Descripcion = ImportHeader(p.a(917378803))

                                                        'Serie/Folio 3
                                                        .FolioSerie = ImportHeader(p.a(917378783))

                                                        'Sucursal 4
                                                        .Sucursal.Id = 1

                                                        'Forma de Pago 5
                                                        .FormaPago = ImportHeader(p.a(917378735))

                                                        'Condiciones de Pago 6
                                                        .CondicionesPago = ImportHeader(p.a(917378741))

                                                        'Metodo de Pago 7
                                                        .MetodoPago = ImportHeader(p.a(917378705))

                                                        'Motivo de Descuento 8
                                                        .MotivoDescuento = String.Empty

                                                        'Moneda 9
                                                        .Moneda = p.a(917098142)

                                                        'Paridad 10
                                                        .Paridad = p.a(917062359)

                                                        'Numero Control 12
                                                        .NumeroControl = ImportHeader(p.a(917378662))

                                                        'Clave Cliente 13
                                                        .Receptor.ClaveCliente = ImportHeader(p.a(917378637))

                                                        'Razon Social 14
                                                        .Receptor.Rfc = ImportHeader(p.a(917378640))
                                                        ' NombreComercial and RazonSocial read the same
                                                        ' header key, so they always receive the same value.
                                                        .Receptor.NombreComercial = ImportHeader(p.a(917378597))
                                                        .Receptor.RazonSocial = ImportHeader(p.a(917378597))
                                                        .Receptor.DomicilioFical.Calle = ImportHeader(p.a(917378574))
                                                        .Receptor.DomicilioFical.noExterior = ImportHeader(p.a(917378581))
                                                        .Receptor.DomicilioFical.noInterior = ImportHeader(p.a(917379579))
                                                        .Receptor.DomicilioFical.Referencia = String.Empty
                                                        .Receptor.DomicilioFical.Colonia = ImportHeader(p.a(917379521))
                                                        .Receptor.DomicilioFical.Localidad = ImportHeader(p.a(917379542))
                                                        ' Localidad and Municipio likewise share one key.
                                                        .Receptor.DomicilioFical.Municipio = ImportHeader(p.a(917379542))
                                                        .Receptor.DomicilioFical.Estado = ImportHeader(p.a(917379517))
                                                        .Receptor.DomicilioFical.Pais = ImportHeader(p.a(917379459))
                                                        .Receptor.DomicilioFical.CodigoPostal = ImportHeader(p.a(917379479))
                                                        .Receptor.Email = ImportHeader(p.a(917379449))

                                                        .EntregarA.NombreComercial = String.Empty
                                                        .EntregarA.RazonSocial = String.Empty
                                                        .EntregarA.DomicilioFical.Calle = String.Empty
                                                        .EntregarA.DomicilioFical.Estado = String.Empty

                                                        'Subtotal 17
                                                        .Subtotal = ImportHeader(p.a(917379407))

                                                        'Descuento 18
                                                        .DescuentoPorciento = 0
                                                        ' Only the discount amount comes from the file; the
                                                        ' discount percentage is fixed at zero.
                                                        .DescuentoImporte = ImportHeader(p.a(917379408))

                                                        'Retenciones: "IVA Ret." 19
                                                        .IvaRetenido = 0

                                                        'Retenciones: "ISR Ret." 19
                                                        .IsrRetenido = 0

                                                        'Iva 20
                                                        .TasaIva = ImportHeader(p.a(917379364))
                                                        .TotalIva = ImportHeader(p.a(917379333))

                                                        'Impuesto Sobre Hospedaje 21
                                                        .ISHPorciento = 0
                                                        .ISHImporte = 0

                                                        'Total
                                                        .TotalImporte = ImportHeader(p.a(917379303))

                                                        ' Estatus 22
                                                        .Estatus = String.Empty

                                                        'Observaciones
                                                        .Observaciones1 = ImportHeader(p.a(917378637))
                                                        ' Observaciones1 reuses the client-key field, so the
                                                        ' client key appears both in Receptor.ClaveCliente
                                                        ' and in the first observation.
                                                        .Observaciones2 = ImportHeader(p.a(917379319))
                                                        .Observaciones3 = String.Empty
                                                        .Observaciones4 = String.Empty
                                                        .Observaciones5 = String.Empty

                                                        'Extras Numericos
                                                        .ExtraNumerico1 = 0
                                                        .ExtraNumerico2 = 0
                                                        .ExtraNumerico3 = 0
                                                        .ExtraNumerico4 = 0
                                                        .ExtraNumerico5 = 0

                                                        ' Propiedades no tomadas en cuenta, establecidos a valores de no usadas (siempre se ocupa para el trabajo y proceso de la factura, se crean en obtalix.sp_InsertarCFDs
                                                        .esEditable = False

                                                        ' IEPS and the remaining text and numeric extras are
                                                        ' fixed. Every imported operation therefore carries
                                                        ' zeros and empty strings for them, whatever the
                                                        ' file says.
                                                        .IepsPorciento = 0
                                                        .IepsImporte = 0

                                                        .ISHPorciento = 0
                                                        .ISHImporte = 0

                                                        ' TxT FILE
                                                        .FacturakFileNameTXT = DirectoryInfoFile.Name()

                                                        'Observaciones
                                                        .Observaciones6 = String.Empty
                                                        .Observaciones7 = String.Empty
                                                        .Observaciones8 = String.Empty
                                                        .Observaciones9 = String.Empty
                                                        .Observaciones10 = String.Empty

                                                        'Extras Numericos
                                                        .ExtraNumerico6 = 0
                                                        .ExtraNumerico7 = 0
                                                        .ExtraNumerico8 = 0
                                                        .ExtraNumerico9 = 0
                                                        .ExtraNumerico10 = 0

                                                        ' Detail items are attached only when the header had
                                                        ' entries. With an empty header the parsed details
                                                        ' are dropped.
                                                        .Detalle = ImportDetail
                                                    End With

                                                End If
                                            End If

                                            'cerramos el archivo de entrada
                                            src.Close()
                                            ' The reader must be closed before the move below,
                                            ' because the StreamReader keeps the file open.
                                            src.Dispose()

                                            'GENERAMOS EL PATH DESTINO
                                            CurrentDestinationFile = String.Format(p.a(917229438), mod_path_(gSystemConfig.InputDirectory), Format(Now, p.a(917029047)), p.a(917076137))

                                            ' The folder name comes from Now, so it can differ
                                            ' between files of one run. CreateDirectory creates
                                            ' it, and any missing parent folders, on first use.
                                            If (Not Directory.Exists(CurrentDestinationFile)) Then
                                                Directory.CreateDirectory(CurrentDestinationFile)
                                            End If

                                            CurrentDestinationPath = Path.Combine(CurrentDestinationFile, DirectoryInfoFile.Name())

                                            ' Para probar si se escribe rapido y no se queada el archivo bloqueado
                                            If (File.Exists(CurrentDestinationPath)) Then
                                                ' File.Move throws when the destination already
                                                ' exists, so an earlier file of the same name in
                                                ' this folder is deleted and replaced.
                                                File.Delete(CurrentDestinationPath)
                                            End If

                                            ' The move happens before Insert. If Insert throws,
                                            ' the source file has already left the input directory
                                            ' when the catch block runs.
                                            File.Move(DataFile, CurrentDestinationPath)

                                            Insert(CurrrentOperation)
                                        End If
                                    Else
                                        Throw New Exception(p.a(917378885))
                                    End If
                                End If
                            Catch ex2 As Exception

                                ' The reader is closed here too, because the exception may have
                                ' left it open, and the file must be released before it is moved
                                ' as an error.
                                If src IsNot Nothing Then
                                    src.Close()
                                    src.Dispose()
                                End If

                                ' The message names the file and the original error. The
                                ' CoreException built from it is not rethrown, so the loop goes on
                                ' to the next file.
                                Dim msg As String = p.a(917378874) & DirectoryInfoFile.Name & p.a(917040645) & ex2.Message
                                ex2 = New CoreException(ex2.Message, msg)

                                ' Only the bare file name and CurrentDestinationFile are passed.
                                ' If the failure came before the destination was computed,
                                ' CurrentDestinationFile still holds the previous file's folder,
                                ' or an empty string for the first file.
                                CoreException.CoreException_MoverArchivosImportacion_AError(DirectoryInfoFile.Name, CurrentDestinationFile)
                                CoreException.CoreException_EnviarCorreoError(p.a(917378874) & DirectoryInfoFile.Name, String.Empty)

                                ' The full message, including the exception text, is recorded
                                ' here, while the mail call above gets only the prefix and the
                                ' file name.
                                SetNewMensaje(msg)
                            End Try
                        Next
                    End If
                End If

            Catch ex As Exception
                ' The new exception carries only the formatted text. The original exception is not
                ' attached as its inner exception, so callers see just the message.
                Dim msg As String = String.Format(p.a(917378818), ex.Message)

                Console.WriteLine(msg)

                Throw New Exception(msg)
            End Try

        End Sub
        ''' <summary>
        ''' Reads the rest of the stream and splits it on the pipe character; a Nothing reader gives
        ''' Nothing. For example, a|b||c yields four elements, the third of them empty.
        ''' </summary>
        Private Function GetOperationData(ByVal source As StreamReader) As String()
            Dim result() As String = Nothing
            Dim Current As String

            If source IsNot Nothing Then
                Current = source.ReadToEnd()

                If Current IsNot Nothing Then
                    result = Current.Split("|"c)
                End If
            End If

            Return result
        End Function
        ''' <summary>
        ''' Parses a file in two phases that share the reader and sbuffer. The first phase reads
        ''' section-labelled header fields into header, and the second reads repeated item blocks
        ''' into details. The caller's hashtable and list are filled in place.
        ''' </summary>
        Private Function GetOperationData(ByVal source As StreamReader, ByRef header As Hashtable, ByRef details As List(Of CLS_OperacionDetalleInfo)) As Integer
            Dim sbuffer As String = String.Empty
            Dim items As String()
            ' companyDataElement is the current section name and starts at a fixed value. Header
            ' parsing stops once it equals the section name that opens the details.
            Dim companyDataElement As String = p.a(917121397)
            Dim Detail As CLS_OperacionDetalleInfo = Nothing

            While Not source.EndOfStream

                ' The check sits before ReadLine. After the detail section's marker line is read,
                ' the loop exits with that marker still in sbuffer, where the second loop handles
                ' it.
                If companyDataElement = p.a(917048120) Then
                    Exit While
                End If

                sbuffer = source.ReadLine

                ' Index 1 is the second character, not the first. A line is a section marker if
                ' its second or last character matches. A line shorter than two characters makes
                ' Substring throw, which fails the file.
                If sbuffer.Substring(1, 1) = p.a(917068262) Or sbuffer.Substring(sbuffer.Length - 1, 1) = p.a(917068286) Then
                    ' Mid is 1-based. For a 6-character line it takes characters 2 through 5,
                    ' dropping the first and last characters before lowercasing.
                    companyDataElement = Mid(sbuffer, 2, Len(sbuffer) - 2).ToLower()
                    Continue While
                End If

                ' A data line splits on semicolons into a field name and a value. A line without a
                ' semicolon has no items(1) and throws.
                items = sbuffer.Split(";"c)

                ' Keys combine the lowercased section with the uppercased field name.
                ' ImportDocuments must look fields up with the same casing, since Hashtable keys
                ' are case-sensitive by default.
                Dim key As String = String.Format(p.a(917379268), companyDataElement.ToLower, items(0).ToString.ToUpper)
                Dim value As String = items(1).ToString

                ' Hashtable.Add throws on a duplicate key, so a field repeated within one section
                ' fails the whole file.
                header.Add(key, value)
            End While

            ' The loop starts with sbuffer holding the detail marker line, so its first pass
            ' creates the first detail item. An empty file leaves sbuffer as String.Empty, which
            ' still enters the loop, and Substring then throws.
            While sbuffer IsNot Nothing

                ' The loop runs until ReadLine returns Nothing, so the last line of the file is
                ' handled here too.
                If Not sbuffer.Substring(1, 1) = p.a(917068262) And Not sbuffer.Substring(sbuffer.Length - 1, 1) = p.a(917068286) Then
                    items = sbuffer.Split(";"c)

                    ' Field names are matched after uppercasing, and unknown names are ignored.
                    ' Every value is read from column 1 through GetStringValue or GetDecimalValue.
                    Dim producto As String = items(0).ToString.ToUpper

                    Select Case producto
                        Case p.a(917379282)
                            ' Each field line writes to the most recently created Detail, so a
                            ' marker line must come before the first field line.
                            Detail.Codigo = GetStringValue(items, 1)
                        Case p.a(917379233)
                            Detail.Cantidad = GetDecimalValue(items, 1)
                        Case p.a(917379262)
                            Detail.Unidades = GetStringValue(items, 1)
                        Case p.a(917379213)
                            Detail.Descripcion = GetStringValue(items, 1)
                        Case p.a(917379231)
                            Detail.ValorUnitario = GetDecimalValue(items, 1)
                        Case p.a(917379178)
                            Detail.Importe = GetDecimalValue(items, 1)
                        Case p.a(917379192)
                            Detail.ExtraNumerico1 = GetDecimalValue(items, 1)
                        Case p.a(917379190)
                            Detail.Observaciones = GetStringValue(items, 1)
                    End Select
                Else
                    ' Crear un nuevo objeto
                    Detail = New CLS_OperacionDetalleInfo

                    If Detail IsNot Nothing Then
                        ' The item is added as soon as its marker line is read, so the field lines
                        ' after it fill an object already in details. A marker with no field lines
                        ' still yields an item.
                        details.Add(Detail)
                    End If
                End If

                sbuffer = source.ReadLine
            End While

            ' The function's own name is never assigned, so this returns the Integer default, 0,
            ' for every file.
            Return GetOperationData
        End Function

    End Class
End Namespace
