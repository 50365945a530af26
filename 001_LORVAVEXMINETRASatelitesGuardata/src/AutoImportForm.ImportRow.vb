' Imports one row of a grid of scanned CFDI files into the database and records the outcome in the
' row itself and in the log object passed in. A row is skipped as a repeat when its uuid is
' already stored, and is imported only when its "validado" column is 1. Versions 2.2 and 3.2 are
' handled here: a master record is saved first, and its returned id is the parent key for the
' comprobante, tax, foreign-trade and optional-book records. Version 3.3 goes to ImportCfdiXml.
' Any exception marks the row as failed and copies its file into the error folder.
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.GLOBAL.CONFIG
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports System.IO
Partial Public NotInheritable Class AutoImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Progress and results go back through the row's "obs_val", "validado" and "buzon_id" columns
    ''' and through oBitacora, so the caller reads the outcome from those rather than from a return
    ''' value; i and pathOpen are only passed on to ImportCfdiXml.
    ''' </summary>
    Private Sub ImportRow(row As DataRow, i As Integer, oBitacora As CLS_BitacoraInfo, pathOpen As String, errorPath As String)
        Dim oFactura As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv2_2.Comprobante
        Dim oMaestra As CLS_gMaestraInfo
        Dim oComprobante As CLS_gComprobanteInfo
        Dim oGmaestraBAL As CLS_gMaestraBAL
        Dim oGComprobanteBAL As CLS_gComprobanteBAL
        Dim oReciboBAL As CLS_ReciboBAL
        Dim oTrasladosBAL As CLS_gTrasladosBAL
        Dim oRetencionesBAL As CLS_gRetencionesBAL
        Dim oIoXMLBal As CLS_IoXMLBAL
        Dim saveGMaestra As Integer
        Dim arrFlagOptionalBooks As List(Of Boolean)
        Dim bOk As Boolean
        Dim listaGtraslados As List(Of CLS_gTrasladosInfo)
        Dim oGComercioExteriorBAL As CLS_gComercioExteriorBAL
        Dim id_comercioExterior As Integer
        Dim id_Mercancia As Integer
        Dim idDescripcionEspecifica As Integer


        ' The form's connection string is written into the shared global setting before any
        ' business object is built, because every BAL below and the static CLS_IoXMLBAL helpers
        ' read that global value; moving this later would point them at the previous database.
        If Me._connectionString2 <> LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString Then
            LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = Me._connectionString2
        End If
        'MAESTRA
        oGmaestraBAL = New CLS_gMaestraBAL
        oGmaestraBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        'COMPROBANTES
        oGComprobanteBAL = New CLS_gComprobanteBAL
        oGComprobanteBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        'TRASLADOS
        oTrasladosBAL = New CLS_gTrasladosBAL
        oTrasladosBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        'RETENCIONES
        oRetencionesBAL = New CLS_gRetencionesBAL
        oRetencionesBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        'IoXMLBal
        oIoXMLBal = New CLS_IoXMLBAL
        oIoXMLBal.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString

        Try
            ' Paired with the call in Finally, this lets the form repaint before and after each
            ' row when rows are imported one after another.
            Application.DoEvents()
            ' The repeat check uses only the trimmed uuid and runs before any file is parsed, so a
            ' repeated file never reaches the parsing or saving steps.
            If Not oGmaestraBAL.ExistComprobante(row("uuid").ToString.Trim) Then


                ' A DBNull or any value other than 1 leaves the row untouched: no message, no
                ' status change and no log entry.
                If Not IsDBNull(row("validado")) AndAlso CDbl(row("validado").ToString) = 1 Then
                    row("obs_val") = IMPORTANDO_DATOS
                    'cfdversion = 2.2/3.2
                    If row("cfdversion") = 2.2 Then
                        oMaestra = CLS_IoXMLBAL.CreategMaestraObject(row, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                        ' The file is loaded before oMaestra is checked, so a file that fails to
                        ' load raises its own exception ahead of the check below; both end in the
                        ' Catch block.
                        oFactura = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(row("full_path"))
                        If oMaestra Is Nothing Then
                            Throw New Exception(String.Format("No se pudo generar el objeto CLS_gMaestra con el archivo: {0}", row("nombre_archivo")))
                        End If

                        'ACTUALIZAR CLAVE DE NOMINA
                        oReciboBAL = New CLS_ReciboBAL
                        oReciboBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString

                        'FUNCION QUE ME INDICA SI ES RECIBO DE NOMINA 
                        If oMaestra.Origen = IDENTIFICACION_FACTURA_EMITIDA Then
                            'ACTUALIZAR DATOS DE NOMINA
                            Dim tipoNomina As String = String.Empty
                            ' Only rows whose master Origen equals IDENTIFICACION_FACTURA_EMITIDA
                            ' save a payroll receipt; the value Save returns becomes ClaveNomina
                            ' on the master before the master itself is saved.
                            oMaestra.ClaveNomina = oReciboBAL.Save(row("full_path"), oFactura, tipoNomina, oMaestra.uuid)
                            'CARGANDO TIPO NOMINA
                            oMaestra.TipoNomina = oFactura.Conceptos(0).descripcion
                            oReciboBAL.FillgMaestraObjectWithRecibo(oMaestra, row("full_path"))
                        End If
                        ' The returned id gates every later step: with 0 or less nothing more is
                        ' saved, no exception is raised, and "obs_val" keeps the IMPORTANDO_DATOS
                        ' text.
                        saveGMaestra = oGmaestraBAL.Save(oMaestra, row("full_path"), Nothing)
                        If saveGMaestra > 0 Then

                            row("obs_val") = GUARDANDO_CONFIGURACION
                            ' Version 2.2 builds the comprobante with
                            ' IDENTIFICACION_FACTURA_EMITIDA as the third argument, where version
                            ' 3.2 uses NOMINA_EN_PROCESO.
                            oComprobante = CLS_IoXMLBAL.CreategComprobanteObject(row, saveGMaestra, IDENTIFICACION_FACTURA_EMITIDA, String.Empty)

                            If (oComprobante Is Nothing) Then
                                Throw New Exception(ERROR_OBJETO_COMPROBANTE)
                            End If

                            oGComprobanteBAL.Save(oComprobante)

                            'INFORMACION DE IMPUESTOS RETENCION Y TRASLADOS
                            If oFactura.Impuestos.Retenciones.Count > 0 Then
                                Dim Retenciones = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(row, saveGMaestra, IDENTIFICACION_FACTURA_EMITIDA)
                                For Each retencion In Retenciones
                                    oRetencionesBAL.Save(retencion)
                                Next
                            End If

                            If oFactura.Impuestos.Traslados.Count > 0 Then
                                Dim Traslados = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(row, saveGMaestra, IDENTIFICACION_FACTURA_EMITIDA)

                                For Each traslado In Traslados
                                    oTrasladosBAL.Save(traslado)
                                Next
                            End If

                            row("obs_val") = CONFIGURACION_GUARDADA

                            ' The master id goes to both the log and "buzon_id", so later steps
                            ' can find the saved record.
                            oBitacora.IdgMaestra = saveGMaestra
                            row("buzon_id") = saveGMaestra
                            oBitacora.Message = row("obs_val")
                        End If

                    ElseIf row("cfdversion") = 3.2 Then
                        oMaestra = CLS_IoXMLBAL.CreategMaestraObject(row, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                        Dim OFactura32 As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante = LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(row("full_path"))
                        If oMaestra Is Nothing Then
                            Throw New Exception(String.Format("No se pudo generar el objeto CLS_gMaestra con el archivo: {0}", row("nombre_archivo")))
                        End If
                        ' The discount is computed from the parsed 3.2 document and replaces
                        ' whatever CreategMaestraObject put in Descuento.
                        oMaestra.Descuento = Convert.ToDouble(Me.GetDiscount(OFactura32))
                        'ACTUALIZAR CLAVE DE NOMINA
                        oReciboBAL = New CLS_ReciboBAL
                        oReciboBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString

                        ' Runs before the master is saved, so any ISH tax values set here are
                        ' saved with the master record.
                        oIoXMLBal.SetImpuestoISH(oMaestra, OFactura32)

                        'FUNCION QUE ME INDICA SI ES RECIBO DE NOMINA 
                        If oMaestra.Origen = IDENTIFICACION_FACTURA_EMITIDA Then
                            'ACTUALIZAR DATOS DE NOMINA
                            Dim tipoNomina As String = String.Empty
                            oMaestra.ClaveNomina = oReciboBAL.Save(row("full_path"), OFactura32, tipoNomina, oMaestra.uuid)
                            'CARGANDO TIPO NOMINA
                            oMaestra.TipoNomina = OFactura32.Conceptos(0).descripcion
                            ' The choice reads tipoNomina as it stands after the Save call above;
                            ' if it equals ARMA_12 the Recibo12 fill is used, otherwise the same
                            ' fill as version 2.2.
                            If tipoNomina = ARMA_12 Then
                                oReciboBAL.FillgMaestraObjectWithRecibo12(oMaestra, row("full_path"))
                            Else
                                oReciboBAL.FillgMaestraObjectWithRecibo(oMaestra, row("full_path"))
                            End If
                        End If
                        saveGMaestra = oGmaestraBAL.Save(oMaestra, row("full_path"), Nothing)
                        If saveGMaestra > 0 Then

                            row("obs_val") = GUARDANDO_CONFIGURACION
                            oComprobante = CLS_IoXMLBAL.CreategComprobanteObject(row, saveGMaestra, NOMINA_EN_PROCESO, String.Empty)

                            If (oComprobante Is Nothing) Then
                                Throw New Exception(ERROR_OBJETO_COMPROBANTE)
                            End If

                            oGComprobanteBAL.Save(oComprobante)

                            'INFORMACION DE IMPUESTOS RETENCION Y TRASLADOS
                            If OFactura32.Impuestos.Retenciones.Count > 0 Then
                                Dim Retenciones = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(row, saveGMaestra, NOMINA_EN_PROCESO)
                                For Each retencion In Retenciones
                                    oRetencionesBAL.Save(retencion)
                                Next
                            End If
                            'TRASLADOS LOCALES
                            If OFactura32.Impuestos.Traslados.Count > 0 Then
                                ' Local transfer taxes are read from the parsed document and added
                                ' after the row-based transfer list, so both kinds are saved in
                                ' one loop under the same master id.
                                Dim ListaTrasladosLocales = oIoXMLBal.GetTrasladosLocales32(saveGMaestra, OFactura32)
                                listaGtraslados = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(row, saveGMaestra, NOMINA_EN_PROCESO)
                                listaGtraslados.AddRange(ListaTrasladosLocales)

                                For Each traslado In listaGtraslados
                                    oTrasladosBAL.Save(traslado)
                                Next
                            End If


                            ' Runs for every saved 3.2 master, whatever its Origen, using the
                            ' ClaveNomina and uuid on oMaestra at this point.
                            oReciboBAL.ActualizarComprobanteIdXUUID(oMaestra.ClaveNomina, oMaestra.uuid)
                            ' Only the first entry of the form's foreign-trade list is stored, and
                            ' it is tied to the master just saved.
                            If Me._foreignTradeList IsNot Nothing Then
                                If Me._foreignTradeList.Count > 0 Then
                                    oGComercioExteriorBAL = New CLS_gComercioExteriorBAL
                                    oGComercioExteriorBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                                    Me._foreignTradeList(0).OperacionId = saveGMaestra
                                    ' Records already stored under this master are deleted before
                                    ' the save, so importing again replaces them rather than
                                    ' adding copies.
                                    oGComercioExteriorBAL.DeleteComercioExterior(LORVAVEX.EVRERA.GLOBAL.ENDEBITO, saveGMaestra)
                                    id_comercioExterior = oGComercioExteriorBAL.Save_ComercioExterior(Me._foreignTradeList(0), saveGMaestra)

                                    If id_comercioExterior > 0 Then
                                        If Me._foreignTradeList(0).Mercancias.Count > 0 Then
                                            ' Goods are stored under the new foreign-trade id: the
                                            ' old ones are cleared, and each good gets that id as
                                            ' its OperacionId before it is saved.
                                            oGComercioExteriorBAL.DeleteComercioExterior(LORVAVEX.EVRERA.GLOBAL.MERCANCIA, id_comercioExterior)
                                            For Each oMercancia As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos.CLS_Mercancia In Me._foreignTradeList(0).Mercancias

                                                oMercancia.OperacionId = id_comercioExterior
                                                id_Mercancia = oGComercioExteriorBAL.Save_Mercancia(oMercancia, id_comercioExterior)
                                                If id_Mercancia > 0 AndAlso oMercancia.DescripcionesEspecificas.Count > 0 Then
                                                    ' The same clear-then-save pattern one level down:
                                                    ' each good's returned id becomes the parent of its
                                                    ' specific descriptions, and only goods saved with
                                                    ' an id above 0 get descriptions.
                                                    oGComercioExteriorBAL.DeleteComercioExterior(LORVAVEX.EVRERA.GLOBAL.DESCRIPCION_ESPECIFICA, id_Mercancia)
                                                    For Each oDescripcion As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos.CLS_DescripcionEspecifica In oMercancia.DescripcionesEspecificas
                                                        oDescripcion.OperacionId = id_Mercancia
                                                        idDescripcionEspecifica = oGComercioExteriorBAL.Save_DescripcionEspecifica(oDescripcion, id_Mercancia)
                                                    Next
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If

                            row("obs_val") = CONFIGURACION_GUARDADA

                            oBitacora.IdgMaestra = saveGMaestra
                            row("buzon_id") = saveGMaestra
                            oBitacora.Message = row("obs_val")

                            ' Optional books are filled only for 3.2 rows with a non-empty
                            ' "notaria" value, after the row has already been marked as saved.
                            If (Not IsDBNull(row("notaria")) AndAlso Not String.IsNullOrEmpty(row("notaria"))) And (Not IsDBNull(row("cfdversion")) AndAlso row("cfdversion") <> 3.3) Then
                                ' The six checkbox states are passed as a list in this fixed
                                ' order, so adding or reordering entries changes which book each
                                ' flag refers to.
                                arrFlagOptionalBooks = New List(Of Boolean)
                                arrFlagOptionalBooks.Add(Me.cbEdoCta.Checked)
                                arrFlagOptionalBooks.Add(Me.cbGntsPag.Checked)
                                arrFlagOptionalBooks.Add(Me.cbGnts.Checked)
                                arrFlagOptionalBooks.Add(Me.cbRec.Checked)
                                arrFlagOptionalBooks.Add(Me.cbRemisiones.Checked)
                                arrFlagOptionalBooks.Add(Me.cbOrdenCompra.Checked)
                                Dim ofbal = New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_AdditionalComponentsBAL
                                ofbal.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                                bOk = ofbal.FillAdditionalBooks(row("notaria"), row("full_path"), arrFlagOptionalBooks)

                            End If

                        End If


                    ElseIf row("cfdversion") = 3.3 Then
                        ' Version 3.3 rows are handled entirely by ImportCfdiXml with the same
                        ' arguments; rows with any other version pass through without a message.
                        Me.ImportCfdiXml(row, i, oBitacora, pathOpen, errorPath)

                    End If
                    ' Runs for every row that reached the import step, whatever its version and
                    ' whether the master save returned an id.
                    If Me.cbxRequiereAnexos.Checked Then
                        Me.ProcessCancellationRow(row)
                    End If

                End If
            Else
                ' Status 2 marks the row as not imported, the same value the Catch block uses for
                ' failures.
                row("obs_val") = String.Format("El archivo: {0} con Folio: {1}, se encuentra repetido. No se importará.", row("nombre_archivo"), row("folio"))
                row("validado") = 2
                oBitacora.Message = row("obs_val")
            End If


        Catch ex As Exception
            ' Any exception from parsing or saving ends here; records saved before the failure are
            ' not removed by this block.
            row("obs_val") = ex.Message
            row("validado") = 2
            oBitacora.Message = row("obs_val")
            ' The copy keeps the source's parent folder name: for a full_path of C:\in\lote1\a.xml
            ' and an errorPath of D:\err, the target folder is D:\err\lote1 and the file name
            ' stays a.xml.
            Dim rutaDestino As String = Path.Combine(errorPath, New DirectoryInfo(Path.GetDirectoryName(row("full_path"))).Name)
            Me._fileMover.CopyFile(row("full_path"), rutaDestino, Path.GetFileName(row("full_path")), True)
        Finally
            Application.DoEvents()
        End Try
    End Sub

End Class
