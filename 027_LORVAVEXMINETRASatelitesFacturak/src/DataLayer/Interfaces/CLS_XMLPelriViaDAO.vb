' Imports invoice XML files from the input directory into operations and files each processed file
' away by month and series. Each *.xml file is deserialized into a Comprobante, and its folio and
' serie fetch an existing CLS_InterfaseGenericOperationInfo through GetGenericSQLOperation, or a
' new one is created. That operation gets header, tax, receptor and line data, is saved with
' Insert, and the file is then moved into a yyyyMM\serie folder under the input directory. A
' failure on one file is reported through the CoreException helpers and SetNewMensaje, and the
' loop goes on to the next file. A missing configuration or input directory raises an exception,
' which the outer catch rewraps.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.XMLPelriVia
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer


Namespace DataLayer.Interfaces
Partial Public Class CLS_XMLPelriViaDAO
  Inherits CLS_GenericSQLInterfaseDAO

#Region "Class Variables and Constants"

  Public Const BookName As String = "" 'nombre de la hoja que contiene el libro de esta interfase

#End Region

  Public Sub ImportDocuments()
    Try
      If Not (gSystemConfig Is Nothing) Then
        If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
          ' Holds the destination folder built for the current file and is passed to the
          ' error-move helper in the catch. It is declared outside the loop, so a file that fails
          ' before its folder is built passes the value left by an earlier file, or an empty
          ' string for the first file.
          Dim errorMoverArchivo As String = String.Empty

          ' The "*.xml" pattern does the filtering here. On Windows a pattern with a three-letter
          ' extension also matches longer extensions that begin with "xml".
          Dim Files As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.xml")
          If Not Files Is Nothing Then
            If Files.Length > 0 Then
              For Each FileName As String In Files
                Dim fi As System.IO.FileInfo
                Dim NumeroControl As String
                Dim Serie As String
                Dim RutaMover As String
                Dim objetoComprobante As Comprobante
                Dim elComprobante As CLS_InterfaseGenericOperationInfo

                fi = New FileInfo(FileName)
                Dim XMLOriginal As String = FileName
                Dim FolioFactura As String = String.Empty
                Try
                  'leer archivo
                  Dim xmlObject = Comprobante.Deserialize(CLS_Xml.GetXMLString(XMLOriginal, FolioFactura))

                  objetoComprobante = xmlObject

                  If Not objetoComprobante Is Nothing Then
                    NumeroControl = objetoComprobante.folio
                    Serie = objetoComprobante.serie

                    ' When an operation with this folio and serie already exists, it is reused:
                    ' its fields are overwritten below and its Detalle is replaced.
                    elComprobante = GetGenericSQLOperation(NumeroControl, Serie)

                    If elComprobante Is Nothing Then
                      elComprobante = New CLS_InterfaseGenericOperationInfo

                    End If

                    With elComprobante

                      ' Both dates take the time of import rather than any date in the XML.
                      .FechaFactura = Now
                      .InvoiceDate = Now
                      .CondicionesPago = String.Empty
                      .FolioSerie = Serie
                      .FormaPago = objetoComprobante.formaDePago
                      ' Only the first element of Emisor, Receptor, Impuestos, CamposExtras and
                      ' Domicilio is read. If any of these is empty, indexing throws and the file
                      ' takes the per-file error path.
                      .RfcEmisor = objetoComprobante.Emisor(0).rfc
                      .esEditable = True
                      .MetodoPago = objetoComprobante.metodoDePago

                      Dim elComprobanteExtra As ComprobanteCamposExtras = objetoComprobante.CamposExtras(0)
                      If elComprobanteExtra Is Nothing Then
                        .Moneda = "PESOS"
                      Else
                        ' A tipoMoneda of " dol" trims and upper-cases to "DOL" and so gives
                        ' "DÓLARES". Any other code, for example "MXN", gives "PESOS". Paridad
                        ' stays 1 either way.
                        .Moneda = IIf(elComprobanteExtra.tipoMoneda.Trim.ToUpper = "DOL", "DÓLARES", "PESOS")
                      End If

                      .NumeroControl = NumeroControl
                      .Paridad = 1


                      ' Only the first transfer tax is taken; any further Traslados entries are
                      ' ignored.
                      If objetoComprobante.Impuestos(0).Traslados.Count > 0 Then
                        Dim elIva As ComprobanteImpuestosTrasladosTraslado = objetoComprobante.Impuestos(0).Traslados(0)
                        If Not elIva Is Nothing Then
                          Dim elImpuesto As New CLS_ImpuestoInfo
                          .TasaIva = elIva.tasa
                          ' Val always reads "." as the decimal point and returns 0 for text it
                          ' cannot parse. CDec, on the next line, follows the current culture and
                          ' throws on bad text, which sends the file to the catch.
                          .TotalIva = CDec(Val(elIva.importe))
                          elImpuesto.Importe = CDec(elIva.importe)
                          elImpuesto.Tasa = CDec(elIva.tasa)
                          .Impuestos.Add(elImpuesto)
                        End If
                      End If

                      If objetoComprobante.Impuestos(0).Retenciones.Count > 0 Then
                        Dim laRetencion As ComprobanteImpuestosRetencionesRetencion = objetoComprobante.Impuestos(0).Retenciones(0)
                        If Not laRetencion Is Nothing Then
                          .IvaRetenido = CDec(Val(laRetencion.importe))
                        End If
                      End If

                      .Subtotal = CDec(Val(objetoComprobante.subTotal))
                      ' The withheld IVA is subtracted from the XML total. A total of 1160.00 with
                      ' a retention of 106.67 gives 1053.33.
                      .TotalImporte = CDec(CDbl(objetoComprobante.Total) - .IvaRetenido)

                      Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                      ' UCase makes "fvc" match as well. Every other serie, including an empty
                      ' one, maps to the "PS" type.
                      If UCase(Serie) = "FVC" Then
                        .TipoComprobante = TipoComprobanteBAL.GetTipoComprobanteByClave("FC")
                        .TipoComprobante.Descripcion = "FC"
                      Else
                        .TipoComprobante = TipoComprobanteBAL.GetTipoComprobanteByClave("PS")
                        .TipoComprobante.Descripcion = "PS"
                      End If

                      Dim SucursalBAL As New CLS_SucursalBAL
                      ' The branch is always the one with id 1, and ExpedidoEn later points to
                      ' this same object.
                      .Sucursal = SucursalBAL.GetSucursal(1)

                      Dim objSerieBAL As New CLS_SerieBAL
                      .Serie = objSerieBAL.GetSeriesBySerie(.FolioSerie)


                      ' The receptor's street, postal code, colonia, state, municipio and country
                      ' come from its first Domicilio.
                      .Receptor.Rfc = objetoComprobante.Receptor(0).rfc
                      .Receptor.RazonSocial = objetoComprobante.Receptor(0).nombre

                      .Receptor.DomicilioFical.Calle = objetoComprobante.Receptor(0).Domicilio(0).calle
                      ' The postal code is stored as given, e.g. "01234" stays "01234".
                      .Receptor.DomicilioFical.CodigoPostal = objetoComprobante.Receptor(0).Domicilio(0).codigoPostal
                      .Receptor.DomicilioFical.Colonia = objetoComprobante.Receptor(0).Domicilio(0).colonia
                      .Receptor.DomicilioFical.Estado = objetoComprobante.Receptor(0).Domicilio(0).estado
                      .Receptor.DomicilioFical.Localidad = String.Empty
                      .Receptor.DomicilioFical.Municipio = objetoComprobante.Receptor(0).Domicilio(0).municipio
                      ' The exterior number is always "S/N" and Localidad is always empty,
                      ' whatever the XML holds.
                      .Receptor.DomicilioFical.noExterior = "S/N"
                      .Receptor.DomicilioFical.Pais = objetoComprobante.Receptor(0).Domicilio(0).pais


                      .ExpedidoEn = .Sucursal
                      .FacturakFileNameTXT = fi.Name

                      ' Clearing first means a reused operation keeps only this file's lines.
                      .Detalle.Clear()
                      For renIdx As Integer = 0 To objetoComprobante.Conceptos.Count - 1

                        Dim elConcepto As ComprobanteConceptosConcepto = objetoComprobante.Conceptos(renIdx)
                        Dim elDetalle As New CLS_OperacionDetalleInfo

                        elDetalle.Cantidad = CDec(elConcepto.cantidad)
                        If elConcepto.unidad Is Nothing Then
                          elDetalle.Unidades = "PIEZA"
                        Else
                          ' A unidad that is Nothing or only spaces becomes "PIEZA". Any other
                          ' value is kept untrimmed.
                          elDetalle.Unidades = IIf(elConcepto.unidad.Trim = String.Empty, "PIEZA", elConcepto.unidad)
                        End If

                        elDetalle.Descripcion = elConcepto.descripcion
                        elDetalle.Importe = CDec(elConcepto.importe)
                        elDetalle.ValorUnitario = CDec(elConcepto.valorUnitario)

                        .Detalle.Add(elDetalle)

                      Next

                      'mover archivo
                      'crear directorio
                      errorMoverArchivo = String.Format("{0}{1}\{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyyMM"), Serie & "\")
                      If Not Directory.Exists(errorMoverArchivo) Then
                        Directory.CreateDirectory(errorMoverArchivo)
                      End If

                      RutaMover = Path.Combine(errorMoverArchivo, fi.Name)
                      ' File.Move does not overwrite, so an earlier file with the same name in the
                      ' destination is deleted first.
                      If File.Exists(RutaMover) Then
                        File.Delete(RutaMover)
                      End If

                      ' The file is moved after Insert, so if Insert throws the file still sits
                      ' in the input folder.
                      Insert(elComprobante)

                      ' If the move throws after Insert has succeeded, the catch still reports the
                      ' file as failed.
                      File.Move(FileName, String.Format("{0}{1}", Funciones.mod_path_(errorMoverArchivo), fi.Name))

                    End With

                  End If
                Catch ex As Exception
                  ' This message uses the full path in FileName, while the error-move helper gets
                  ' only fi.Name.
                  Dim mensajeError As String = "Error al Importar el Archivo = " & FileName & " - " & ex.Message
                  ex = New CoreException(ex.Message, mensajeError)
                  CoreException.CoreException_MoverArchivosImportacion_AError(fi.Name, errorMoverArchivo)
                  CoreException.CoreException_EnviarCorreoError("Error al Importar el Archivo = " & FileName, String.Empty)
                  SetNewMensaje(mensajeError)
                End Try

              Next

            End If
          End If
        Else
          Throw New Exception("Producto sin Directorio de Entrada / InputDirectory")

        End If
      Else
        Throw New Exception("Producto no Configurado / gSystemConfig")
      End If
    Catch ex As Exception
      ' Only the message text of the inner exception is carried into the rethrown exception.
      Dim msgError As String = String.Format("Error al Importar Documentos -> [{0}] ", ex.Message)
      Console.WriteLine(msgError)
      Throw New Exception(msgError)
    End Try
  End Sub

End Class
End Namespace
