' Imports CFDI invoices, identified by UUID, from an origin into the Guardata master tables, and
' refreshes a stored invoice's status with SAT. StartImportation runs one transaction per UUID.
' For each one it takes the payment form, payment method and place of issue from the invoice's
' operation, and falls back to the deserialized 3.2 or 3.3 XML when any of them is blank. An
' invoice already in the master only gets its source row updated. Otherwise the code saves the
' master row, the details, the taxes, the additional books and, for payment types, the payment
' data. Save_Pago does the same for one payment complement. Both write the master XML to
' LecturaCFDi.xml in the startup folder, and the later steps read the invoice back from that file
' path.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Xml
Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace Business
Partial Public Class CLS_IoXMLBAL

    ''' <summary>
    ''' Builds an empty table with 29 columns in the order of the array below. No rows are added.
    ''' </summary>
    Private Function GetdtCFDI() As DataTable
        Dim dtCFDI As New DataTable

        Dim Columns As String() = New String() {"Id",
                                                "Folio",
                                                "Serie",
                                                "Fecha",
                                                "RFC",
                                                "Nombre",
                                                "Subtotal",
                                                "Descuento",
                                                "IVA",
                                                "IEPS",
                                                "Total",
                                                "XmlFilePath",
                                                "Observaciones",
                                                "RazonSocial",
                                                "INDX",
                                                "UrlPDF",
                                                "NoAprobGobierno",
                                                "AduanaNumero",
                                                "AduanaFecha",
                                                "AduanaAduana",
                                                "CuentaPredial",
                                                "TipoCambio",
                                                "codigo",
                                                "FileName",
                                                "NamePDF",
                                                "NamePDFXSLT",
                                                "PathPDFXSLT",
                                                "NumRowEdited",
                                                "IsCorrect"}

        For Each field As String In Columns
            ' A DataColumn created with only a name has the String type, so amounts such as Total
            ' are held as text in this table.
            Dim dc As New DataColumn(field)
            dtCFDI.Columns.Add(dc)
        Next
        Return dtCFDI
    End Function


    ''' <summary>
    ''' Returns the header discount when it is not zero and ignores the line discounts. When the
    ''' header is zero, it sums only the positive line discounts. Example: a header of 0 with lines
    ''' of 10, 0 and 5 gives 15, while a header of 20 gives 20 whatever the lines hold. The sum is
    ''' built as a Double and converted to Decimal on return.
    ''' </summary>
    Private Function CalcularImpuestoPorDescontarV33(ByVal Comprobante As cfdv3_3.Comprobante) As Decimal
        Dim dblDescuentoCabecera As Double = Convert.ToDouble(Comprobante.Descuento)
        If dblDescuentoCabecera = 0 Then 'Extraer el Descuento de los Renglones y no esta en cabecera
            For intCont As Integer = 0 To Comprobante.Conceptos.Count - 1
                dblDescuentoCabecera += If(Comprobante.Conceptos(intCont).Descuento > 0, Convert.ToDouble(Comprobante.Conceptos(intCont).Descuento), 0)
            Next
        End If

        Return dblDescuentoCabecera
    End Function

    ''' <summary>
    ''' The 3.2 path has no fallback to the lines and returns only the header descuento, converted
    ''' from Double to Decimal.
    ''' </summary>
    Private Function CalcularImpuestoPorDescontarV32(ByVal Comprobante As cfdv3_2.Comprobante) As Decimal

        Return Convert.ToDouble(Comprobante.descuento)
    End Function

    ''' <summary>
    ''' Throws when no company is configured or its Id is 0. Otherwise it builds a master object
    ''' from the row, reads the UUID from the stamp in its stored XML, asks SAT for the invoice's
    ''' status and writes the change back to the master record.
    ''' </summary>
    Private Sub CambiarEstatusAnteriorSAT(ByVal rw As DataRow)
        Dim MinetraCompania As CLS_CompaniaInfo = (New CLS_CompaniaBAL()).GetCompaniaInfo()
        If MinetraCompania Is Nothing OrElse MinetraCompania.Id = 0 Then
            Throw New Exception("Debe estar configurada la compañía y la FechaInicial en Contabilidad Electrónica")
        End If

        Dim FAC As CLS_FacturakServiceProxy = New CLS_FacturakServiceProxy()
        FAC.ActiveService = FAC.FacturakServiceActive()
        Dim gMaestraBAL As CLS_gMaestraBAL = New CLS_gMaestraBAL()

        Dim GuardataObject As Object 'Aqui se guarda en Guardata
        GuardataObject = CreategMaestraObject(rw)


        ' When CreategMaestraObject returns Nothing, the row is passed over without any update or
        ' error.
        If GuardataObject IsNot Nothing Then
            ' GuardataObject is declared As Object, so every member used on it is late-bound, and
            ' a wrong member name fails only at run time.
            GuardataObject.UUID = rw.Item("UUID")
            Dim EsEmitido As Boolean = True
            Dim ProyeccionBool As Boolean = False

            Dim NumComprobantesSalienteRecuperados As Integer = 0
            Dim NumComprobantesSalienteNoFound As Integer = 0
            Dim g As CLS_gMaestraBAL = New CLS_gMaestraBAL()
            Dim gXMLXdoc As XmlDocument = New XmlDocument()
            Dim ds As DataSet = New DataSet()
            ' A stored XML that is not well formed throws an XmlException here, and the method
            ' ends with it.
            gXMLXdoc.LoadXml(CStr(GuardataObject.XML))

            Dim addendabal As CLS_AddendaBAL = New CLS_AddendaBAL()
            Dim addendaNode As XmlNode = addendabal.GetAddendaNode(gXMLXdoc.InnerXml)
            Dim addenda As XmlNode = Nothing
            Dim documentReader As XmlNodeReader
            ' The addenda is removed from its parent before the DataSet is filled, so its custom
            ' elements do not become inferred tables. Reading then starts at that parent node
            ' instead of the whole document.
            If addendaNode IsNot Nothing Then
                addenda = addendaNode
                Dim padre As XmlNode = addenda.ParentNode
                Dim padredoc As XmlDocument = padre.OwnerDocument
                padre.RemoveChild(addenda)
                Dim textWriter As StringWriter = New StringWriter()
                Dim xw As XmlTextWriter = New XmlTextWriter(textWriter)
                padredoc.WriteTo(xw)
                documentReader = New XmlNodeReader(padre)
            Else
                documentReader = New XmlNodeReader(gXMLXdoc)

            End If

            ' ReadXml infers one table per element that has children or attributes, named after
            ' the element, and the stamp lookup below depends on those inferred names.
            ds.ReadXml(documentReader)

            ' If the inferred DataSet has no stamp table, or that table has no rows, the lookup
            ' below throws and the method ends with that exception.
            Dim tablaguardata As DataTable = New DataTable()
            ' The UUID is read as text from the stamp's table, as the 3.3 import reads it.
            Dim foliofiscalguardata As String = ds.Tables(p.a(917050697)).Rows(0)(p.a(917077756)).ToString()


            ' EstatusAnteSAT is called with the emitter RFC, the receiver RFC, the total as a
            ' Double and the stamp's UUID, and returns the status text compared below.
            Dim comprobante As BusinessLayer.CLS_ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL()
            Dim gMaestraBAL2 As CLS_gMaestraBAL = New CLS_gMaestraBAL()

            'Validamos que este el comprobante en SAT para su recuperacion
            Dim estatusCancelacion As String = comprobante.EstatusAnteSAT(CStr(GuardataObject.RFCEmisor), CStr(GuardataObject.RFCReceptor), Convert.ToDouble(GuardataObject.Total), foliofiscalguardata)

            ' Only these two states, which EstatusAnteSAT gives in upper case, lead to an update.
            ' "VIGENTE" keeps the invoice active with an observation, and "CANCELADO" marks it
            ' cancelled with Estatus "C". Any other answer counts as not found and nothing is written.
            If estatusCancelacion = "VIGENTE" Or estatusCancelacion = "CANCELADO" Then
                ' Marks that SAT gave one of the two recognized answers. EsEmitido then tells the
                ' cancelled answer apart from the active one.
                ProyeccionBool = True

                If estatusCancelacion = "VIGENTE" Then

                    EsEmitido = True
                End If

                If estatusCancelacion = "CANCELADO" Then

                    EsEmitido = False
                End If
            End If

            If ProyeccionBool Then
                ' A cancelled answer sets Cancelado, Estatus "C" and NoAprobacion together.
                If Not EsEmitido Then
                    NumComprobantesSalienteRecuperados += 1
                    GuardataObject.Cancelado = True
                    GuardataObject.Estatus = "C"
                    GuardataObject.NoAprobacion = True
                Else
                    ' An active answer leaves Estatus as it was. It only clears Cancelado, sets
                    ' the observation and sets NoAprobacion.
                    GuardataObject.Cancelado = False
                    GuardataObject.Observaciones = "Actualización Automática en Estatus Anterior a SAT (Réplica en Guardata para evitar recuperación)"
                    GuardataObject.NoAprobacion = True
                End If

                ' The CType throws InvalidCastException if CreategMaestraObject returned a type
                ' other than CLS_gMaestraInfo. The returned count does not change what happens
                ' next.
                If gMaestraBAL2.ActualizarFechaCambioEstatus(CType(GuardataObject, CLS_gMaestraInfo)) > 0 Then
                End If
            Else
                NumComprobantesSalienteNoFound += 1
            End If

            ' Pumps the Windows Forms message queue so the calling form keeps repainting while the
            ' work runs.
            Application.DoEvents()
        End If
    End Sub


    Partial Public Class CLS_Interface2GuardataCore

#Region "Objetos y Variables"
        Private cls_book As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

#End Region

#Region "Métodos Fiscales"

        ''' <summary>
        ''' ListUUID is split on ';'. A trailing separator yields an empty UUID that is processed
        ''' like any other. Each UUID gets its own transaction, so a failure rolls back only that
        ''' invoice. The result maps each failed UUID to its error message and is empty when all
        ''' succeed. If the same UUID fails twice in one list, the later message replaces the
        ''' earlier one.
        ''' </summary>
        Public Function StartImportation(ByVal ListUUID As String, ByVal ConnectionString As String, ByVal Origen As String) As Hashtable
            ' Any exception outside the per-UUID handler returns Nothing, for example a Nothing
            ' ListUUID failing in Split or a log save throwing in the Finally. Callers must tell
            ' Nothing (the batch stopped) apart from an empty table (every UUID succeeded).
            Try

                Dim dic As New Hashtable()
                ' Example: "A;B" gives two passes of the loop, for "A" and then "B".
                Dim arrListUUID() As String = ListUUID.Split(";"c)
                Dim gMaestraBAL As New CLS_gMaestraBAL()
                Dim BitacoraBAL As New CLS_BitacoraBAL()
                Dim Bitacora As New CLS_BitacoraInfo()
                Dim ComprobanteBal As New CLS_ComprobanteBAL()
                Dim comprobante As New CLS_gComprobanteInfo()
                Dim GuardataObject As CLS_gMaestraInfo 'Aqui se guarda en Guardata
                Dim ComprobanteInfo As CLS_ComprobanteInfo
                Dim TrasladosBAL As New CLS_gTrasladosBAL()
                Dim RetencionesBAL As New CLS_gRetencionesBAL()

                For i As Integer = 0 To arrListUUID.Length - 1
                    Dim UUID As String = arrListUUID(i)
                    ' A fresh info object and log entry are made for each UUID, so a failure does
                    ' not log data left over from the previous invoice.
                    ComprobanteInfo = New CLS_ComprobanteInfo()
                    Bitacora = New CLS_BitacoraInfo()

                    ' Each UUID gets its own transaction object, which the Finally below disposes
                    ' whatever the outcome.
                    Dim sqlTransaction As New CLS_SqlCommandWithTransaction(ConnectionString) 'Transaccion


                    Try
                        ' Reads the invoice from the origin inside this UUID's transaction.
                        ComprobanteInfo = GetComprobanteInfo(Origen, UUID, sqlTransaction)

                        Dim Forma_de_pago_cfdi As String = String.Empty
                        Dim Metodo_de_pago_cfdi As String = String.Empty
                        Dim LugarExpedicion_cfdi As String = String.Empty
                        Dim Tipo_Comprobante As String = String.Empty

                        ' Any failure while looking up the series or the operation is swallowed
                        ' and leaves the three values empty, which sends the code to the XML
                        ' fallback below.
                        Try
                            ' The series is found from the invoice's FolioSeries, and the
                            ' operation from that series and the invoice's OperationId.
                            Dim operacion As CLS_OperacionInfo = (New CLS_OperacionBAL()).GetOperacion((New CLS_SerieBAL()).GetSeriesBySerie(ComprobanteInfo.FolioSeries), ComprobanteInfo.OperationId)

                            If operacion IsNot Nothing Then
                                Forma_de_pago_cfdi = operacion.FormaPago
                                Metodo_de_pago_cfdi = operacion.MetodoPago
                                ' The place of issue is copied from the invoice only when an
                                ' operation was found. Otherwise it stays empty for the XML
                                ' fallback.
                                LugarExpedicion_cfdi = ComprobanteInfo.LugarExpedicion
                            End If
                        Catch
                        End Try

                        ' Each value is filled from the XML only if it is still blank, so values
                        ' from the operation take priority. Tipo_Comprobante is set only on the
                        ' 3.3 path and stays empty for 3.2.
                        If String.IsNullOrWhiteSpace(Forma_de_pago_cfdi) OrElse String.IsNullOrWhiteSpace(Metodo_de_pago_cfdi) OrElse String.IsNullOrWhiteSpace(LugarExpedicion_cfdi) Then
                            ' A version other than "3.2" or "3.3" matches no case, and the values
                            ' stay as the operation left them.
                            Select Case ComprobanteInfo.Version.ToString()
                                Case "3.2"
                                    Dim comp32 As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante()
                                    ' An XML that cannot be deserialized throws and is handled by
                                    ' the per-UUID catch, which records the UUID as failed.
                                    comp32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.Deserialize(ComprobanteInfo.CFDXML)

                                    If String.IsNullOrWhiteSpace(Forma_de_pago_cfdi) Then
                                        Forma_de_pago_cfdi = comp32.formaDePago
                                    End If

                                    If String.IsNullOrWhiteSpace(Metodo_de_pago_cfdi) Then
                                        Metodo_de_pago_cfdi = comp32.metodoDePago
                                    End If

                                    If String.IsNullOrWhiteSpace(LugarExpedicion_cfdi) Then
                                        LugarExpedicion_cfdi = comp32.LugarExpedicion
                                    End If
                                Case "3.3"
                                    Dim comp33 As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante()
                                    comp33 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.Deserialize(ComprobanteInfo.CFDXML)


                                    If String.IsNullOrWhiteSpace(Forma_de_pago_cfdi) Then
                                        Forma_de_pago_cfdi = comp33.FormaPago
                                    End If

                                    If String.IsNullOrWhiteSpace(Metodo_de_pago_cfdi) Then
                                        Metodo_de_pago_cfdi = comp33.MetodoPago
                                    End If

                                    If String.IsNullOrWhiteSpace(LugarExpedicion_cfdi) Then
                                        LugarExpedicion_cfdi = comp33.LugarExpedicion
                                    End If

                                    If String.IsNullOrWhiteSpace(Tipo_Comprobante) Then
                                        ' Holds the name of the enum member, which is compared
                                        ' with "PAGO" further down.
                                        Tipo_Comprobante = comp33.TipoDeComprobante.ToString()
                                    End If
                            End Select
                        End If

                        ' Looks the UUID up in the master inside the same transaction. An ID above
                        ' 0 means it was already imported.
                        GuardataObject = gMaestraBAL.GetEntityObjectsByUUID(UUID, sqlTransaction)

                        ' An already imported invoice only has its source row updated and a log
                        ' entry written. No details or taxes are saved again.
                        If GuardataObject IsNot Nothing AndAlso GuardataObject.ID > 0 Then
                            'Solo Insertamos en la bitacora
                            Bitacora = FillBitacoraObject(GuardataObject)
                            Bitacora.Message = "Comprobante se encuentra en Guardata Core, Se realiza Actualizacion de Estatus y Forma Pago"
                            UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTransaction)

                            sqlTransaction.CommitTransaction()
                            Application.DoEvents()

                        Else
                            ' The source row is updated within the transaction before the master
                            ' object is built from the invoice.
                            UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTransaction)
                            'Aqui se guarda en el master
                            GuardataObject = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)

                            ' Example: a FormaDePago of "03" gives 3 and is kept, while Nothing or
                            ' "0" is replaced. MetodoDePago is replaced only together with it.
                            ' Text that CDbl cannot convert throws, and the UUID is recorded as
                            ' failed.
                            If GuardataObject.FormaDePago Is Nothing OrElse CDbl(GuardataObject.FormaDePago) <= 0 Then
                                GuardataObject.FormaDePago = Forma_de_pago_cfdi
                                GuardataObject.MetodoDePago = Metodo_de_pago_cfdi
                            End If

                            ' Only a lower-case "p" is turned into "P", and only when the XML's
                            ' type name reads "PAGO" in any letter case.
                            If Not String.IsNullOrEmpty(Tipo_Comprobante) AndAlso Tipo_Comprobante.ToUpper() = "PAGO" AndAlso GuardataObject.TipoComprobante.ToLower() = "p" Then
                                GuardataObject.TipoComprobante = "P"

                            End If

                            GuardataObject.LugarExpedicion = LugarExpedicion_cfdi
                            ' Save receives Nothing where Save_Pago passes the transaction,
                            ' together with the connection string. The returned ID becomes the key
                            ' that the details, taxes and payment rows below are saved under.
                            GuardataObject.ID = gMaestraBAL.Save(GuardataObject, Nothing, Nothing, ConnectionString)


                            ' Needs a saved ID and a stored type that reads "PAGO" or "P" in any
                            ' letter case.
                            If GuardataObject.ID > 0 AndAlso (GuardataObject.TipoComprobante.ToUpper() = "PAGO" OrElse GuardataObject.TipoComprobante.ToUpper() = "P") Then
                                ' The payment data is saved with the connection string and the
                                ' stored XML, not with this UUID's transaction.
                                Save_Pago_Guardata(Origen, ConnectionString, GuardataObject.ID, ComprobanteInfo.UUID, GuardataObject.XML)
                            End If

                            ' The log entry is built from the saved object, so it carries the new
                            ' master ID.
                            Bitacora = FillBitacoraObject(GuardataObject)


                            'Aqui hace la inserccion de Detalles y Objeto CFDI Comprobante
                            Dim discdocument As New XmlDocument()
                            discdocument.LoadXml(GuardataObject.XML)
                            ' Writes to a fixed path in the startup folder, which must be
                            ' writable, because the builders and loaders below take a file path.
                            ' Any file left there before is overwritten.
                            discdocument.Save(System.IO.Path.Combine(Application.StartupPath, "LecturaCFDi.xml"))
                            ' The one-row table only holds the file path, which the calls below
                            ' read back with CStr.
                            Dim discdt = New DataTable()
                            discdt.Columns.Add("XmlFilePath")
                            Dim discRow = discdt.NewRow()
                            discRow("XmlFilePath") = System.IO.Path.Combine(Application.StartupPath, "LecturaCFDi.xml")
                            discdt.Rows.Add(discRow)

                            ' Any version other than "3.3" is treated as 3.2 here, unlike the
                            ' Select Case above.
                            If ComprobanteInfo.Version = "3.3" Then
                                comprobante = CreategComprobanteObject(CStr(discRow("XmlFilePath")), GuardataObject.ID, "3.3", String.Empty)
                            Else
                                comprobante = CreategComprobanteObject(CStr(discRow("XmlFilePath")), GuardataObject.ID, "3.2", String.Empty)
                            End If
                            'Aquí se actualiza el CFDXML Detalle/Traslados/Retenciones de cada Concepto si es tipo de CFDI Ingreso/Egreso
                            ComprobanteBal.Save(comprobante, sqlTransaction)

                            Bitacora = FillBitacoraObject(GuardataObject)
                            'Aqui Termina Detalles y Comprobante

                            sqlTransaction.CommitTransaction()

                            ' Everything from here runs after the commit. If a step throws, the
                            ' UUID is recorded as failed, while the master row and details already
                            ' committed stay in place.
                            Dim cls_addBook As New CLS_AdditionalComponentsBAL With {.ConnectionString = ConnectionString}
                            cls_addBook.FillAdditionalBooks(Origen, System.IO.Path.Combine(Application.StartupPath, "LecturaCFDi.xml"), Nothing)

                            If ComprobanteInfo.Version = "3.3" Then
                                ' The file is loaded again as a typed object only to check whether
                                ' it has any transfers or withholdings before those lists are
                                ' built.
                                Dim discComprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(CStr(discRow("XmlFilePath")))
                                If discComprobante.Impuestos.Traslados.Count > 0 Then
                                    ' Each transfer tax is saved on its own call through the
                                    ' connection string, under the new master ID.
                                    Dim ListgTras As List(Of CLS_gTrasladosInfo) = ImpuestosTrasladosComprobante(CStr(discRow("XmlFilePath")), GuardataObject.ID, "3.3")
                                    For Each gTraslado As CLS_gTrasladosInfo In ListgTras
                                        TrasladosBAL.Save(gTraslado, ConnectionString)
                                    Next
                                End If

                                If discComprobante.Impuestos.Retenciones.Count > 0 Then
                                    ' Withholdings follow the same pattern as the transfers and
                                    ' are saved one by one under the master ID.
                                    Dim ListgRet As List(Of CLS_gRetencionesInfo) = ImpuestosRetencionesComprobante(CStr(discRow("XmlFilePath")), GuardataObject.ID, "3.3")
                                    For Each gRetencion As CLS_gRetencionesInfo In ListgRet
                                        RetencionesBAL.Save(gRetencion, ConnectionString)
                                    Next
                                End If
                            Else
                                ' The 3.2 branch mirrors the 3.3 one, with the version passed as
                                ' "3.2" to the tax list builders.
                                Dim discComprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(CStr(discRow("XmlFilePath")))
                                If discComprobante.Impuestos.Traslados.Count > 0 Then
                                    Dim ListgTras As List(Of CLS_gTrasladosInfo) = ImpuestosTrasladosComprobante(CStr(discRow("XmlFilePath")), GuardataObject.ID, "3.2")
                                    For Each gTraslado As CLS_gTrasladosInfo In ListgTras
                                        TrasladosBAL.Save(gTraslado, ConnectionString)
                                    Next
                                End If

                                If discComprobante.Impuestos.Retenciones.Count > 0 Then
                                    Dim ListgRet As List(Of CLS_gRetencionesInfo) = ImpuestosRetencionesComprobante(CStr(discRow("XmlFilePath")), GuardataObject.ID, "3.2")
                                    For Each gRetencion As CLS_gRetencionesInfo In ListgRet
                                        RetencionesBAL.Save(gRetencion, ConnectionString)
                                    Next
                                End If
                            End If

                            ' The delete has its own Try, so an invoice that has already been
                            ' saved is not reported as failed because the file could not be
                            ' removed. When an earlier step throws, this line is never reached and
                            ' the file stays until the next run overwrites it.
                            Try
                                System.IO.File.Delete(System.IO.Path.Combine(Application.StartupPath, "LecturaCFDi.xml"))
                            Catch
                                'ignorar
                            End Try

                            Application.DoEvents()
                        End If
                    Catch ex As Exception
                        ' The indexer adds the UUID or replaces its message. A failure before
                        ' GetEntityObjectsByUUID leaves the log entry holding only this message.
                        sqlTransaction.RollBackTransaction()
                        dic(UUID) = ex.Message
                        Bitacora.Message = ex.Message
                    Finally
                        sqlTransaction.Dispose()
                        ' A log entry is saved for every UUID, whether it succeeded or failed. If
                        ' this save throws, the outer Catch returns Nothing for the whole batch.
                        BitacoraBAL.Save(Bitacora)
                    End Try
                Next
                Return dic
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns 1 only when a new payment complement is saved with its receipts and log entry.
        ''' It returns 0 when the UUID is empty, when the complement already exists, or on any
        ''' error.
        ''' </summary>
        Public Function Save_Pago(ByVal Origen As String, ByVal GuardataonnectionString As String, ByVal Num_Doc As String, ByVal UUID As String) As Integer
            Dim flg_success As Integer = 0
            Dim GuardataObject As CLS_gMaestraInfo 'Aqui se guarda en Guardata
            Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
            Dim sqlTransaction As New CLS_SqlCommandWithTransaction(GuardataonnectionString) 'Transaccion
            Dim BitacoraBAL As New CLS_BitacoraBAL() With {
                .ConnectionString = GuardataonnectionString
            }
            Dim Bitacora As New CLS_BitacoraInfo()


            Try


                ' Declared As Object, so the Save call on comprobante is late-bound.
                Dim comprobante As Object = New CLS_ComprobanteBAL()
                Dim complete As Object = New CLS_gComprobanteInfo()
                Dim cls_reci As New CLS_ReciboBAL()

                ComprobanteInfo = New CLS_ComprobanteInfo()


                Dim objRecepcion As New CLS_RecepcionPagosBAL()
                Dim cls_pagoBAL As New CLS_ComplementosPagosBAL()

                Dim gMaestraBAL As New CLS_gMaestraBAL()
                Bitacora = New CLS_BitacoraInfo()
                sqlTransaction.Dispose()
                ' The transaction used below is the one created here. The Finally disposes
                ' whichever one is current.
                sqlTransaction = New CLS_SqlCommandWithTransaction(GuardataonnectionString)


                ' An empty UUID skips all work and returns 0 without writing a log entry.
                If Not String.IsNullOrEmpty(UUID) Then
                    'Saber si existe esa operación dentro de CFDIxComplemetos

                    Dim pago As String = CStr(CType(objRecepcion.GetCFDXMLByPagos(Num_Doc, UUID), DataRow)("CFDXMLPagos"))

                    ' The payment XML read just above comes from the row's CFDXMLPagos column. If
                    ' GetCFDXMLByPagos returns Nothing, that read throws before anything is
                    ' written.
                    If Not cls_pagoBAL.GetCompPagoByOperationID(UUID, GuardataonnectionString) Then
                        'No existe en la tabla CFDICxComplmentos
                        ComprobanteInfo = GetComprobanteInfo(Origen, UUID)

                        ' Here the invoice was read without the transaction, but the source update
                        ' runs inside it.
                        UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTransaction)
                        GuardataObject = FillgMaestraObject(ComprobanteInfo, Origen, GuardataonnectionString)

                        ' Unlike StartImportation, the master save receives the transaction, so it
                        ' commits or rolls back together with the details.
                        GuardataObject.ID = gMaestraBAL.Save(GuardataObject, Nothing, sqlTransaction)

                        Bitacora = FillBitacoraObject(GuardataObject)

                        'Aqui hace la inserccion de Detalles y Objeto CFDI Comprobante
                        Dim discdocument As New XmlDocument()
                        discdocument.LoadXml(GuardataObject.XML)

                        ' Uses the same fixed file as StartImportation, and this method does not
                        ' delete it.
                        discdocument.Save(System.IO.Path.Combine(Application.StartupPath, "LecturaCFDi.xml"))

                        Dim discdt = New DataTable()
                        discdt.Columns.Add("XmlFilePath")

                        Dim discRow = discdt.NewRow()
                        discRow("XmlFilePath") = System.IO.Path.Combine(Application.StartupPath, "LecturaCFDi.xml")

                        discdt.Rows.Add(discRow)

                        'Se pasan estos valores que pide el objeto pero no existe en la tabla de los complementos por lo se dejan Vacios
                        'El objeto a llenar tiene mas campos de los que se necesitan por lo que los faltantes se pasan vacios

                        complete = CreategComprobanteObject(CStr(discRow("XmlFilePath")), GuardataObject.ID, "3.3", String.Empty)
                        ' complete is always built as version 3.3, and this late-bound Save writes
                        ' it within the transaction.
                        comprobante.Save(complete, sqlTransaction)

                        Bitacora = FillBitacoraObject(GuardataObject)
                        Bitacora.Message = "Pago Registrado."
                        sqlTransaction.CommitTransaction()

                        ' Runs after the commit and outside the transaction. If it throws, the
                        ' header and details stay saved, the log entry records the error and the
                        ' function returns 0.
                        cls_reci.Save3_3Pagos(pago, GuardataObject.ID, GuardataonnectionString, False)

                        ' This log entry is saved only after Save3_3Pagos returns. If Save3_3Pagos
                        ' throws, the catch saves the entry with the error message instead.
                        BitacoraBAL.Save(Bitacora)

                        flg_success = 1
                    Else
                        ' For a complement that already exists, only the source row is updated and
                        ' logged. flg_success stays 0 even though nothing failed.
                        GuardataObject = gMaestraBAL.GetEntityObjectsByUUID(UUID, sqlTransaction)
                        ComprobanteInfo = GetComprobanteInfo(Origen, UUID)

                        UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTransaction)

                        Bitacora = FillBitacoraObject(GuardataObject)
                        Bitacora.Message = "Existe en Guardata y su registro en la BD Facturak CFDIxComplementos."

                        sqlTransaction.CommitTransaction()
                        BitacoraBAL.Save(Bitacora)
                    End If
                End If
            Catch ex As Exception
                sqlTransaction.RollBackTransaction()
                ' A log entry with no Evento yet, meaning the failure came before
                ' FillBitacoraObject, is given an "Error" event, today's date, the folio series
                ' when the invoice was read, master ID 0, the origin and the current user.
                If Bitacora Is Nothing OrElse String.IsNullOrEmpty(Bitacora.Evento) Then
                    Bitacora.Evento = "Error"
                    Bitacora.FechaDeEvento = Now.Date
                    Bitacora.FechaImportacion = Now.Date
                    If ComprobanteInfo IsNot Nothing Then
                        Bitacora.FileName = ComprobanteInfo.FolioSeries
                    End If
                    Bitacora.IdgMaestra = 0
                    Bitacora.Origen = Origen
                    Bitacora.Usuario = gUsuario.Login
                    Bitacora.XML = "Proceso Terminado"
                End If
                Bitacora.Message = ex.Message
                BitacoraBAL.Save(Bitacora)
            Finally
                ' The null-conditional operator calls Dispose only when sqlTransaction is not
                ' Nothing.
                sqlTransaction?.Dispose()
            End Try
            Return flg_success
        End Function

#End Region

    End Class
End Class
End Namespace
