' Imports CFDI 3.3 XML files into the business layer, re-checks a stored document's status, and
' feeds downloaded XML payloads through that import. importar_comprobante3_3 reads the file named
' in the row twice: as a DataSet with addenda and complements stripped, and as a typed
' Comprobante. It then takes one of three save paths: payroll receipts, payment (P) documents, or
' an ordinary voucher. Every path reports back through the row's ResultMessage and IdgMaestra
' columns and the BitacoraInfo object. ImportResults writes each payload to a temporary file and
' passes it to ImportDocument and ImportComprobante, using the form fields maxInsert and
' MessagePercentage to track progress.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Namespace Forms
Partial Public Class ComprobanteImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' The row must supply FullFileName and Origen. On success it receives ResultMessage "Importado
    ''' ok" and the saved IdgMaestra. A failed master save throws in the payment and ordinary
    ''' branches, but in the payroll branch that receipt is simply skipped.
    ''' </summary>
    Private Sub importar_comprobante3_3(ByVal Row As DataRow, ByVal BitacoraInfo As CLS_BitacoraInfo)
        Dim gMaestraBAL = New CLS_gMaestraBAL
        Dim gComprobanteBAL = New CLS_gComprobanteBAL
        Dim BitacoraBAL = New CLS_BitacoraBAL
        Dim gTrasladosBAL = New CLS_gTrasladosBAL
        Dim gRetencionesBAL = New CLS_gRetencionesBAL
        Dim ReciboBAL = New CLS_ReciboBAL
        ' Stays empty unless the DataSet holds a Nomina table whose first row has Version "1.2",
        ' so any other payroll version falls through to the payment or ordinary branch.
        Dim colletionRecibos As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity) = New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
        ' Indexed by iConteo in the receipt loop. It therefore needs an entry for every receipt
        ' processed, taken from Save3_3_List or from the ClaveNomina values appended in the loop;
        ' otherwise the index throws.
        Dim uuidCollection As List(Of String) = New List(Of String)
        ' Receipt counter: 0 keeps the original uuid, and later receipts get "-1", "-2" and so on
        ' appended.
        Dim iConteo As Integer = 0


        Dim IoBAL = New CLS_IoXMLBAL
        Dim ComprobanteInfo = New CLS_ComprobanteInfo
        ' The two Replace calls turn the mis-decoded two-character sequences back into ü and Ü
        ' before the XML is parsed.
        ComprobanteInfo.CFDXML = IoBAL.ReadTextFile(Row("FullFileName").ToString.Trim, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
        ' Addenda and complement nodes are removed from CFDXML only, which feeds the DataSet
        ' below; the typed object c is loaded from the file itself and keeps everything.
        IoBAL.RemoveAddendaNode(ComprobanteInfo)
        IoBAL.RemoveComplementosNode(ComprobanteInfo)

        Dim reader = New IO.StringReader(ComprobanteInfo.CFDXML)
        Dim Cfd As DataSet = New DataSet
        ' ReadXml infers one table per element name, so the "Nomina" table checked below exists
        ' only if such an element survives the stripping above.
        Cfd.ReadXml(reader)
        ' The master record is built from the row, not from CFDXML, and is reused and mutated for
        ' every record this method saves.
        Dim maestraObj As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)

        Dim c = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(Row("FullFileName"))

        If maestraObj Is Nothing Then
            Throw New Exception("No he podido crear el objeto gMaestraInfo")
        End If
        Dim uuid As String = maestraObj.uuid
        ' Replaces whatever discount CreategMaestraObject set with the value from the typed
        ' document; the payroll loop overrides it again per receipt.
        maestraObj.Descuento = GetDescuento33(c)

        If Cfd IsNot Nothing Then
            If Cfd.Tables.Contains("Nomina") Then
                If Cfd.Tables("Nomina").Rows.Count > 0 Then

                    If Cfd.Tables("Nomina").Columns.Contains("Version") Then

                        If Cfd.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                            colletionRecibos = ReciboBAL.CreateNomina12Object3_3_List(Cfd, c)
                        End If

                    End If

                End If
            End If
        End If

        ' strXml is passed in but not read afterwards in this method.
        If maestraObj.Origen = "Recibos de Nómina" Then
            Dim strXml As String = String.Empty
            ReciboBAL.Save3_3_List(Row("FullFileName"), colletionRecibos, c, uuidCollection, strXml, maestraObj.uuid)
        End If

        ' Additional books are filled from the six check boxes, passed by position in this fixed
        ' order, whatever branch follows.
        If Not String.IsNullOrEmpty(Row("Origen")) Then
            Dim vAdicionales = New List(Of Boolean)
            vAdicionales.Add(ClienteCheckEdit.Checked)
            vAdicionales.Add(ProveedorCheckEdit.Checked)
            vAdicionales.Add(TrabajadorCheckEdit.Checked)
            vAdicionales.Add(ProductoCheckEdit.Checked)
            vAdicionales.Add(ProdProveedorCheckEdit.Checked)
            vAdicionales.Add(ProdTrabajadorCheckEdit.Checked)
            Dim BAL_A_C = New CLS_AdditionalComponentsBAL
            BAL_A_C.FillAdditionalBooks(maestraObj.Origen, Row("FullFileName"), vAdicionales)
        End If

        ' Payroll path: one master record, one comprobante and one set of tax rows per receipt,
        ' all sharing the same maestraObj instance.
        If colletionRecibos IsNot Nothing AndAlso colletionRecibos.Count > 0 Then
            If colletionRecibos.Count > 0 Then

                For Each RI In colletionRecibos

                    ' Example: TotalPercepciones 10000, TotalOtrosPagos 500 and TotalDeducciones
                    ' 1500 give Subtotal 10500, Total 9000 and Descuento 1500.
                    Dim suma As Decimal = RI.TotalPercepciones + RI.TotalOtrosPagos
                    Dim neto As Decimal = suma - RI.TotalDeducciones
                    Dim descuento As Decimal = RI.TotalDeducciones

                    ' The current ClaveNomina is appended before
                    ' FillgMaestraObjectWithRecibo12_3_3_List runs, and ClaveNomina is then
                    ' overwritten with the entry at iConteo, not with the value just filled in.
                    If Not String.IsNullOrEmpty(maestraObj.ClaveNomina) Then
                        uuidCollection.Add(maestraObj.ClaveNomina)
                    End If

                    ReciboBAL.FillgMaestraObjectWithRecibo12_3_3_List(maestraObj, RI)
                    maestraObj.ClaveNomina = uuidCollection(iConteo)

                    If iConteo > 0 Then
                        ' Built from the saved base uuid, not from maestraObj.uuid, so suffixes
                        ' never stack: base X yields X, X-1, X-2 for three receipts.
                        maestraObj.uuid = String.Format("{0}-{1}", uuid, iConteo)
                    End If

                    maestraObj.Subtotal = suma
                    maestraObj.Total = neto
                    maestraObj.Descuento = descuento
                    ' A non-positive id skips the detail rows for this receipt, but iConteo still
                    ' advances below.
                    Dim maestraId As Integer = gMaestraBAL.Save(maestraObj, Row("FullFileName"), Nothing)

                    If maestraId > 0 Then
                        Row("ResultMessage") = "Creando detalle.."
                        ' The comprobante is built from the row with document-level amounts, so
                        ' its UUID and totals are overwritten with this receipt's values.
                        Dim gComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, maestraId, "3.3", "")

                        If gComprobante Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")

                        If iConteo > 0 Then
                            gComprobante.UUID = String.Format("{0}-{1}", uuid, iConteo)
                        End If

                        gComprobante.Subtotal = suma
                        gComprobante.Total = neto
                        gComprobante.Descuento = descuento

                        gComprobanteBAL.Save(gComprobante)

                        ' Whether tax rows are written depends on the whole document (c), and the
                        ' same document taxes are saved again under each receipt's maestraId.
                        If c.Impuestos.Retenciones.Count > 0 Then
                            For Each IR In CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, maestraId, "3.3")

                                gRetencionesBAL.Save(IR)
                            Next
                        End If

                        If c.Impuestos.Traslados.Count > 0 Then
                            For Each IT In CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, maestraId, "3.3")
                                gTrasladosBAL.Save(IT)
                            Next
                        End If

                        If c.TipoDeComprobante = Facturak.c_TipoDeComprobante.P Then
                            ReciboBAL.Save3_3Pagos(Row("FullFileName"), maestraId, gMaestraBAL.ConnectionString, True)
                        End If

                        ' Uses the ClaveNomina and suffixed uuid from this iteration, so it must
                        ' run after both are set above.
                        ReciboBAL.ActualizarComprobanteIdXUUID(maestraObj.ClaveNomina, maestraObj.uuid)

                        Row("ResultMessage") = "Importado ok"
                        BitacoraInfo.IdgMaestra = maestraId
                        Row("IdgMaestra") = maestraId
                        BitacoraInfo.Message = Row("ResultMessage")
                    End If

                    ' Incremented whether or not the save succeeded, keeping the uuid suffix and
                    ' the uuidCollection index in step.
                    iConteo += 1

                    'area destinada a resetear cada una de las variables para reusarlas en cada recibo
                    maestraObj.ID = 0
                Next

            End If
        ElseIf c.TipoDeComprobante = Facturak.c_TipoDeComprobante.P Then

            ' Payment path: one master and one comprobante per CLS_Pago, each suffixed like
            ' payroll receipts. A Nothing list writes nothing and leaves ResultMessage untouched.
            Dim cpBAL As New CLS_ComplementosPagosBAL()
            Dim listPagos As List(Of CLS_Pago) = cpBAL.GetListPagosFromXML(Row("FullFileName"), True)

            If listPagos IsNot Nothing Then

                ' After the loop this holds only the last payment's id, which is what the row and
                ' log report.
                Dim gMaestraId As Integer = 0
                Dim iConteoDocs As Integer = 0
                ' The base uuid is captured before the loop starts changing maestraObj.uuid.
                Dim uuidDocs As String = maestraObj.uuid

                For Each pv As CLS_Pago In listPagos
                    maestraObj.ID = 0
                    ' Convert.ToDateTime throws on an unparseable FechaPago, which aborts the
                    ' remaining payments.
                    maestraObj.FechaPago = Convert.ToDateTime(pv.FechaPago)
                    maestraObj.MontoPago = pv.Monto
                    maestraObj.IsValid = True

                    If iConteoDocs > 0 Then
                        maestraObj.uuid = String.Format("{0}-{1}", uuidDocs, iConteoDocs.ToString)
                    End If

                    gMaestraId = gMaestraBAL.Save(maestraObj, Row("FullFileName"), Nothing)
                    ' A failed save throws after earlier payments were already written, so partial
                    ' imports can remain.
                    If gMaestraId <= 0 Then Throw New Exception("No he podido guardar la informacion de gMaestraInfo")

                    Dim gComprtobanteObjPago As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, gMaestraId, "3.3", "")

                    If iConteoDocs > 0 Then
                        gComprtobanteObjPago.UUID = String.Format("{0}-{1}", uuidDocs, iConteoDocs.ToString)
                    End If

                    gComprobanteBAL.Save(gComprtobanteObjPago)

                    ' Ids chain downward: the master id goes into the payment, Insert2 returns
                    ' pagoID for documents and taxes, and Insert4 returns impId for that tax's
                    ' retentions and transfers. Each insert needs its parent's id first.
                    pv.OperacionId = gMaestraId
                    Dim pagoID = cpBAL.Insert2(pv, gMaestraBAL.ConnectionString)

                    For Each dr As CLS_DoctoRelacionado In pv.Documentos
                        dr.OperacionId = pagoID
                        cpBAL.Insert3(dr, gMaestraBAL.ConnectionString)
                    Next

                    For Each cimp As CLS_Impuestos In pv.Impuestos
                        cimp.OperacionId = pagoID
                        Dim impId As Integer = cpBAL.Insert4(cimp, gMaestraBAL.ConnectionString)

                        For Each ccr As CLS_Retencion In cimp.Retenciones
                            ccr.OperacionId = impId
                            cpBAL.Insert5(ccr, gMaestraBAL.ConnectionString)
                        Next

                        For Each ctr As CLS_Traslado In cimp.Traslados
                            ctr.OperacionId = impId
                            cpBAL.Insert6(ctr, gMaestraBAL.ConnectionString)
                        Next
                    Next

                    iConteoDocs += 1
                Next

                Row("ResultMessage") = "Importado ok"
                BitacoraInfo.IdgMaestra = gMaestraId
                Row("IdgMaestra") = gMaestraId
                BitacoraInfo.Message = Row("ResultMessage")

            End If
        Else
            ' Ordinary path: a single master and comprobante, plus federal and local tax rows and
            ' the foreign-trade complement.
            maestraObj.LugarExpedicion = c.LugarExpedicion
            Dim maestraId As Integer = gMaestraBAL.Save(maestraObj, Row("FullFileName"), Nothing)

            If maestraId > 0 Then
                Row("ResultMessage") = "Creando detalle.."
                Dim gComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, maestraId, "3.3", "")

                If gComprobante Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")

                gComprobanteBAL.Save(gComprobante)

                'Buscara las retenciones locales
                Dim retencioneslocales = IoBAL.GetRetencionesLocales33(maestraId, c)
                ' Local retentions are appended to the document retentions, so retention rows are
                ' written when either list is non-empty.
                If c.Impuestos.Retenciones.Count > 0 OrElse retencioneslocales.Count > 0 Then
                    Dim ImpuestosRetenciones = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, maestraId, "3.3")
                    ImpuestosRetenciones.AddRange(retencioneslocales)
                    For Each IR In ImpuestosRetenciones
                        gRetencionesBAL.Save(IR)
                    Next
                End If

                If c.Impuestos.Traslados.Count > 0 Then
                    Dim ImpuestosTraslado = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, maestraId, "3.3")

                    For Each IT In ImpuestosTraslado
                        gTrasladosBAL.Save(IT)
                    Next
                End If

                ' Only the first element of ComplementoComercioExterior is saved. At each level
                ' (complement, goods, specific descriptions) DeleteComercioExterior runs with the
                ' parent id before the children are saved under it.
                If ComplementoComercioExterior IsNot Nothing Then
                    If ComplementoComercioExterior.Count > 0 Then
                        Dim BAL = New CLS_gComercioExteriorBAL
                        ComplementoComercioExterior(0).OperacionId = maestraId
                        BAL.DeleteComercioExterior("ComercioExterior", maestraId)
                        Dim newID = BAL.Save_ComercioExterior(ComplementoComercioExterior(0), maestraId)
                        If newID > 0 Then
                            If ComplementoComercioExterior(0).Mercancias.Count > 0 Then
                                BAL.DeleteComercioExterior("Mercancia", newID)
                                For Each mer In ComplementoComercioExterior(0).Mercancias
                                    mer.OperacionId = newID
                                    Dim newIDMerca = BAL.Save_Mercancia(mer, newID)
                                    If newIDMerca > 0 Then
                                        If mer.DescripcionesEspecificas.Count > 0 Then
                                            BAL.DeleteComercioExterior("DescripcionEspecifica", newIDMerca)
                                            For Each dec As Facturak.Entity.CLS_DescripcionEspecifica In mer.DescripcionesEspecificas
                                                dec.OperacionId = newIDMerca
                                                BAL.Save_DescripcionEspecifica(dec, newIDMerca)
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    End If
                End If

                Row("ResultMessage") = "Importado ok"
                BitacoraInfo.IdgMaestra = maestraId
                Row("IdgMaestra") = maestraId
                BitacoraInfo.Message = Row("ResultMessage")
            Else
                ' The ordinary path throws when the master save returns no positive id; nothing
                ' else has been written by then.
                Throw New Exception("No he podido guardar la informacion de gMaestraInfo")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rechecks a stored document. It needs a configured company, reparses the XML kept in the
    ''' master record, and updates the record only when the status comes back as VIGENTE or
    ''' CANCELADO.
    ''' </summary>
    Private Sub ValidarDocumento(ByVal Row As DataRow)

        Dim CompaniaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()
        If CompaniaInfo Is Nothing OrElse CompaniaInfo.Id = 0 Then Throw New Exception("No tiene una empresa configurada.")

        Dim base = New CLS_gMaestraBAL
        Dim maestraObj As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)
        If Not maestraObj Is Nothing Then
            ' Row("IdgMaestra") must be set, usually by a prior import, because the update targets
            ' this ID.
            maestraObj.ID = Row("IdgMaestra")
            Dim bEsVigente As Boolean = True
            Dim bExisteCambio As Boolean = False
            Dim iCont_Vigentes As Integer = 0
            Dim iCont_Cancelados As Integer = 0
            Dim iCont_Falsos As Integer = 0
            Dim NewsMaestra As New CLS_gMaestraBAL
            Dim xmlNew As New Xml.XmlDocument
            Dim cfdset As New DataSet
            xmlNew.LoadXml(maestraObj.XML)
            Dim BALio As New CLS_IoXMLBAL
            Dim comp = New Facturak.CLS_ComprobanteInfo
            comp.CFDXML = maestraObj.XML
            BALio.RemoveAddendaNode(comp)
            BALio.RemoveComplementosNode(comp)

            Dim reader As New IO.StringReader(comp.CFDXML)
            cfdset.ReadXml(reader)

            Dim Total As Decimal
            Dim FechaFactura As Date
            Dim dtEncabezado As New DataTable
            ' Assumes the first inferred table is the root element. Column lookup by name falls
            ' back to a case-insensitive match, so "total" also finds a "Total" column.
            dtEncabezado = cfdset.Tables(0)
            Total = dtEncabezado.Rows(0).Item("total").ToString
            Dim CBL As New CLS_ComprobanteBAL
            Dim CL As New CLS_gMaestraBAL
            Dim sEstatus As String = CBL.EstatusAnteSAT(maestraObj.RFCEmisor, maestraObj.RFCReceptor, Total, maestraObj.uuid)
            ' Any other status leaves bExisteCambio False, so the record is not updated.
            If sEstatus = "VIGENTE" Or sEstatus = "CANCELADO" Then
                bExisteCambio = True
                If sEstatus = "VIGENTE" Then
                    bEsVigente = True
                End If
                If sEstatus = "CANCELADO" Then
                    bEsVigente = False
                End If
            End If
            If bExisteCambio = True Then
                If bEsVigente = False Then
                    'Dados de baja en el SAT
                    iCont_Vigentes = iCont_Vigentes + 1
                    maestraObj.Cancelado = True
                    maestraObj.Informacion = "Cancelado"
                    maestraObj.IsValid = True
                Else
                    'Marcamos como vigentes a los documentos
                    maestraObj.Cancelado = False
                    ' ChrW(225) is "á", giving "Documento Válido."
                    maestraObj.Informacion = "Documento V" & ChrW(225) & "lido."
                    maestraObj.IsValid = True
                End If
                Dim iNewId As Integer = 0
                ' Persists the Cancelado, Informacion and IsValid values set just above.
                iNewId = CL.ActualizarFechaCambioEstatus(maestraObj)

            Else
                'No se encontro informacion del documento
                iCont_Falsos = iCont_Falsos + 1
            End If

            ' Lets the form repaint between documents when this runs in a loop on the UI thread.
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Uses the document-level discount and falls back to the sum of positive concept discounts
    ''' only when that is zero. Example: document 0, concepts 20, 0 and 5 return 25. The sum is kept
    ''' as Double and converted to Decimal on return.
    ''' </summary>
    Private Function GetDescuento33(ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As Decimal
        Dim descuento33 As Double = Comprobante.Descuento

        If descuento33 = 0 Then
            For k As Integer = 0 To Comprobante.Conceptos.Count - 1
                descuento33 += If(Comprobante.Conceptos(k).Descuento > 0, Comprobante.Conceptos(k).Descuento, 0)
            Next
        End If

        Return descuento33
    End Function
    Private Function GetDescuento32(ByVal Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante) As Decimal
        Dim descuento32 As Double = Comprobante.descuento
        Return descuento32
    End Function

    ''' <summary>
    ''' Processes each payload independently: an error on one item is logged and the loop continues,
    ''' while errors outside the loop are logged and shown in a message box.
    ''' </summary>
    Public Sub ImportResults(ByVal Resultado As ListaXML)

        Try

            If Resultado Is Nothing = False Then

                Dim indexListaXML As Integer = 0

                ' Progress text has the form "done/total" and starts at "0/N".
                MessagePercentage = String.Format("{0}/{1}", indexListaXML, If(Resultado.Lista Is Nothing, 0, Resultado.Lista.Count))
                saveLog(String.Format("Mensaje: {0}", String.Format("{0} - {1}", Resultado.Tipo, Resultado.Fecha.ToShortDateString)), "INFO")


                If Resultado.Lista Is Nothing = False AndAlso Resultado.Lista.Count > 0 Then

                    For Each RS As ServiceReference1_LANTERO.ZW08_ST_LIST_XML In Resultado.Lista

                        Try

                            If RS Is Nothing = False AndAlso RS.XML Is Nothing = False Then

                                SplashScreenManager2.SetWaitFormCaption(String.Format("Importando {0}", RFCTextEdit.Text))
                                SplashScreenManager2.SetWaitFormDescription(String.Format("{0} - {1} ({2})", Resultado.Tipo, Resultado.Fecha.ToShortDateString, MessagePercentage))

                                ' maxInsert is a form field that persists across calls; after more
                                ' than 4000 items the thread sleeps three seconds and the count
                                ' restarts.
                                If maxInsert > 4000 Then
                                    saveLog(String.Format("Mensaje: Deteniendo proceso... Número máximo: {0}", maxInsert), "INFO")
                                    System.Threading.Thread.Sleep(3000)
                                    maxInsert = 0
                                End If

                                Dim xmlEncoded As New Text.UTF8Encoding()
                                ' Payload bytes are decoded as UTF-8 before being written out as
                                ' text.
                                Dim strXML As String = xmlEncoded.GetString(RS.XML)

                                ' The name combines the result date (yyyyMMdd) with the current
                                ' time down to milliseconds. It is a relative path, so it lands in
                                ' the process's current directory.
                                Dim FullFileName As String = String.Format("comprobante{0}-{1}.xml", DateTime.Parse(Resultado.Fecha).ToString("yyyyMMdd"), DateTime.Now.ToString("yyyyMMddhhmmssfff"))

                                If Not IO.File.Exists(FullFileName) Then
                                    IO.File.WriteAllText(FullFileName, strXML)
                                End If

                                Dim bitacoraInfo As CLS_BitacoraInfo = Nothing

                                ' bitacoraInfo starts as Nothing here; whatever ImportDocument
                                ' leaves in it is what ImportComprobante receives.
                                Dim row As DataRow = ImportDocument(generalConfigInfo, FullFileName, bitacoraInfo)
                                ImportComprobante(row, bitacoraInfo)

                                'borramos el archivo temporal
                                Try
                                    ' Any delete failure is swallowed so a locked temporary file
                                    ' does not stop the batch.
                                    IO.File.Delete(FullFileName)
                                Catch ex As Exception

                                End Try

                            Else
                                ' Items with no XML only log the list size, but still count toward
                                ' progress and maxInsert below.
                                saveLog(String.Format("ImportResults: Registros: {0}", Resultado.Lista.Count), "INFO")
                            End If

                            indexListaXML += 1
                            maxInsert += 1
                            MessagePercentage = String.Format("{0}/{1}", indexListaXML, Resultado.Lista.Count)
                        Catch ex As Exception
                            ' Catching per item lets the remaining payloads be imported after one
                            ' fails.
                            saveLog(String.Format("ImportResults: Mensaje: FOR EACH {0}", ex.Message), "ERROR")
                        End Try
                    Next

                Else
                    saveLog(String.Format("Mensaje: No se encontro resultados"), "INFO")
                End If

            End If

        Catch ex As Exception
            ' Errors outside the per-item loop are logged and also shown to the user.
            saveLog(String.Format("ImportResults: Mensaje: {0}", ex.Message), "ERROR")
            MessageBox.Show(String.Format("ImportResults: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
End Namespace
