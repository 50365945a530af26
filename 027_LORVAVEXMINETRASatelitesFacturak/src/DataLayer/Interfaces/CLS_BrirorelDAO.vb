' Imports invoice XML files, deserialized as cfdv3_2 Comprobante objects, from the configured
' input directory into the generic interface store. ImportDocuments walks the top-level files of
' gSystemConfig.InputDirectory. Each .xml file is mapped onto an existing or new
' CLS_InterfaseGenericOperationInfo, found by folio and series, then saved with the inherited
' Insert and moved into a subfolder named after the current date. Files with other extensions are
' moved to that same folder without being read. A failure inside one XML file's handling is
' reported and the loop goes on, while a failure outside that block ends the run and is rethrown.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports System.Xml
Imports System.Xml.Serialization

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Clase para implementar la interfase generica a lorvavex con la importacion con Brirorel.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_BrirorelDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Proceso para la importación de los documentos.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ImportDocuments()

            Dim XCfdv32 As EntityObjects.cfdv3_2.Comprobante
            ' Shared by every iteration and by the per-file error handler: it starts as an empty
            ' string and afterwards holds the dated folder built by the most recent file handled,
            ' so the handler passes whichever value is current.
            Dim rutaproceso As String
            Dim rutaArchivo As String
            Dim fil As FileInfo

            Try
                ' A missing configuration and an empty input directory both throw into the outer
                ' Catch below, which wraps the message and rethrows, so nothing is imported in
                ' either case.
                If Not IsNothing(gSystemConfig) Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        rutaproceso = String.Empty
                        ' GetFiles lists only the top level of the directory, so the dated
                        ' subfolders that processed files are moved into are not scanned again on
                        ' later runs.
                        Dim fsp() As String = IO.Directory.GetFiles(gSystemConfig.InputDirectory)
                        If Not fsp Is Nothing Then
                            If fsp.Length > 0 Then
                                Dim inv As Int32
                                Dim fp As String
                                For inv = 0 To fsp.Length - 1
                                    fp = fsp(inv)
                                    ' Only the file extension is tested, ignoring case.
                                    If String.Equals(Path.GetExtension(fp), ".xml", StringComparison.OrdinalIgnoreCase) Then
                                        fil = New FileInfo(fp)
                                        ' Deserialization runs inside the per-file Try, so an
                                        ' unreadable file is handled as a per-file error.

                                        Try
                                            ' The file text is read through CLS_Xml.GetXMLString
                                            ' and deserialized; a Nothing result skips the file
                                            ' silently, leaving it in the input directory.
                                            XCfdv32 = Comprobante.Deserialize(CLS_Xml.GetXMLString(fp, String.Empty))
                                            If Not XCfdv32 Is Nothing Then

                                                ' The folio is the file name without its extension,
                                                ' e.g. "A123.xml" gives the folio "A123".
                                                Dim folio As String = Path.GetFileNameWithoutExtension(fil.Name)
                                                ' A missing serie becomes the literal "N/A", which
                                                ' is then used both for the lookup below and for the
                                                ' Serie lookup further down.
                                                Dim folioserie As String = If(XCfdv32.serie IsNot Nothing, XCfdv32.serie, "N/A")
                                                ' Looks for a record already stored under this folio
                                                ' and series through the inherited
                                                ' GetGenericSQLOperation; when one exists its fields
                                                ' are overwritten below, otherwise a new record is
                                                ' filled.
                                                Dim factura As CLS_InterfaseGenericOperationInfo = GetGenericSQLOperation(folio, folioserie)
                                                If factura Is Nothing Then
                                                    factura = New CLS_InterfaseGenericOperationInfo()
                                                End If


                                                With factura
                                                    .FechaFactura = XCfdv32.fecha
                                                    .InvoiceDate = XCfdv32.fecha
                                                    .CondicionesPago = String.Empty
                                                    .FolioSerie = folioserie
                                                    .FormaPago = XCfdv32.formaDePago

                                                    ' Emisor is read without a Nothing check; if it is
                                                    ' absent the access throws and the file goes through
                                                    ' the per-file error handler instead of being saved.
                                                    .RfcEmisor = XCfdv32.Emisor.rfc
                                                    .esEditable = False

                                                    .MetodoPago = XCfdv32.metodoDePago
                                                    ' Defaults when the optional attributes are absent:
                                                    ' currency "MXN" and exchange rate 1.
                                                    .Moneda = If(XCfdv32.Moneda IsNot Nothing, XCfdv32.Moneda, "MXN")
                                                    If XCfdv32.TipoCambio IsNot Nothing Then
                                                        .Paridad = XCfdv32.TipoCambio
                                                    Else
                                                        .Paridad = 1
                                                    End If
                                                    .NumeroControl = folio
                                                    .NumCtaPago = XCfdv32.NumCtaPago
                                                    ' Only the first transferred tax is used; any
                                                    ' further Traslados entries are ignored, and TasaIva
                                                    ' and TotalIva come from that single entry.
                                                    If XCfdv32.Impuestos IsNot Nothing AndAlso XCfdv32.Impuestos.Traslados IsNot Nothing Then
                                                        If XCfdv32.Impuestos.Traslados.Count > 0 Then
                                                            Dim Trasl As EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado = XCfdv32.Impuestos.Traslados(0)
                                                            If Trasl IsNot Nothing Then
                                                                Dim impuesto As New CLS_ImpuestoInfo()
                                                                .TasaIva = Trasl.tasa 'en comprobante.impuesto.traslado.tasa
                                                                ' Val converts the amount to a Double for TotalIva,
                                                                ' while the CLS_ImpuestoInfo added to Impuestos
                                                                ' keeps the importe value as it comes from the
                                                                ' comprobante.
                                                                .TotalIva = Val(Trasl.importe)
                                                                impuesto.Importe = Trasl.importe 'en comprobante.impuesto.traslado.importe
                                                                impuesto.Tasa = Trasl.tasa
                                                                .Impuestos.Add(impuesto)
                                                            End If
                                                        End If
                                                    End If
                                                    ' As with the transferred taxes, only the first
                                                    ' withholding is read, and it fills IvaRetenido
                                                    ' alone.
                                                    If XCfdv32.Impuestos IsNot Nothing AndAlso XCfdv32.Impuestos.Retenciones IsNot Nothing Then
                                                        If XCfdv32.Impuestos.Retenciones.Count > 0 Then
                                                            Dim Retenc As ComprobanteImpuestosRetencion = XCfdv32.Impuestos.Retenciones(0)
                                                            If Retenc IsNot Nothing Then
                                                                .IvaRetenido = Val(Retenc.importe)
                                                            End If
                                                        End If
                                                    End If
                                                    .Subtotal = Val(XCfdv32.subTotal)
                                                    ' The stored total is the invoice total, which is
                                                    ' already net of withheld VAT.
                                                    .TotalImporte = XCfdv32.total

                                                    .esEditable = False

                                                    Dim cTiposC As New CLS_TipoComprobanteBAL()
                                                    ' Maps the comprobante type to a catalogue id:
                                                    ' ingreso gives 1 "FACTURA", egreso gives 2 "NOTA DE
                                                    ' CREDITO", traslado gives 3 but is still described
                                                    ' as "FACTURA", and any other value falls back to 1.
                                                    ' The description is overwritten after each lookup,
                                                    ' so the catalogue's own text is not kept.
                                                    Select Case XCfdv32.tipoDeComprobante
                                                        Case ComprobanteTipoDeComprobante.ingreso
                                                            .TipoComprobante = cTiposC.GetTipoComprobante(1)
                                                            .TipoComprobante.Descripcion = "FACTURA"
                                                        Case ComprobanteTipoDeComprobante.egreso
                                                            .TipoComprobante = cTiposC.GetTipoComprobante(2)
                                                            .TipoComprobante.Descripcion = "NOTA DE CREDITO"
                                                        Case ComprobanteTipoDeComprobante.traslado
                                                            .TipoComprobante = cTiposC.GetTipoComprobante(3)
                                                            .TipoComprobante.Descripcion = "FACTURA"
                                                        Case Else
                                                            .TipoComprobante = cTiposC.GetTipoComprobante(1)
                                                            .TipoComprobante.Descripcion = "FACTURA"
                                                    End Select

                                                    Dim csucbl As New CLS_SucursalBAL()
                                                    ' Every imported invoice is assigned branch 1, and
                                                    ' the same branch object is reused as ExpedidoEn
                                                    ' below.
                                                    .Sucursal = csucbl.GetSucursal(1)

                                                    Dim cserBAL As New CLS_SerieBAL()
                                                    ' Uses FolioSerie as set above, so a comprobante
                                                    ' without a serie looks up the series "N/A".
                                                    .Serie = cserBAL.GetSeriesBySerie(.FolioSerie)

                                                    ' Receptor and its Domicilio are read without
                                                    ' Nothing checks; a comprobante lacking either
                                                    ' throws here and is handled as a per-file error.
                                                    .Receptor.Rfc = XCfdv32.Receptor.rfc
                                                    .Receptor.RazonSocial = XCfdv32.Receptor.nombre
                                                    .Receptor.DomicilioFical.Calle = XCfdv32.Receptor.Domicilio.calle
                                                    ' The postal code is stored as given, so "06600"
                                                    ' stays "06600".
                                                    .Receptor.DomicilioFical.CodigoPostal = XCfdv32.Receptor.Domicilio.codigoPostal
                                                    .Receptor.DomicilioFical.Colonia = XCfdv32.Receptor.Domicilio.colonia
                                                    .Receptor.DomicilioFical.Estado = XCfdv32.Receptor.Domicilio.estado
                                                    .Receptor.DomicilioFical.Localidad = XCfdv32.Receptor.Domicilio.localidad
                                                    .Receptor.DomicilioFical.Municipio = XCfdv32.Receptor.Domicilio.municipio
                                                    .Receptor.DomicilioFical.noExterior = XCfdv32.Receptor.Domicilio.noExterior
                                                    .Receptor.DomicilioFical.Pais = XCfdv32.Receptor.Domicilio.pais
                                                    .ExpedidoEn = .Sucursal
                                                    'FacturakFileNameTXT obtiene todos los nombres de los archivos facturados ya sea TXT o XML o los 2.
                                                    .FacturakFileNameTXT = fil.Name

                                                    ' Clearing first matters when an existing record was
                                                    ' found, so that its earlier lines are not kept
                                                    ' alongside the new ones.
                                                    .Detalle.Clear()
                                                    For dt1 As Int32 = 0 To XCfdv32.Conceptos.Count - 1
                                                        Dim concepto As EntityObjects.cfdv3_2.ComprobanteConcepto = XCfdv32.Conceptos(dt1)
                                                        Dim detalle_ As New CLS_OperacionDetalleInfo()

                                                        detalle_.Cantidad = concepto.cantidad
                                                        ' A unit that is empty or only spaces becomes
                                                        ' "PIEZA". IIf evaluates both branches and Trim is
                                                        ' called on unidad directly, so a Nothing unit
                                                        ' throws instead of taking the default.
                                                        detalle_.Unidades = IIf(concepto.unidad.Trim() = String.Empty, "PIEZA", concepto.unidad)
                                                        detalle_.Descripcion = concepto.descripcion
                                                        detalle_.Importe = concepto.importe
                                                        detalle_.ValorUnitario = concepto.valorUnitario
                                                        .Detalle.Add(detalle_)
                                                    Next

                                                    ' Builds the input directory as returned by
                                                    ' mod_path_, then a "\" and today's date in
                                                    ' yyyy-MM-dd form, then a trailing "\" from the
                                                    ' empty third argument; the folder is created if
                                                    ' missing.
                                                    rutaproceso = String.Format("{0}\{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM-dd"), String.Empty)
                                                    If Not Directory.Exists(rutaproceso) Then Directory.CreateDirectory(rutaproceso)
                                                    rutaArchivo = Path.Combine(rutaproceso, fil.Name)
                                                    ' File.Move throws when the destination already
                                                    ' exists, so a same-named file left by an earlier
                                                    ' run that day is deleted first and the newer copy
                                                    ' replaces it.
                                                    If File.Exists(rutaArchivo) Then File.Delete(rutaArchivo)

                                                    ' The stored file name points to the new location;
                                                    ' the file is moved only after Insert succeeds.
                                                    .FacturakFileNameTXT = String.Format("{0}{1}", mod_path_(rutaproceso), fil.Name)

                                                    ' If Insert throws, the Move below is skipped and
                                                    ' the file stays where it is until the per-file
                                                    ' handler deals with it.
                                                    Insert(factura)

                                                    ' The destination is built the same way as
                                                    ' FacturakFileNameTXT, so the stored path matches
                                                    ' where the file ends up.
                                                    File.Move(fp, String.Format("{0}{1}", mod_path_(rutaproceso), fil.Name))

                                                End With
                                            End If
                                        Catch ex As Exception
                                            ' The message carries the full source path and the
                                            ' exception text; it is recorded through
                                            ' SetNewMensaje, and a shorter subject is passed to
                                            ' the mail helper.
                                            Dim mensajeError As String = "Error al procesar el archivo " & fp & ": " & ex.Message
                                            ex = New CoreException(ex.Message, mensajeError)
                                            ' Receives the source path together with whatever
                                            ' rutaproceso holds at this moment, which may be an
                                            ' empty string if no dated folder has been built yet
                                            ' in this run.
                                            CoreException.CoreException_MoverArchivosImportacion_AError(fp, rutaproceso)
                                            CoreException.CoreException_EnviarCorreoError("Error al procesar el archivo " & fp, String.Empty)
                                            SetNewMensaje(mensajeError)
                                        End Try
                                    Else
                                        ' Non-XML files take the same dated-folder move without
                                        ' being parsed or saved. This branch is outside the
                                        ' per-file Try, so a move failure here stops the whole
                                        ' import.
                                        fil = New FileInfo(fp)

                                        rutaproceso = String.Format("{0}\{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy-MM-dd"), String.Empty)
                                        If Not Directory.Exists(rutaproceso) Then Directory.CreateDirectory(rutaproceso)
                                        rutaArchivo = Path.Combine(rutaproceso, fil.Name)
                                        If File.Exists(rutaArchivo) Then File.Delete(rutaArchivo)

                                        File.Move(fp, String.Format("{0}{1}", mod_path_(rutaproceso), fil.Name))
                                    End If
                                Next
                            End If
                        End If
                    Else
                        Throw New Exception("El directorio de entrada no contiene archivos")
                    End If
                Else
                    Throw New Exception("No hay conexión a la DB")
                End If
            Catch ex As Exception
                ' Errors that reach this point end the whole import and are rethrown with the
                ' original exception as inner exception.
                Dim mensaje As String = String.Format("Error al importar el archivo error:{0}.", ex.Message)
                ' The message is written to the console before the wrapped exception leaves
                ' ImportDocuments, so callers receive the original error as InnerException.
                Console.WriteLine(mensaje)
                Throw New Exception(mensaje, ex)
            End Try
        End Sub

    End Class


End Namespace
