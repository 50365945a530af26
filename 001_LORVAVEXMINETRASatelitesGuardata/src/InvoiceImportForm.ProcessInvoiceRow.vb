' Imports one parsed invoice row into the database and records the outcome on the grid row and in
' a log entry. If the row's UUID is already stored, the row is marked as a duplicate. Otherwise,
' when PROCESADO equals NUMERO_UNO, the XML at pathZIP is dispatched by version. Versions 2.2 and
' 3.2 are saved here as a master record, a comprobante record and their withheld and transferred
' taxes, while 3.3 is handed to ProcessInvoiceRecord. A 3.2 payroll receipt confirmed as "Tipo 12
' ADD" is split into one master record per payroll entry. Saved files are moved under cod in a
' month-year folder, rejected or failed ones under FILERR, and regdat is saved on every path.
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Minetraware
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Imports LORVAVEX.EVRERA
Imports CFDLib.Entities

Partial Public NotInheritable Class InvoiceImportForm
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Obtiene datos XML y los somete a BD
    ''' </summary>
    Private Sub ProcessInvoiceRow(row As DataRow, i As Integer, ByVal regdat As CLS_BitacoraInfo, ByVal cod As String, ByVal FILERR As String, ByVal addonnumorden As CLS_AddendaNumOrden_Info, ByVal vales As CLS_ValesDeDespensa_Info)
        ' Business-layer helpers are created fresh for each call. exist both checks for duplicates
        ' and saves the master record, and the ID its Save returns links every dependent record
        ' written below.
        Dim exist As New CLS_gMaestraBAL
        Dim gcomprobanceBal As New CLS_gComprobanteBAL
        Dim CulleLic As New CLS_BitacoraBAL
        Dim iTrasladosBAL As New CLS_gTrasladosBAL
        Dim iRetencionesBAL As New CLS_gRetencionesBAL
        Dim ioXmlBal As New CLS_IoXMLBAL

        Try

            ' Pumps pending UI messages so the form stays responsive while rows are processed one
            ' after another.
            Application.DoEvents()

            ' A row whose trimmed UUID is already stored skips the import and goes to the
            ' duplicate branch at the end.
            If exist.ExistComprobante(row(Me.uuid).ToString.Trim) = False Then

                ' A null PROCESADO, or any value other than NUMERO_UNO, leaves the row untouched
                ' and only the Finally block runs. A non-numeric value makes CDbl throw, which
                ' sends the row to the Catch block.
                If Not IsDBNull(row("PROCESADO")) Then
                    If CDbl(row("PROCESADO").ToString) = NUMERO_UNO Then

                        ' The observation is reset to a single space before the version dispatch.
                        ' A version other than 2.2, 3.2 or 3.3 saves nothing in this method and
                        ' keeps this value.
                        row(Me.Observaciones) = " "

                        '------------------------------------
                        'SECCION PARA GUARDAR EN GMAESTRA
                        '------------------------------------
                        'Se llena la tabla gMaestra
                        If row(Me.version) = 2.2 Then
                            ' Version 2.2 path: the master object is built from the grid row, but
                            ' the CFDI object is read from the XML file. A file that can't be
                            ' loaded throws before the null check below and ends in the Catch
                            ' block.
                            Dim gmaestra As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(row)
                            Dim CFDI22 As cfdv2_2.Comprobante = cfdv2_2.Comprobante.LoadFromFile(row(Me.pathZIP))

                            If gmaestra Is Nothing Then
                                Throw New Exception("No hay un documento válido")
                            End If

                            Dim Recbient As New CLS_ReciboBAL

                            ' Origen "REC" marks a payroll receipt. The receipt is stored first,
                            ' and the value Save returns becomes ClaveNomina before the master
                            ' record is saved, so the master carries that key.
                            If gmaestra.Origen = "REC" Then

                                gmaestra.ClaveNomina = Recbient.Save(row(Me.pathZIP), CFDI22, String.Empty, gmaestra.uuid)
                                ' TipoNomina takes the description of the first concept, so the
                                ' XML needs at least one concept on this path.
                                gmaestra.TipoNomina = CFDI22.Conceptos(CERO).descripcion
                                Recbient.FillgMaestraObjectWithRecibo(gmaestra, row(Me.pathZIP))

                            End If

                            ' The returned ID must be positive for any dependent record to be
                            ' written. Zero or less leaves Observaciones at its reset value and
                            ' the file is not moved.
                            Dim ggmaestraId As Integer = exist.Save(gmaestra, row(Me.pathZIP), Nothing)

                            If ggmaestraId > NUMERO_CERO Then

                                ' This is an intermediate status; it is replaced further down once
                                ' the taxes are saved.
                                row(Me.Observaciones) = "Factura Capturada"

                                '------------------------------------------
                                '-------------GUARDAR gcomprobante---------
                                '------------------------------------------
                                Dim gcomprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(row, ggmaestraId, "", String.Empty)

                                ' CreategComprobanteObject links the comprobante to the master
                                ' through ggmaestraId. A null result aborts the row through the
                                ' Catch block, even though the master record has already been
                                ' saved.
                                If gcomprobante Is Nothing Then
                                    Throw New Exception("No se ha podido crear el para guardarcomprobante")
                                End If

                                gcomprobanceBal.Save(gcomprobante)

                                '------------------------------------------
                                '-------------GUARDAR Retenciones----------
                                '------------------------------------------
                                If CFDI22.Impuestos.Retenciones.Count > 0 Then
                                    ' Withheld taxes are built from the grid row rather than from
                                    ' CFDI22. They are saved only when the XML itself lists at
                                    ' least one retention, and each one is tied to ggmaestraId.
                                    Dim lRetenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(row, ggmaestraId, "")

                                    For Each iRetencion In lRetenciones
                                        iRetencionesBAL.Save(iRetencion)
                                    Next

                                End If

                                '------------------------------------------
                                '-------------GUARDAR Traslados----------'
                                '------------------------------------------
                                If CFDI22.Impuestos.Traslados.Count > 0 Then
                                    ' Transferred taxes follow the same rule: built from the row,
                                    ' tied to the master ID, and saved only when the XML lists at
                                    ' least one transfer.
                                    Dim lTraslados As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(row, ggmaestraId, "")

                                    For Each iTraslado In lTraslados
                                        iTrasladosBAL.Save(iTraslado)
                                    Next

                                End If

                                row(Me.Observaciones) = "Guardada años 2009-2010 y 2011"

                                ' The new master ID is stored on both the log entry and the grid
                                ' row, so the saved record can be traced from either.
                                regdat.IdgMaestra = ggmaestraId
                                row(Me.Identification) = ggmaestraId
                                regdat.Message = row(Me.Observaciones)
                                ' The XML is moved into cod under a folder named from the invoice
                                ' date with format M-yyyy. There is no leading zero on the month,
                                ' so a March invoice goes under "3-" followed by the four-digit
                                ' year.
                                CLS_IoXMLBAL.Movexml(row(Me.pathZIP), cod, gcomprobante.InvoiceDate.ToString("M-yyyy"))

                            End If


                        ElseIf row(Me.version) = 3.2 Then
                            'Create gmaestra for xml version 3.2
                            Dim newGmaestra As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(row)

                            ' Version 3.2 path: same order as 2.2, but it also sets the discount
                            ' and calls SetImpuestoISH, and it can split payroll receipts.
                            Dim CFDI32 As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(row(Me.pathZIP))
                            If newGmaestra Is Nothing Then
                                Throw New Exception("No hay un documento válido")
                            End If

                            ' This runs after the null check, so a null master never reaches it;
                            ' CalculateDiscount's result replaces Descuento as a Double.
                            newGmaestra.Descuento = Convert.ToDouble(CalculateDiscount(CFDI32))

                            Dim Recbient2 As New CLS_ReciboBAL

                            ' SetImpuestoISH receives both the master object and the CFDI before
                            ' the payroll branch and before any save.
                            ioXmlBal.SetImpuestoISH(newGmaestra, CFDI32)

                            If newGmaestra.Origen = "REC" Then
                                ' StringReal starts empty and is passed to Save. The comparisons
                                ' below test whatever it holds afterwards; if it stays empty, the
                                ' plain fill method runs and no split happens.
                                Dim StringReal As String = String.Empty
                                newGmaestra.ClaveNomina = Recbient2.Save(row(Me.pathZIP), CFDI32, StringReal, newGmaestra.uuid)
                                newGmaestra.TipoNomina = CFDI32.Conceptos(CERO).descripcion

                                ' Only the exact value "Tipo 12" selects the type-12 fill method.
                                ' Every other value, including "Tipo 12 ADD", uses the plain fill.
                                If StringReal = "Tipo 12" Then
                                    Recbient2.FillgMaestraObjectWithRecibo12(newGmaestra, row(Me.pathZIP))
                                Else
                                    Recbient2.FillgMaestraObjectWithRecibo(newGmaestra, row(Me.pathZIP))
                                End If

                                ' "Tipo 12 ADD" starts the split only if the stored XML confirms
                                ' it: Conceptos must exist and have rows, have a column named by
                                ' Me.version, and hold "Tipo 12 ADD" in its first row. If any
                                ' check fails, execution drops to the ordinary single-record save
                                ' below.
                                If StringReal = "Tipo 12 ADD" Then

                                    Dim reader121 = New StringReader(newGmaestra.XML)
                                    Dim DS42 As New DataSet

                                    Dim CLAVE2 As String
                                    Dim Tipo122 As New List(Of NominaEntity)

                                    ' Parses the master's XML text into a DataSet so its Conceptos
                                    ' element can be read as a table.
                                    DS42.ReadXml(reader121)

                                    If DS42 IsNot Nothing AndAlso DS42.Tables.Contains("Conceptos") Then

                                        If DS42.Tables("Conceptos").Rows.Count > CERO Then
                                            If DS42.Tables("Conceptos").Columns.Contains(Me.version) Then


                                                If DS42.Tables("Conceptos").Rows(CERO)(Me.version).ToString = "Tipo 12 ADD" Then

                                                    ' Yields one NominaEntity per payroll entry in the
                                                    ' CFDI. A null or empty list also falls through to
                                                    ' the ordinary save.
                                                    Tipo122 = Recbient2.CreateNominaObject_List(String.Empty, CFDI32)


                                                    If Not Tipo122 Is Nothing AndAlso Tipo122.Count > CERO Then

                                                        Dim ListadoCve As New List(Of String)

                                                        ' complemento counts the entries processed so far.
                                                        ' It is zero for the first entry, which therefore
                                                        ' keeps the original UUID.
                                                        Dim complemento = 0
                                                        Dim diferencia As Decimal
                                                        Dim dmsexento As Decimal
                                                        Dim DMTotaldeduc As Decimal

                                                        ' The original UUID is kept in CLAVE2 because
                                                        ' newGmaestra.uuid is overwritten with suffixed
                                                        ' values inside the loop.
                                                        CLAVE2 = newGmaestra.uuid

                                                        For Each Nom In Tipo122

                                                            ' Totals are reset for each entry, so a missing
                                                            ' Percepciones or Deducciones section counts as zero
                                                            ' rather than reusing the previous entry's figures.
                                                            dmsexento = 0
                                                            diferencia = 0
                                                            DMTotaldeduc = 0
                                                            If Not Nom.PercepcionesEntity Is Nothing Then

                                                                dmsexento = Decimal.Add(Nom.PercepcionesEntity.TotalExento, Nom.PercepcionesEntity.TotalGravado)

                                                            End If

                                                            If Not Nom.DeduccionesEntity Is Nothing Then

                                                                DMTotaldeduc = Decimal.Add(Nom.DeduccionesEntity.TotalGravado, Nom.DeduccionesEntity.TotalExento)

                                                            End If


                                                            ' Net pay is perceptions minus deductions. For
                                                            ' example, 10000 taxable plus 2000 exempt
                                                            ' perceptions against 1500 plus 500 of deductions
                                                            ' gives Subtotal 12000, Descuento 2000 and Total
                                                            ' 10000.
                                                            diferencia = Decimal.Subtract(dmsexento, DMTotaldeduc)

                                                            ' Keeps the key of the previous entry before it is
                                                            ' replaced below.
                                                            If Not String.IsNullOrEmpty(newGmaestra.ClaveNomina) Then ListadoCve.Add(newGmaestra.ClaveNomina)

                                                            newGmaestra.TipoNomina = CFDI32.Conceptos(CERO).descripcion
                                                            ' The new key joins, with hyphens, the receiver RFC,
                                                            ' the employee number, the start and end pay dates
                                                            ' as ddMMyy, and the current UUID without hyphens.
                                                            ' From the third entry on, the UUID read here
                                                            ' already carries the suffix set for the previous
                                                            ' entry.
                                                            newGmaestra.ClaveNomina = String.Format("{0}-{1:ddMMyy}-{2:ddMMyy}-{3}-{4}", CFDI32.Receptor.rfc, Nom.NumEmpleado, Nom.FechaInicialPago.ToString("ddMMyy"), Nom.FechaFinalPago.ToString("ddMMyy"), newGmaestra.uuid.Replace("-", String.Empty), CFDI32.Conceptos(CERO).descripcion.Replace(",", String.Empty))
                                                            newGmaestra.PeriodicidadPago = Nom.PeriodicidadPago
                                                            newGmaestra.FechaPago = Nom.FechaPago

                                                            ' From the second entry on, the UUID becomes the
                                                            ' original plus " - " and the counter, such as
                                                            ' "<uuid> - 1", then "<uuid> - 2". This gives each
                                                            ' split master record its own value.
                                                            If complemento > NUMERO_CERO Then newGmaestra.uuid = String.Format("{0} - {1}", CLAVE2, complemento)

                                                            newGmaestra.Subtotal = Convert.ToDouble(dmsexento)
                                                            newGmaestra.Total = Convert.ToDouble(diferencia)
                                                            newGmaestra.Descuento = Convert.ToDouble(DMTotaldeduc)

                                                            ' The same master object is saved once per entry,
                                                            ' each time carrying that entry's key, dates and
                                                            ' totals.
                                                            Dim ldTiposCFDINms = exist.Save(newGmaestra, row(Me.pathZIP), Nothing)

                                                            If ldTiposCFDINms > NUMERO_CERO Then
                                                                row(Me.Observaciones) = "Factura Capturada"

                                                                '------------------------------------------
                                                                '-------------GUARDAR gcomprobante---------
                                                                '------------------------------------------

                                                                Dim gcomprobante2 As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(row, ldTiposCFDINms, "", String.Empty)
                                                                If gcomprobante2 Is Nothing Then
                                                                    Throw New Exception("No se ha podido crear el para guardarcomprobante")
                                                                End If

                                                                ' The comprobante gets the same suffixed UUID and
                                                                ' per-entry totals as its master record.
                                                                If complemento > NUMERO_CERO Then gcomprobante2.UUID = String.Format("{0} - {1}", CLAVE2, complemento)

                                                                gcomprobante2.Subtotal = Convert.ToDouble(dmsexento)
                                                                gcomprobante2.Total = Convert.ToDouble(diferencia)
                                                                gcomprobante2.Descuento = Convert.ToDouble(DMTotaldeduc)

                                                                gcomprobanceBal.Save(gcomprobante2)

                                                                '------------------------------------------
                                                                '-------------GUARDAR Retenciones----------
                                                                '------------------------------------------
                                                                If CFDI32.Impuestos.Retenciones.Count > NUMERO_CERO Then
                                                                    ' Taxes come from the grid row and are not divided
                                                                    ' per entry. Each entry's master ID therefore
                                                                    ' receives the document's full set of withheld and
                                                                    ' transferred taxes.
                                                                    Dim lRetenciones_12 As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(row, ldTiposCFDINms, "")

                                                                    For Each iRetencion_12 In lRetenciones_12
                                                                        iRetencionesBAL.Save(iRetencion_12)
                                                                    Next

                                                                End If

                                                                '------------------------------------------
                                                                '-------------GUARDAR Traslados----------
                                                                '------------------------------------------
                                                                If CFDI32.Impuestos.Traslados.Count > NUMERO_CERO Then
                                                                    Dim lTraslados_12 As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(row, ldTiposCFDINms, "")
                                                                    For Each iTraslados_12 In lTraslados_12
                                                                        iTrasladosBAL.Save(iTraslados_12)
                                                                    Next

                                                                End If
                                                                ' Called with the key and UUID of the current entry,
                                                                ' after that entry's records are saved.
                                                                Recbient2.ActualizarComprobanteIdXUUID(newGmaestra.ClaveNomina, newGmaestra.uuid)
                                                                row(Me.Observaciones) = "Guardada años 2009-2010 y 2011"

                                                                regdat.IdgMaestra = ldTiposCFDINms
                                                                row(Me.Identification) = ldTiposCFDINms
                                                                regdat.Message = row(Me.Observaciones)

                                                            End If

                                                            ' The counter advances whether or not this entry's
                                                            ' save returned a positive ID.
                                                            complemento += 1
                                                            ' The ID is zeroed so the next Save receives the
                                                            ' object without the ID of the entry just saved.
                                                            newGmaestra.ID = 0

                                                        Next

                                                        ' The file is moved only once, after all entries,
                                                        ' using the master's FechaFacturacion in M-yyyy.
                                                        CLS_IoXMLBAL.Movexml(row(Me.pathZIP), cod, newGmaestra.FechaFacturacion.ToString("M-yyyy"))

                                                        ' Skips the ordinary 3.2 save and the cancellation
                                                        ' update; the Finally block still saves regdat.
                                                        Exit Sub

                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If

                                End If

                            End If

                            Dim iAddendaNumOrdenBal As New CLS_AddendaNumOrden_BAL
                            Dim iComplementoValesBal As New CLS_ValesDeDespensa_BAL

                            ' Ordinary 3.2 save, reached for non-payroll invoices and for payroll
                            ' receipts not confirmed as "Tipo 12 ADD".
                            Dim nueGmaestraId As Integer = exist.Save(newGmaestra, row(Me.pathZIP), Nothing)

                            ' The addenda order number and the vales are saved right after the
                            ' master save, before its ID is checked. They are written even when
                            ' that ID is not positive.
                            If _addendaEnabled AndAlso Not addonnumorden Is Nothing Then
                                'Guardar el número de orden de la addenda
                                iAddendaNumOrdenBal.Save(addonnumorden)
                            End If

                            If Not vales Is Nothing Then
                                'Guardar los "vales de despensa"
                                iComplementoValesBal.Save(vales)
                            End If

                            If nueGmaestraId > NUMERO_CERO Then

                                row(Me.Observaciones) = "Factura Capturada"
                                '------------------------------------------
                                '-------------GUARDAR gcomprobante---------
                                '------------------------------------------
                                Dim gcomprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(row, nueGmaestraId, "", String.Empty)

                                ' A null comprobante aborts through the Catch block, after the
                                ' master, addenda and vales are already saved.
                                If gcomprobante Is Nothing Then
                                    Throw New Exception("No se ha podido crear el para guardarcomprobante")
                                End If

                                gcomprobanceBal.Save(gcomprobante)

                                '------------------------------------------
                                '-------------GUARDAR Retenciones----------
                                '------------------------------------------
                                If CFDI32.Impuestos.Retenciones.Count > NUMERO_CERO Then
                                    Dim lRetenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(row, nueGmaestraId, "")

                                    For Each iRetencion In lRetenciones
                                        iRetencionesBAL.Save(iRetencion)
                                    Next

                                End If

                                '------------------------------------------
                                '-------------GUARDAR Traslados FEDERALES----------
                                '------------------------------------------
                                If CFDI32.Impuestos.Traslados.Count > NUMERO_CERO Then

                                    ' Local transferred taxes come from the CFDI through
                                    ' GetTrasladosLocales32 and are appended to the federal ones
                                    ' built from the row, so one loop saves both. Locals are read
                                    ' only when the federal Traslados list is non-empty.
                                    Dim Ilocales As List(Of CLS_gTrasladosInfo) = ioXmlBal.GetTrasladosLocales32(nueGmaestraId, CFDI32)

                                    Dim lTraslados As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(row, nueGmaestraId, "")
                                    lTraslados.AddRange(Ilocales)

                                    For Each iTraslado In lTraslados
                                        iTrasladosBAL.Save(iTraslado)
                                    Next

                                End If
                                ' Runs for every 3.2 invoice saved on this path, not only payroll
                                ' receipts. For other invoices, ClaveNomina is whatever
                                ' CreategMaestraObject set.
                                Recbient2.ActualizarComprobanteIdXUUID(newGmaestra.ClaveNomina, newGmaestra.uuid)

                                'Si se encuentra información de Comercio Exterior, se registra.
                                If Me.ForeignTradeInfos IsNot Nothing Then

                                    If Me.ForeignTradeInfos.Count > NUMERO_CERO Then

                                        Dim CEbal As New CLS_gComercioExteriorBAL
                                        ' Only the first foreign-trade entry is stored, linked to
                                        ' this master ID.
                                        Dim CE As CLS_ComercioExteriorInfo = Me.ForeignTradeInfos(CERO)
                                        CE.OperacionId = nueGmaestraId
                                        ' Existing foreign-trade rows for this master ID are
                                        ' deleted before saving, so reprocessing the same ID
                                        ' replaces them rather than adding copies. The same
                                        ' delete-then-save order repeats for goods under iCE and
                                        ' for specific descriptions under each goods ID.
                                        CEbal.DeleteComercioExterior("ComercioExterior", nueGmaestraId)
                                        Dim iCE As Integer = CEbal.Save_ComercioExterior(CE, nueGmaestraId)


                                        ' Goods are written only when the foreign-trade save
                                        ' returned a positive ID and at least one goods item
                                        ' exists.
                                        If iCE > NUMERO_CERO AndAlso CE.Mercancias.Count > NUMERO_CERO Then

                                            CEbal.DeleteComercioExterior("Mercancia", iCE)

                                            For Each mercancia In CE.Mercancias
                                                mercancia.OperacionId = iCE
                                                Dim iMercancia As Integer = CEbal.Save_Mercancia(mercancia, iCE)
                                                ' Specific descriptions are handled only for goods
                                                ' saved with a positive ID that carry at least one
                                                ' description.
                                                If iMercancia > NUMERO_CERO AndAlso mercancia.DescripcionesEspecificas.Count > NUMERO_CERO Then
                                                    CEbal.DeleteComercioExterior(ComercioExteriorMercancia_DescripcionesEspecificas_TABLE, iMercancia)

                                                    For Each DEspecifica In mercancia.DescripcionesEspecificas
                                                        DEspecifica.OperacionId = iMercancia
                                                        CEbal.Save_DescripcionEspecifica(DEspecifica, iMercancia)
                                                    Next
                                                End If
                                            Next
                                        End If
                                    End If
                                End If

                                ' This is reached whether or not ForeignTradeInfos is set.
                                row(Me.Observaciones) = "Guardada años 2009-2010 y 2011"

                                regdat.IdgMaestra = nueGmaestraId
                                row(Me.Identification) = nueGmaestraId
                                regdat.Message = row(Me.Observaciones)

                                ' This step runs only when the discount column holds a non-null,
                                ' non-empty value and VERSION is non-null and not 3.3. The two
                                ' groups are joined with And, so both sides are evaluated, but
                                ' each side uses AndAlso so its null check still guards its
                                ' comparison.
                                If (Not IsDBNull(row(Me.descuento)) AndAlso Not String.IsNullOrEmpty(row(Me.descuento))) _
                                    And (Not IsDBNull(row("VERSION")) AndAlso row("VERSION") <> 3.3) Then
                                    ' Six checkbox states are passed as a list in the order
                                    ' Ingreso, Egreso, Traslado, Pago, Nomina, Intereses.
                                    ' FillAdditionalBooks can only tell them apart by position, so
                                    ' this order must be kept.
                                    Dim boki_s As New List(Of Boolean)
                                    boki_s.Add(Me.chkComprobanteIngreso.Checked)
                                    boki_s.Add(Me.chkComprobanteEgreso.Checked)
                                    boki_s.Add(Me.chkTraslado.Checked)
                                    boki_s.Add(Me.chkPago.Checked)
                                    boki_s.Add(Me.chkNomina.Checked)
                                    boki_s.Add(Me.chkIntereses.Checked)

                                    Dim adicionales As New CLS_AdditionalComponentsBAL
                                    adicionales.FillAdditionalBooks(row(Me.descuento), row(Me.pathZIP), boki_s)
                                End If
                                ' Moved into cod by the comprobante's invoice month and year,
                                ' using the same M-yyyy folder scheme as the 2.2 path.
                                CLS_IoXMLBAL.Movexml(row(Me.pathZIP), cod, gcomprobante.InvoiceDate.ToString("M-yyyy"))
                            End If
                            '----------------------------------------------
                        ElseIf row(Me.version) = 3.3 Then
                            ' Version 3.3 is delegated to ProcessInvoiceRecord with the same row,
                            ' index, log entry and folder arguments. Only the addenda number is
                            ' saved here; vales are not.
                            ProcessInvoiceRecord(row, i, regdat, cod, FILERR)

                            Dim iAddendaNumOrdenBal As New CLS_AddendaNumOrden_BAL

                            If _addendaEnabled AndAlso Not addonnumorden Is Nothing Then
                                'Guardar el número de orden de la addenda
                                iAddendaNumOrdenBal.Save(addonnumorden)
                            End If
                        End If

                        ' Runs after any version branch, even one that saved nothing, but not
                        ' after the "Tipo 12 ADD" early exit.
                        If Me.chkActualizarCancelados.Checked Then
                            UpdateCancellationStatus(row)
                        End If

                    End If
                End If

            Else
                ' ERROR_SOLO_DUPLICADO is filled with the row's Serie and Factura values.
                ' procesado 2 marks the row as rejected, the same value the Catch block uses.
                row(Me.Observaciones) = String.Format(ERROR_SOLO_DUPLICADO, row(Me.Serie), row(Me.Factura))
                row(Me.procesado) = 2
                regdat.Message = row(Me.Observaciones)
                ' Duplicates go to FILERR with no month-year subfolder.
                CLS_IoXMLBAL.Movexml(row(Me.pathZIP), FILERR, String.Empty)
            End If

        Catch ex As Exception
            ' Any exception above ends here, whether from file loading, a null object or a failed
            ' save. Its message replaces the observation and the file goes to FILERR. Records
            ' saved before the failure are not removed by this method.
            row(Me.Observaciones) = ex.Message
            row(Me.procesado) = 2
            regdat.Message = row(Me.Observaciones)
            CLS_IoXMLBAL.Movexml(row(Me.pathZIP), FILERR, String.Empty)
        Finally
            Application.DoEvents()
            ' Focuses the grid row two handles before i; for example, i of 5 gives handle 3.
            grdMainView.FocusedRowHandle = i - 2

            ' The log entry is saved on every path. It holds the last message and master ID set
            ' above, or whatever regdat held on entry when PROCESADO caused the row to be skipped.
            CulleLic.Save(regdat)
        End Try

    End Sub

End Class
