' Copies CFDI vouchers from the system voucher store into the Guardata master tables and marks
' both sides so they stay in step. Save_Pago_Guardata and StartCancelacion are the entry points.
' Each opens a CLS_SqlCommandWithTransaction on the Guardata connection and finds the voucher
' through GetComprobanteInfo. It then flags the voucher with UpdateComprobanteTable, builds the
' master record with FillgMaestraObject and the log entry with FillBitacoraObject, and finally
' commits or rolls back and saves the log. FillgMaestraObject, FillReciboObject and
' StartCancelacion write temporary XML files and delete them after reading. The SavePDFDocument
' overloads attach a PDF to a master record through its ID.
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace Business
    Partial Public Class CLS_IoXMLBAL

#Region " CLS_Interface2GuardataCore "
        Partial Public Class CLS_Interface2GuardataCore

            Private a As CLS_BookDataset

            ''' <summary>
            ''' Returns 1 only when the XML is handed to ReciboBAL.Save3_3Pagos as a new payment.
            ''' The update path, an empty or null UUID and any error all return 0. Num_Doc must
            ''' parse as Int32, or the Catch logs the conversion error.
            ''' </summary>
            Public Function Save_Pago_Guardata(Origen As String, GuardataonnectionString As String, Num_Doc As String, UUID As String, XML As String) As Integer
                Dim Result As Integer = 0
                Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
                Dim Transaction As New CLS_SqlCommandWithTransaction(GuardataonnectionString)
                ' The log writer uses the Guardata connection but is never given Transaction, so
                ' its saves are separate calls from the voucher update.
                Dim BitacoraBAL As New CLS_BitacoraBAL With {
                    .ConnectionString = GuardataonnectionString
                }
                Dim BitacoraInfo As New CLS_BitacoraInfo
                Dim ComplementosPagosBAL As CLS_ComplementosPagosBAL
                Try
                    Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                    Dim gComprobanteInfo As New CLS_gComprobanteInfo
                    Dim ReciboBAL As New CLS_ReciboBAL

                    ComprobanteInfo = New CLS_ComprobanteInfo

                    Dim RecepcionPagoBAL As New CLS_RecepcionPagosBAL

                    ComplementosPagosBAL = New CLS_ComplementosPagosBAL

                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim gMaestraInfo As CLS_gMaestraInfo

                    BitacoraInfo = New CLS_BitacoraInfo

                    Transaction.Dispose()
                    Transaction = New CLS_SqlCommandWithTransaction(GuardataonnectionString)
                    Dim pagos = True
                    ' An empty or null UUID skips all work: nothing is committed, no log entry is
                    ' written and the method returns 0.
                    If Not String.IsNullOrEmpty(UUID) Then

                        ' The update path needs two checks to pass: GetCompPagoByOperationID must
                        ' return True, and GetComprobantesByUUID must return at least one row. If
                        ' either fails, pagos stays True and the XML is treated as a new payment.
                        If ComplementosPagosBAL.GetCompPagoByOperationID(UUID, GuardataonnectionString) Then
                            Dim Dts = ComplementosPagosBAL.GetComprobantesByUUID(UUID, GuardataonnectionString)
                            If Dts.Rows.Count > 0 Then
                                pagos = False
                                ' The master record is read inside Transaction and later becomes
                                ' the source of the log entry that FillBitacoraObject builds.
                                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, Transaction)
                                ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                            End If
                        End If
                        If pagos Then
                            ' Nothing has been written through Transaction on this path, so the
                            ' commit only closes it. Save3_3Pagos receives the connection string,
                            ' not Transaction, so its work is not tied to the rollback in the
                            ' Catch.
                            Transaction.CommitTransaction()
                            ' Si el pago no existe en la BD se incluye dentro de un CFDI de Pagos
                            ReciboBAL.Save3_3Pagos(XML, Convert.ToInt32(Num_Doc), GuardataonnectionString, False)
                            Result = 1

                        Else
                            ' For IoXML, UpdateComprobanteTable sets IsInGuardata on the object
                            ' but saves nothing; only ESCRITORIO and BUZON reach
                            ' ComprobanteBAL.Save.
                            UpdateComprobanteTable(ComprobanteInfo, Origen, Transaction)
                            ' FillBitacoraObject fills Evento. If BitacoraBAL.Save fails after the
                            ' commit, the Catch keeps these fields and replaces only Message.
                            BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                            BitacoraInfo.Message = "Actualizada la bandera IsInGuardata en [eFacturas.gComprobante]"
                            ' The commit comes before the log save, so this entry is saved only for
                            ' an update that was committed; an error's entry is saved by the Catch.
                            Transaction.CommitTransaction()
                            BitacoraBAL.Save(BitacoraInfo)
                        End If

                    End If

                Catch ex As Exception
                    Transaction.RollBackTransaction()

                    ' The fallback fields are written only when no earlier step filled Evento,
                    ' meaning the error came before FillBitacoraObject ran. FileName takes
                    ' FolioSeries from whatever ComprobanteInfo holds at that point, which is the
                    ' empty object created at the start of the Try if the lookup was never
                    ' reached.
                    If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                        BitacoraInfo.Evento = "Error al extraer el archivo"
                        BitacoraInfo.FechaDeEvento = Now.Date
                        BitacoraInfo.FechaImportacion = Now.Date
                        If Not ComprobanteInfo Is Nothing Then
                            BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                        End If
                        BitacoraInfo.IdgMaestra = 0
                        BitacoraInfo.Origen = Origen
                        BitacoraInfo.Usuario = gUsuario.Login
                        BitacoraInfo.XML = "No se pudo leer el nombre del XML del PDF o ZIP"
                    End If
                    BitacoraInfo.Message = ex.Message
                    BitacoraBAL.Save(BitacoraInfo)
                Finally
                    If Transaction IsNot Nothing Then
                        Transaction.Dispose()
                    End If

                End Try

                Return Result

            End Function

            ''' <summary>
            ''' Builds a log entry from a master record with a fixed Evento and a default Message;
            ''' callers overwrite Message when they want other text. Every call sets Evento, and
            ''' that keeps the callers' Catch blocks from overwriting the other fields.
            ''' </summary>
            Public Function FillBitacoraObject(gMaestraInfo As CLS_gMaestraInfo) As CLS_BitacoraInfo
                Dim BitacoraInfo As New CLS_BitacoraInfo
                With BitacoraInfo
                    .FechaImportacion = Now.Date
                    .FechaDeEvento = Now.Date
                    ' Serie "A" and Folio 15 give FileName "A-15"; SavePDFDocument names
                    ' attachments the same way.
                    .FileName = String.Format("{0}-{1}", gMaestraInfo.Serie, gMaestraInfo.Folio)
                    .IdgMaestra = gMaestraInfo.ID
                    .Message = "El archivo no estaba en la base transaccional"
                    .Origen = gMaestraInfo.Origen
                    .Usuario = gUsuario.Login
                    .XML = gMaestraInfo.XML
                    ' An Origen other than these three leaves FullFileName unset, and the match is
                    ' case-sensitive.
                    Select Case .Origen
                        Case "ESCRITORIO"
                            .FullFileName = "Escritorio import folder"
                        Case "IoXML"
                            .FullFileName = "IoXML import folder"
                        Case "BUZON"
                            .FullFileName = "Buzon import folder"
                    End Select
                    .Evento = "Error al extraer el archivo"
                    ' Replaces the date-only FechaDeEvento set above with the current date and
                    ' time.
                    .FechaDeEvento = Now

                End With

                Return BitacoraInfo
            End Function

            ''' <summary>
            ''' Builds a new master record from a voucher and leaves its ID unset. A caller updating
            ''' an existing record must copy the ID back after the call, as StartCancelacion does.
            ''' Throws when the working date is before 2009 or no unclassified grouping exists.
            ''' </summary>
            Public Function FillgMaestraObject(ComprobanteInfo As CLS_ComprobanteInfo, Origen As String, GuardataonnectionString As String) As CLS_gMaestraInfo
                Try
                    Dim gMaestraInfo As New CLS_gMaestraInfo
                    Dim IoXMLBAL As New CLS_IoXMLBAL
                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim AgrupacionesBAL As New CLS_AgrupacionesBAL With {
                        .ConnectionString = GuardataonnectionString
                    }
                    Dim GeneralConfigBAL As New Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL With {
                        .ConnectionString = GuardataonnectionString
                    }
                    ' TipoFecha decides which date drives the validity check and the Mes and Año
                    ' fields. Only the exact, case-sensitive text "Timbrado" selects the stamping
                    ' date; any other value selects InvoiceDate.
                    Dim GeneralConfigEntity = GeneralConfigBAL.GetGeneralConfig
                    Dim FechaTrabajo As Date = New Date
                    If String.Compare(GeneralConfigEntity.TipoFecha, "Timbrado") = 0 Then
                        FechaTrabajo = ComprobanteInfo.FechaTimbrado
                    Else
                        FechaTrabajo = ComprobanteInfo.InvoiceDate
                    End If
                    ' Example: a voucher whose chosen date was never filled holds the default
                    ' Date, year 1, and is rejected here before anything else is built.
                    If FechaTrabajo.Year < 2009 Then Throw New Exception(String.Format("La fecha de {0}: {1} del CFDI con folio: {2} parece ser invalida, revisa el XML antes de reportar este error:{3}", GeneralConfigEntity.TipoFecha, FechaTrabajo, ComprobanteInfo.FolioNumber, "Soporte"))

                    ' An Origen outside these three cases leaves Informacion and IsValid at their
                    ' defaults.
                    Select Case Origen
                        Case "ESCRITORIO"
                            gMaestraInfo.Informacion = "Validada desde bóveda externa"
                            gMaestraInfo.IsValid = True

                        Case "BUZON"
                            gMaestraInfo.IsValid = ComprobanteInfo.IsValid
                            If ComprobanteInfo.IsValid Then
                                gMaestraInfo.Informacion = "Validada desde el buzón del SAT"
                            Else
                                gMaestraInfo.Informacion = "Comprobante Inexistente en respuesta del PAC"
                            End If

                        Case "IoXML"
                            gMaestraInfo.Informacion = "Validada desde el buzón del SAT"
                            gMaestraInfo.IsValid = True
                    End Select

                    gMaestraInfo.VersionCFDI = ComprobanteInfo.Version
                    gMaestraInfo.FechaFacturacion = ComprobanteInfo.InvoiceDate
                    gMaestraInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                    gMaestraInfo.Origen = Origen
                    gMaestraInfo.uuid = ComprobanteInfo.UUID
                    gMaestraInfo.Serie = ComprobanteInfo.FolioSeries
                    gMaestraInfo.Folio = ComprobanteInfo.FolioNumber
                    gMaestraInfo.RFCEmisor = ComprobanteInfo.EmisorRFC
                    gMaestraInfo.RFCReceptor = ComprobanteInfo.ReceptorRfc
                    gMaestraInfo.RazonSocialEmisor = ComprobanteInfo.EmisorName
                    gMaestraInfo.RazonSocialReceptor = ComprobanteInfo.ReceptorName
                    '#INFO  $OBSERVACION Situación del cálculo del TOTAL, SUBTOTAL en MONEDA NACIONAL 
                    ' Si la moneda no es nacional dividimos entre la paridad para obtener los valores en Moneda Nacional
                    If ComprobanteInfo.Paridad > 1 Then
                        ' Example: a Total of 2000 with Paridad 20 is stored as 100. A Paridad of
                        ' exactly 1, or below 1, copies all three amounts unchanged.
                        gMaestraInfo.Total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
                        gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad
                        gMaestraInfo.Iva = ComprobanteInfo.Iva / ComprobanteInfo.Paridad
                    Else
                        gMaestraInfo.Total = ComprobanteInfo.Total
                        gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal
                        gMaestraInfo.Iva = ComprobanteInfo.Iva
                    End If

                    gMaestraInfo.XML = ComprobanteInfo.CFDXML
                    ' Mes and Año follow the configured working date, while FechaFacturacion and
                    ' FechaTimbrado keep both dates as they are.
                    gMaestraInfo.Mes = IoXMLBAL.GetMonthName(FechaTrabajo)
                    gMaestraInfo.Año = FechaTrabajo.Year
                    gMaestraInfo.Moneda = ComprobanteInfo.Moneda
                    gMaestraInfo.TipoDeCambio = ComprobanteInfo.Paridad
                    gMaestraInfo.Cancelado = ComprobanteInfo.IsCancelled
                    ' Cancellation replaces the Informacion text chosen by the Origen switch
                    ' above.
                    If ComprobanteInfo.IsCancelled Then
                        gMaestraInfo.Informacion = "Cancelada en el SAT"
                        gMaestraInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                        gMaestraInfo.Cancelado = True
                    End If
                    ' Obtener el extracto adjunto de Recibo
                    If gMaestraInfo.Origen = "IoXML" Then
                        Dim gMaestraBAL As New CLS_gMaestraBAL
                        Dim ReciboBAL As New CLS_ReciboBAL
                        ' DownloadXml returns the path of a file holding the XML. That file is
                        ' read as a DataSet and deleted afterwards, and a failed delete is
                        ' ignored.
                        Dim filENAME As String = gMaestraBAL.DownloadXml(gMaestraInfo.XML)
                        ' FillReciboObject saves a receipt through ReciboBAL and returns the value
                        ' kept as ClaveNomina. It runs before the DataSet checks, so it runs even
                        ' when table ClaveNomina12 is absent.
                        gMaestraInfo.ClaveNomina = FillReciboObject(gMaestraInfo.XML, GuardataonnectionString, gMaestraInfo.uuid)
                        Dim ds As New DataSet
                        ds.ReadXml(filENAME)
                        If ds IsNot Nothing Then
                            ' Receipt fields are copied only when ClaveNomina12 exists, has rows
                            ' and has a ReciboPAC column; otherwise the record keeps what was set
                            ' above.
                            If ds.Tables.Contains("ClaveNomina12") Then
                                If ds.Tables("ClaveNomina12").Rows.Count > 0 Then
                                    If ds.Tables("ClaveNomina12").Columns.Contains("ReciboPAC") Then
                                        ' Only the first row is read, and only the exact uppercase
                                        ' text "TRUE" selects FillgMaestraObjectWithRecibo12.
                                        ' "True" or any other value goes to
                                        ' FillgMaestraObjectWithRecibo.
                                        If ds.Tables("ClaveNomina12").Rows(0).Item("ReciboPAC").ToString = "TRUE" Then
                                            ReciboBAL.FillgMaestraObjectWithRecibo12(gMaestraInfo, filENAME)
                                        Else
                                            ReciboBAL.FillgMaestraObjectWithRecibo(gMaestraInfo, filENAME)
                                        End If
                                    End If
                                End If
                            End If
                        End If


                        Try
                            System.IO.File.Delete(filENAME)
                        Catch
                        End Try

                    End If

                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                    ' The type is stored in lowercase. The grouping lookup below receives this
                    ' lowercase text, while the PAGO test compares in uppercase, so "pago" still
                    ' matches.
                    gMaestraInfo.TipoComprobante = TipoComprobanteInfo.TipoCfd.ToString().ToLower

                    ' The grouping is fetched here but checked only after the payment branch, so a
                    ' missing grouping throws after the payment file has been read and deleted.
                    Dim AgrupacionesInfo As CLS_AgrupacionesInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante)
                    If gMaestraInfo.TipoComprobante.ToUpper = "PAGO" Then
                        Dim gMaestraBAL As New CLS_gMaestraBAL
                        Dim nikzipfile As String = gMaestraBAL.DownloadXml(gMaestraInfo.XML)
                        Dim ComplementosPagosBAL As New CLS_ComplementosPagosBAL

                        Dim ds As New DataSet
                        ds.ReadXml(nikzipfile)
                        If Not ds Is Nothing Then
                            ' Payment fields come only from the first row of table "10025", and
                            ' only when that table has a FechaPago column.
                            If ds.Tables.Contains("10025") Then
                                If ds.Tables("10025").Rows.Count > 0 Then
                                    If ds.Tables("10025").Columns.Contains("FechaPago") Then
                                        gMaestraInfo.FechaPago = ds.Tables("10025").Rows(0).Item("FechaPago")
                                        gMaestraInfo.MontoPago = ds.Tables("10025").Rows(0).Item("MontoPago")
                                        gMaestraInfo.FormaDePago = ds.Tables("10025").Rows(0).Item("P_FormaDePagoP")
                                    End If
                                End If
                            End If
                        End If
                        Try
                            System.IO.File.Delete(nikzipfile)
                        Catch
                        End Try
                    End If
                    ' A grouping with Id 0 is treated like a missing one. Id is tested as a
                    ' Boolean, so any nonzero Id is used and 0 throws the same message. In that
                    ' message, {0} is the origin and {1} the type.
                    If Not AgrupacionesInfo Is Nothing Then
                        If AgrupacionesInfo.Id Then
                            gMaestraInfo.AgrupacionId = AgrupacionesInfo.Id
                        Else
                            Throw New Exception(String.Format("No hay una agrupación sin clasificar tipo {1} para el origen {0}", gMaestraInfo.Origen, gMaestraInfo.TipoComprobante))
                        End If
                    Else
                        Throw New Exception(String.Format("No hay una agrupación sin clasificar tipo {1} para el origen {0}", gMaestraInfo.Origen, gMaestraInfo.TipoComprobante))
                    End If

                    Return gMaestraInfo

                Catch ex As Exception
                    Throw ex
                End Try

            End Function

            ''' <summary>
            ''' Reads the whole file at filePath into memory and saves it as an attachment named
            ''' Serie-Folio, tagged "pdf" and linked through IdSec to gMaestraInfo.ID, so the record
            ''' must already have its ID. The save uses the system connection, not the Guardata one.
            ''' </summary>
            Public Function SavePDFDocument(gMaestraInfo As CLS_gMaestraInfo, filePath As String) As Integer
                Dim attachInfo As New CLS_FileAttachInfo
                Dim attachBAL As New CLS_FileAttach
                attachBAL.ConnectionString = CONFIG.SystemConnectionString

                attachInfo.AttachDate = Date.Today
                attachInfo.IdSec = gMaestraInfo.ID
                attachInfo.ProgramSec = "PROCNASA"
                attachInfo.FileName = String.Format("{0}-{1}", gMaestraInfo.Serie, gMaestraInfo.Folio)
                attachInfo.FileData = System.IO.File.ReadAllBytes(filePath)
                attachInfo.ContentType = "pdf"

                Return attachBAL.Save(attachInfo)
            End Function


            ''' <summary>
            ''' Makes the same attachment as the path overload, but the caller supplies the bytes,
            ''' so no file is read.
            ''' </summary>
            Public Function SavePDFDocument(gMaestraInfo As CLS_gMaestraInfo, filePath As Byte()) As Integer
                Dim attachInfo As New CLS_FileAttachInfo
                Dim attachBAL As New CLS_FileAttach
                attachBAL.ConnectionString = CONFIG.SystemConnectionString

                attachInfo.AttachDate = Date.Today
                attachInfo.IdSec = gMaestraInfo.ID
                attachInfo.ProgramSec = "PROCNASA"
                attachInfo.FileName = String.Format("{0}-{1}", gMaestraInfo.Serie, gMaestraInfo.Folio)
                attachInfo.FileData = filePath
                attachInfo.ContentType = "pdf"

                Return attachBAL.Save(attachInfo)
            End Function

            ''' <summary>
            ''' ESCRITORIO and IoXML use the plain lookup, BUZON passes "CAN" to GetComprobante, and
            ''' any other Origen returns Nothing. StartCancelacion turns a Nothing result into an
            ''' error for that UUID.
            ''' </summary>
            Public Function GetComprobanteInfo(Origen As String, uuid As String) As CLS_ComprobanteInfo
                Dim ComprobanteInfo As CLS_ComprobanteInfo

                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {
                    .ConnectionString = CONFIG.SystemConnectionString
                }

                Select Case Origen
                    Case "ESCRITORIO"
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(uuid)
                    Case "BUZON"
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(uuid, "CAN")
                    Case "IoXML"
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(uuid)
                    Case Else
                        ComprobanteInfo = Nothing
                End Select
                Return ComprobanteInfo
            End Function

            ''' <summary>
            ''' Selects the same lookup for each Origen as the two-argument overload, using the
            ''' system connection string.
            ''' </summary>
            Public Function GetComprobanteInfo(Origen As String, uuid As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
                Dim ComprobanteInfo As CLS_ComprobanteInfo

                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {
                      .ConnectionString = CONFIG.SystemConnectionString
                  }

                Select Case Origen
                    Case "ESCRITORIO"
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(uuid)
                    Case "BUZON"
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(uuid, "CAN")
                    Case "IoXML"
                        ComprobanteInfo = ComprobanteBAL.GetComprobante(uuid)
                    Case Else
                        ComprobanteInfo = Nothing
                End Select
                Return ComprobanteInfo
            End Function

            ''' <summary>
            ''' Sets IsInGuardata on the object for every Origen, but only ESCRITORIO and BUZON save
            ''' it; for IoXML or any other Origen the change stays in memory.
            ''' </summary>
            Public Sub UpdateComprobanteTable(ComprobanteInfo As CLS_ComprobanteInfo, Origen As String)
                Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {
                    .ConnectionString = CONFIG.SystemConnectionString
                }
                ComprobanteInfo.IsInGuardata = True
                Select Case Origen
                    Case "ESCRITORIO"
                        ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)
                    Case "BUZON"
                        ComprobanteBAL.Save(ComprobanteInfo, "CAN")
                End Select
            End Sub

            ''' <summary>
            ''' Follows the same rule as the overload above, but saves inside the caller's
            ''' transaction, so the flag commits or rolls back with the master record.
            ''' </summary>
            Public Sub UpdateComprobanteTable(ComprobanteInfo As CLS_ComprobanteInfo, Origen As String, Transaction As CLS_SqlCommandWithTransaction)
                ComprobanteInfo.IsInGuardata = True


                Select Case Origen
                    Case "ESCRITORIO"
                        Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL With {
                        .ConnectionString = CONFIG.SystemConnectionString
                    }
                        ComprobanteBAL.Save(ComprobanteInfo, Transaction, Date.MinValue)
                    Case "BUZON"
                        Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                        ComprobanteBAL.Save(ComprobanteInfo, "CAN", Transaction)
                End Select
            End Sub
            ''' <summary>
            ''' Llena el objeto de la leyenda de recibo y devuelve la clave NOMINA
            ''' </summary>
            Public Function FillReciboObject(xml As String, GuardataonnectionString As String, UUID As String) As String

                Try
                    Dim DocXml As New System.Xml.XmlDocument
                    DocXml.LoadXml(xml)
                    ' The XML goes through temp.xml in the application folder because
                    ' Comprobante.LoadFromFile and ReciboBAL.Save both take a file path.
                    ' StartCancelacion writes to the same file name. The file is deleted after the
                    ' save, and a failed delete is ignored.
                    Dim xmlPath As String = String.Format("{0}", System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "temp.xml"))
                    DocXml.Save(xmlPath)
                    Dim ComprobanteCfd As Comprobante = Comprobante.LoadFromFile(xmlPath)

                    Dim ReciboBAL As New CLS_ReciboBAL
                    ReciboBAL.ConnectionString = GuardataonnectionString

                    Dim LeyendaNod As String = String.Empty
                    Dim Result As String = ReciboBAL.Save(xmlPath, ComprobanteCfd, LeyendaNod, UUID)
                    Try
                        System.IO.File.Delete(xmlPath)
                    Catch
                    End Try
                    Return Result
                Catch ex As Exception
                    ' Any failure is rethrown as a new exception that keeps only the original
                    ' message.
                    Throw New Exception(ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Marks each UUID in a semicolon-separated list as cancelled in Guardata, each in its
            ''' own transaction, so one failure does not stop the rest. Returns a table mapping each
            ''' failed UUID to its error message; an empty table means every UUID succeeded. Counter
            ''' rises only for UUIDs that received a new master record.
            ''' </summary>
            Public Function StartCancelacion(ByVal ListUUID As String, ConnectionString As String, splashScreenManager As SplashScreenManager, Origen As String, ByRef Counter As Integer) As System.Collections.Hashtable
                Try
                    Dim Result As New System.Collections.Hashtable
                    ' Splitting on ';' keeps empty entries, such as the one after a trailing ';',
                    ' and they go through the loop like any other UUID. If a UUID is listed twice
                    ' and fails both times, the later message replaces the earlier one.
                    Dim listofUuids() As String = ListUUID.Split(";"c)
                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim BitacoraBAL As New CLS_BitacoraBAL
                    ' Each UUID gets a new log object. The Catch fills its fields only when no
                    ' step has filled them (Evento is empty).
                    Dim BitacoraInfo As New CLS_BitacoraInfo
                    Dim CfdComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                    Dim CompObj As New CLS_gComprobanteInfo
                    Dim xIndex As Integer = 0


                    Do While xIndex < listofUuids.Length

                        Dim uuid As String = listofUuids(xIndex)
                        BitacoraInfo = New CLS_BitacoraInfo

                        Dim kuenta As New CLS_ComprobanteInfo
                        Dim gMaestraInfo As CLS_gMaestraInfo
                        ' Creates a new transaction for each UUID and disposes it in Finally, so a
                        ' rollback undoes only that UUID's work.
                        Dim Transaction As New CLS_SqlCommandWithTransaction(ConnectionString)

                        Try

                            kuenta = GetComprobanteInfo(Origen, uuid)
                            If Not kuenta Is Nothing Then
                                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(uuid, Transaction)
                                ' Both flags are set on the same object: IsCancelledInGuardata
                                ' here and IsInGuardata inside UpdateComprobanteTable, which saves
                                ' them together.
                                kuenta.IsCancelledInGuardata = True
                                ' An existing master record (ID above 0) is refilled from the
                                ' voucher and saved over that ID. Otherwise a new record, a
                                ' gComprobante row and the additional books are created.
                                If Not gMaestraInfo Is Nothing AndAlso gMaestraInfo.ID > 0 Then
                                    UpdateComprobanteTable(kuenta, Origen, Transaction)
                                    Dim GuardataomasID = gMaestraInfo.ID

                                    ' FillgMaestraObject returns a new object without an ID, so
                                    ' the ID read above is put back before saving; the value Save
                                    ' returns then replaces it.
                                    gMaestraInfo = FillgMaestraObject(kuenta, Origen, ConnectionString)

                                    gMaestraInfo.ID = GuardataomasID
                                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction)
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    BitacoraInfo.Message = "El archivo existia en la base pero no estaba cancelado"
                                    Transaction.CommitTransaction()
                                    ' Lets the UI handle pending messages between UUIDs while this
                                    ' loop runs.
                                    Application.DoEvents()

                                Else
                                    UpdateComprobanteTable(kuenta, Origen, Transaction)
                                    gMaestraInfo = FillgMaestraObject(kuenta, Origen, ConnectionString)
                                    gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction)
                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)

                                    '1. Obtenemos el Comprobante
                                    CompObj = CreategComprobanteObject(gMaestraInfo.ID, gMaestraInfo.XML)

                                    ' The gComprobante row is saved in the same transaction as the
                                    ' master record, so both commit or roll back together.
                                    CfdComprobanteBAL.Save(CompObj, Transaction)

                                    BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                    ' The commit comes before the additional books are filled, so
                                    ' those books are not part of the transaction. An error from
                                    ' them is recorded in Result and in the log, and Counter is
                                    ' not incremented.
                                    Transaction.CommitTransaction()

                                    '2. Llenamos los libros adicionales
                                    Dim doc As New Xml.XmlDocument()
                                    doc.LoadXml(gMaestraInfo.XML)
                                    ' Uses the same temp.xml path in the application folder as
                                    ' FillReciboObject. Unlike there, a failed delete is rethrown
                                    ' into the Catch for this UUID.
                                    Dim xmlNewFile As String = String.Format("{0}", System.IO.Path.Combine(Application.StartupPath, "temp.xml"))
                                    doc.Save(xmlNewFile)
                                    Dim additionalBAL As New CLS_AdditionalComponentsBAL
                                    additionalBAL.ConnectionString = ConnectionString

                                    additionalBAL.FillAdditionalBooks(Origen, xmlNewFile, Nothing)
                                    Try
                                        File.Delete(xmlNewFile)
                                    Catch ex As Exception
                                        Throw ex
                                    End Try

                                    Counter += 1
                                    Application.DoEvents()
                                End If
                            Else
                                Throw New Exception("No se encontro un comprobanteInfo pudo ser que haya cancelado unos y otros no y que el click aqui, que se duplicaron los resultados de la lista de cancelacion, y por eso procesamos este hilo antes que el otro y los eliminamos de la tabla...")
                            End If
                        Catch ex As Exception
                            Transaction.RollBackTransaction()
                            Result(uuid) = ex.Message
                            ' The fallback fields are filled only when no FillBitacoraObject call
                            ' has run yet; after one has run, only Message changes.
                            If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                                BitacoraInfo.Evento = "Error al extraer el archivo"
                                BitacoraInfo.FechaDeEvento = Now.Date
                                BitacoraInfo.FechaImportacion = Now.Date
                                If Not kuenta Is Nothing Then
                                    BitacoraInfo.FileName = kuenta.FolioSeries
                                End If
                                BitacoraInfo.IdgMaestra = 0
                                BitacoraInfo.Origen = Origen
                                BitacoraInfo.Usuario = gUsuario.Login
                                BitacoraInfo.XML = "No se pudo leer el nombre del XML del PDF o ZIP"
                            End If
                            BitacoraInfo.Message = ex.Message
                        Finally
                            ' A log entry is saved in Finally for every UUID, whether it succeeded
                            ' or failed. On success, Message is the "existia" text for an existing
                            ' record and the default from FillBitacoraObject for a new one.
                            BitacoraBAL.Save(BitacoraInfo)
                            If Not Transaction Is Nothing Then Transaction.Dispose()
                        End Try
                        xIndex += 1
                    Loop
                    Return Result
                Catch ex As Exception
                    ' Errors outside the per-UUID Catch, such as a null ListUUID failing at Split,
                    ' are rethrown keeping only the message.
                    Throw New Exception(ex.Message)
                End Try
            End Function

        End Class
#End Region


    End Class

End Namespace
