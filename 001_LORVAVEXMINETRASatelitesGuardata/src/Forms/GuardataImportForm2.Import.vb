' Imports one validated CFDI row into the database and files its XML. Rows whose trimmed UUID
' already exists are rejected. Otherwise the row's Version value (2.2, 3.2 or 3.3) selects the
' path: build a master record, save it, then save the detail, withholdings and transfer taxes
' under the id that save returns. A 3.2 payroll receipt whose Nomina version is 1.1 is split into
' one master record per payroll node, each with a numbered UUID suffix. Status goes back to the
' grid through Row("ResultMessage") and Row("IsValid"), and the log entry is saved in Finally on
' every path.
Imports CFDLib
Imports CFDLib.Functions

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Namespace Forms
Partial Public Class GuardataImportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Methods"

    ''' <summary>
    ''' Counter is one above the grid row handle, so Counter 1 focuses handle 0 in Finally.
    ''' AddendanumOrden is saved only on the 3.2 single-record path and after the 3.3 import.
    ''' ValesDeDespensa is saved only on the 3.2 single-record path.
    ''' </summary>
    Private Sub Import(Row As DataRow, Counter As Integer, BitacoraInfo As CLS_BitacoraInfo, ProcessedPath As String, ErrorPath As String, AddendanumOrden As CLS_AddendaNumOrden_Info, ValesDeDespensa As CLS_ValesDeDespensa_Info)

        ' Every business-layer object is created fresh for each call. Rows share no state through
        ' them, only through the parameters and form members.
        Dim GSB As New CLS_gMaestraBAL
        Dim GCB As New CLS_gComprobanteBAL
        Dim BitacoraBAL As New CLS_BitacoraBAL
        Dim GTBAL As New CLS_gTrasladosBAL
        Dim gRetencionesBAL As New CLS_gRetencionesBAL
        Dim IoXMLBAL As New CLS_IoXMLBAL

        Dim gMaestraInfo As CLS_gMaestraInfo
        Dim OldComprobantev2 As Comprobante

        Try
            ' Pumps pending window messages so the grid can repaint between rows while this runs
            ' on the form's thread.
            Application.DoEvents()

            ' Duplicates are detected by the trimmed UUID only. They skip all parsing and go to
            ' the Else branch, which rejects them and moves the file to ErrorPath.
            If (Not GSB.ExistComprobante(Row("UUID").ToString().Trim())) Then

                ' Only rows whose IsValid reads as 1 are imported. DBNull or any other value, such
                ' as 2 from an earlier failure, falls through with no message and no file move,
                ' but Finally still logs it. A non-numeric IsValid makes CDbl throw, which lands
                ' in Catch.
                If Not IsDBNull(Row("IsValid")) AndAlso CDbl(Row("IsValid").ToString()) = 1 Then
                    Row("ResultMessage") = "Procesando.."

                    ' Row("Version") is compared numerically with late binding. A version matching
                    ' none of the branches imports nothing but still reaches the SAT status check
                    ' below.
                    If Row("Version") = 2.2 Then

                        ' The file is parsed before the Nothing test. A malformed XML therefore
                        ' throws from LoadFromFile first, and both failures end in Catch.
                        gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)
                        OldComprobantev2 = Comprobante.LoadFromFile(CType(Row("FullFileName"), String))
                        If gMaestraInfo Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")

                        'Si recien lo creo, debo de leer el comprobante para sacar los datos del recibo si es un CFDI de Nomina
                        Dim ReciboBAL As New CLS_ReciboBAL
                        ' The match is an exact string comparison, accented letter included.
                        If gMaestraInfo.Origen = "Recibos de Nómina" Then
                            Dim Version As String = ""
                            ' Version is not read afterwards on this path, so only the returned
                            ' key, stored in ClaveNomina, matters here.
                            gMaestraInfo.ClaveNomina = ReciboBAL.Save(CType(Row("FullFileName"), String), OldComprobantev2, Version, gMaestraInfo.uuid)
                            ' Reads the first concept, so a comprobante with no concepts throws
                            ' here and goes to the error folder.
                            gMaestraInfo.TipoNomina = OldComprobantev2.Conceptos(0).descripcion
                            ReciboBAL.FillgMaestraObjectWithRecibo(gMaestraInfo, CType(Row("FullFileName"), String))
                        End If

                        ' A non-positive id skips everything below. In that case the row keeps
                        ' "Procesando..", no log id is set and the file stays where it is.
                        Dim IdgMaestra As Integer = GSB.Save(gMaestraInfo, CType(Row("FullFileName"), String), Nothing)
                        If IdgMaestra > 0 Then

                            Row("ResultMessage") = "Creando detalle.."
                            'Es el comprobante de detalles
                            Dim gComprobanteInfo As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, IdgMaestra, "2.2", "")
                            If gComprobanteInfo Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")
                            GCB.Save(gComprobanteInfo)

                            'Guardo los impuestos si los hay
                            If OldComprobantev2.Impuestos.Retenciones.Count > 0 Then
                                ' The withholding records are built from the grid row. The parsed
                                ' comprobante only decides whether any are saved.
                                Dim gRetenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, IdgMaestra, "2.2")
                                For Each gRetencionesInfo In gRetenciones
                                    gRetencionesBAL.Save(gRetencionesInfo)
                                Next
                            End If

                            'Traslados, tambien es opcional
                            If OldComprobantev2.Impuestos.Traslados.Count > 0 Then
                                Dim gTrasladosInfoList As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, IdgMaestra, "2.2")
                                For Each gTraslado As CLS_gTrasladosInfo In gTrasladosInfoList
                                    GTBAL.Save(gTraslado)
                                Next
                            End If

                            'Es todo
                            Row("ResultMessage") = "Importado ok"
                            BitacoraInfo.IdgMaestra = IdgMaestra
                            Row("IdgMaestra") = IdgMaestra
                            BitacoraInfo.Message = CType(Row("ResultMessage"), String)
                            ' The subfolder suffix is an underscore followed by the four-digit
                            ' year and two-digit month of the invoice date.
                            CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ProcessedPath, gComprobanteInfo.InvoiceDate.ToString("_yyyyMM"))
                        End If

                    ElseIf Row("Version") = 3.2 Then

                        ' Same construction as the 2.2 path but with the 3.2 parser. The parsed
                        ' object is needed later for discount, local taxes, payroll nodes and
                        ' concepts.
                        Dim gMaestraInfoV2 As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)
                        Dim CfdiParseadoV3 As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(CType(Row("FullFileName"), String))
                        If gMaestraInfoV2 Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")

                        'Descuento total del XML
                        gMaestraInfoV2.Descuento = CType(GetDescuento32(CfdiParseadoV3), Double)

                        'Si recien lo creo, debo de leer el comprobante para sacar los datos del recibo si es un CFDI de Nomina
                        Dim ReciboBAL As New CLS_ReciboBAL

                        'Importar el resto de los impuestos
                        IoXMLBAL.SetImpuestoISH(gMaestraInfoV2, CfdiParseadoV3)

                        ' Payroll receipts fill payroll fields first. Then, for Nomina 1.1, they
                        ' may be split into several master records instead of the single save
                        ' further down.
                        If gMaestraInfoV2.Origen = "Recibos de Nómina" Then
                            Dim Version As String = ""
                            gMaestraInfoV2.ClaveNomina = ReciboBAL.Save(CType(Row("FullFileName"), String), CfdiParseadoV3, Version, gMaestraInfoV2.uuid)
                            gMaestraInfoV2.TipoNomina = CfdiParseadoV3.Conceptos(0).descripcion
                            ' If Save leaves Version anything other than "1.2", including empty,
                            ' the generic filler runs instead.
                            If Version = "1.2" Then
                                ReciboBAL.FillgMaestraObjectWithRecibo12(gMaestraInfoV2, CType(Row("FullFileName"), String))
                            Else
                                ReciboBAL.FillgMaestraObjectWithRecibo(gMaestraInfoV2, CType(Row("FullFileName"), String))
                            End If

                            ' Only a Nomina 1.1 receipt can take the split path. Any failed test
                            ' inside falls through to the single-record save below.
                            If Version = "1.1" Then
                                ' The master's stored XML is read into a DataSet. ReadXml infers
                                ' one table per element name, so a "Nomina" table exists only when
                                ' that element is present.
                                Dim Sr As IO.StringReader = New IO.StringReader(gMaestraInfoV2.XML)

                                Dim Ds As DataSet = New DataSet()
                                Dim NominaList As New List(Of CFDLib.Entities.NominaEntity)
                                Ds.ReadXml(Sr)

                                If Not Ds Is Nothing AndAlso Ds.Tables.Contains("Nomina") AndAlso Ds.Tables("Nomina").Rows.Count > 0 Then
                                    If Ds.Tables("Nomina").Columns.Contains("Version") Then
                                        ' Only the first Nomina row's Version attribute is
                                        ' checked, so the whole receipt is treated as 1.1 from
                                        ' that one value.
                                        If Ds.Tables("Nomina").Rows(0)("Version").ToString = "1.1" Then
                                            NominaList = ReciboBAL.CreateNominaObject_List("", CfdiParseadoV3)
                                            ' An empty or missing node list skips the split and
                                            ' leaves the receipt to the single-record path.
                                            If Not NominaList Is Nothing AndAlso NominaList.Count > 0 Then
                                                Dim RecibosUUIDX As New List(Of String)
                                                ' Contador numbers the payroll nodes from 0.
                                                ' UUIDGenerador keeps the original uuid because
                                                ' gMaestraInfoV2.uuid is overwritten inside the
                                                ' loop.
                                                Dim Contador As Integer = 0
                                                Dim UUIDGenerador As String = gMaestraInfoV2.uuid
                                                For Each NominaEntity As CFDLib.Entities.NominaEntity In NominaList
                                                    ' Uno is the node's net amount. With perceptions of
                                                    ' 1000 exempt and 4000 taxed, and deductions of 800,
                                                    ' it comes to 5000 - 800 = 4200.
                                                    Dim PercepcionNomina As Decimal = 0, DescuentoNomina As Decimal = 0, Uno As Decimal = 0

                                                    ' A node without a perceptions or deductions section
                                                    ' counts that side as 0.
                                                    If Not NominaEntity.PercepcionesEntity Is Nothing Then PercepcionNomina = NominaEntity.PercepcionesEntity.TotalExento + NominaEntity.PercepcionesEntity.TotalGravado
                                                    If Not NominaEntity.DeduccionesEntity Is Nothing Then DescuentoNomina = NominaEntity.DeduccionesEntity.TotalGravado + NominaEntity.DeduccionesEntity.TotalExento

                                                    Uno = PercepcionNomina - DescuentoNomina
                                                    If Not String.IsNullOrEmpty(gMaestraInfoV2.ClaveNomina) Then RecibosUUIDX.Add(gMaestraInfoV2.ClaveNomina)
                                                    gMaestraInfoV2.TipoNomina = CfdiParseadoV3.Conceptos(0).descripcion
                                                    ' The per-node key joins several parts with no
                                                    ' separators: receptor RFC, employee number,
                                                    ' pay-period start and end as yyyyMMdd, the uuid
                                                    ' without hyphens, and the first concept's
                                                    ' description without spaces.
                                                    gMaestraInfoV2.ClaveNomina = $"{CfdiParseadoV3.Receptor.rfc}{NominaEntity.NumEmpleado}{NominaEntity.FechaInicialPago.ToString("yyyyMMdd")}{NominaEntity.FechaFinalPago.ToString("yyyyMMdd")}{gMaestraInfoV2.uuid.Replace("-", String.Empty)}{CfdiParseadoV3.Conceptos(0).descripcion.Replace(" ", "")}"
                                                    gMaestraInfoV2.PeriodicidadPago = NominaEntity.PeriodicidadPago
                                                    gMaestraInfoV2.FechaPago = NominaEntity.FechaPago
                                                    ' The first node keeps the real uuid. Later nodes
                                                    ' get "<uuid>-1", "<uuid>-2" and so on, built from
                                                    ' UUIDGenerador each time so suffixes never
                                                    ' accumulate.
                                                    If Contador > 0 Then
                                                        gMaestraInfoV2.uuid = $"{UUIDGenerador}-{Contador}"
                                                    End If

                                                    ' The master totals are replaced with this node's
                                                    ' own amounts, so each saved record reflects one
                                                    ' receipt rather than the whole CFDI.
                                                    gMaestraInfoV2.Subtotal = PercepcionNomina
                                                    gMaestraInfoV2.Total = Uno
                                                    gMaestraInfoV2.Descuento = DescuentoNomina

                                                    ' The same object is saved on every pass. Its ID is
                                                    ' reset to 0 after each node, so no pass carries the
                                                    ' previous record's ID into Save.
                                                    Dim IdgMaestraZ As Integer = GSB.Save(gMaestraInfoV2, CType(Row("FullFileName"), String), Nothing)
                                                    If IdgMaestraZ > 0 Then
                                                        'Es el comprobante de detalles
                                                        Row("ResultMessage") = "Creando detalle.."
                                                        ' The detail is built from the grid row, which holds
                                                        ' the real uuid. Its UUID and totals are therefore
                                                        ' overridden to match this node's master record.
                                                        Dim gComprobanteInfo As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, IdgMaestraZ, "3.2", "")
                                                        If gComprobanteInfo Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")
                                                        If Contador > 0 Then
                                                            gComprobanteInfo.UUID = $"{UUIDGenerador}-{Contador}"
                                                        End If
                                                        gComprobanteInfo.Subtotal = PercepcionNomina
                                                        gComprobanteInfo.Total = Uno
                                                        gComprobanteInfo.Descuento = DescuentoNomina
                                                        GCB.Save(gComprobanteInfo)

                                                        'Guardo los impuestos si los hay
                                                        If CfdiParseadoV3.Impuestos.Retenciones.Count > 0 Then
                                                            ' The withholding and transfer lists come from the
                                                            ' row, so every node saves the document-level taxes
                                                            ' again under its own master id.
                                                            Dim gRetenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, IdgMaestraZ, "3.2")
                                                            For Each gRetencionesInfo In gRetenciones
                                                                gRetencionesBAL.Save(gRetencionesInfo)
                                                            Next
                                                        End If

                                                        'Traslados, tambien es opcional
                                                        If CfdiParseadoV3.Impuestos.Traslados.Count > 0 Then
                                                            Dim gTrasladosInfoList As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, IdgMaestraZ, "3.2")
                                                            For Each gTraslado As CLS_gTrasladosInfo In gTrasladosInfoList
                                                                GTBAL.Save(gTraslado)
                                                            Next
                                                        End If

                                                        ' Links the payroll record stored under this node's
                                                        ' key to the uuid it was saved with, suffix
                                                        ' included.
                                                        ReciboBAL.ActualizarComprobanteIdXUUID(gMaestraInfoV2.ClaveNomina, gMaestraInfoV2.uuid)

                                                        'Es todo
                                                        Row("ResultMessage") = "Importado ok"
                                                        BitacoraInfo.IdgMaestra = IdgMaestraZ
                                                        Row("IdgMaestra") = IdgMaestraZ
                                                        BitacoraInfo.Message = CType(Row("ResultMessage"), String)

                                                    End If
                                                    ' Contador advances even when the save failed, so
                                                    ' suffix numbers follow node position, not
                                                    ' successful saves.
                                                    Contador += 1
                                                    gMaestraInfoV2.ID = 0
                                                Next

                                                ' The file is moved once, after all nodes, using the
                                                ' billing date. Exit Sub skips the single-record
                                                ' save, addenda, vouchers and SAT validation, but
                                                ' Finally still saves the log.
                                                CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ProcessedPath, gMaestraInfoV2.FechaFacturacion.ToString("_yyyyMM"))
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Addenda and vouchers are saved before the master id is checked, so they
                        ' are stored even when the master save returns no id.
                        Dim AddendaNumOrdenBAL As New CLS_AddendaNumOrden_BAL
                        Dim ValesDeDespensaBAL As New Core.BusinessLayer.Complementos.CLS_ValesDeDespensa_BAL

                        ' Single-record save for 3.2. The payroll path also reaches it when the
                        ' Nomina version is not 1.1 or no nodes were produced.
                        Dim IdgMaestra As Integer = GSB.Save(gMaestraInfoV2, CType(Row("FullFileName"), String), Nothing)
                        If IsMisatix Then
                            If Not AddendanumOrden Is Nothing Then AddendaNumOrdenBAL.Save(AddendanumOrden)
                        End If
                        If Not ValesDeDespensa Is Nothing Then ValesDeDespensaBAL.Save(ValesDeDespensa)

                        If IdgMaestra > 0 Then

                            Row("ResultMessage") = "Creando detalle.."
                            'Es el comprobante de detalles
                            Dim gComprobanteInfo As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, IdgMaestra, "3.2", "")
                            If gComprobanteInfo Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")
                            GCB.Save(gComprobanteInfo)

                            'Guardo los impuestos si los hay
                            If CfdiParseadoV3.Impuestos.Retenciones.Count > 0 Then
                                Dim gRetenciones As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, IdgMaestra, "3.2")
                                For Each gRetencionesInfo In gRetenciones
                                    gRetencionesBAL.Save(gRetencionesInfo)
                                Next
                            End If

                            If CfdiParseadoV3.Impuestos.Traslados.Count > 0 Then
                                ' Local transfer taxes come from the parsed XML, not from the row.
                                ' They are appended to the row-derived list and saved under the
                                ' same master id.
                                Dim TrasladosLocales As List(Of CLS_gTrasladosInfo) = IoXMLBAL.GetTrasladosLocales32(IdgMaestra, CfdiParseadoV3)
                                Dim gTrasladosInfoList As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, IdgMaestra, "3.2")
                                gTrasladosInfoList.AddRange(TrasladosLocales)

                                For Each gTraslado As CLS_gTrasladosInfo In gTrasladosInfoList
                                    GTBAL.Save(gTraslado)
                                Next
                            End If

                            ' Runs for every 3.2 single record, payroll or not, with whatever
                            ' ClaveNomina the master holds.
                            ReciboBAL.ActualizarComprobanteIdXUUID(gMaestraInfoV2.ClaveNomina, gMaestraInfoV2.uuid)

                            'Comercio Exterior si fuera el caso
                            If ComplementoComercioExterior IsNot Nothing Then
                                If ComplementoComercioExterior.Count > 0 Then

                                    Dim BAL As New CLS_gComercioExteriorBAL

                                    ComplementoComercioExterior(0).OperacionId = IdgMaestra
                                    ' Existing foreign-trade data for this parent is deleted
                                    ' before saving, at all three levels. Re-importing therefore
                                    ' replaces child rows instead of duplicating them.
                                    BAL.DeleteComercioExterior("ComercioExterior", IdgMaestra)
                                    Dim CEXTDOCID As Integer = BAL.Save_ComercioExterior(ComplementoComercioExterior(0), IdgMaestra)
                                    ' Goods are saved only when the header save returned a
                                    ' positive id. Specific descriptions are likewise saved only
                                    ' under a good with a positive id.
                                    If CEXTDOCID > 0 Then

                                        If ComplementoComercioExterior(0).Mercancias.Count > 0 Then

                                            BAL.DeleteComercioExterior("Mercancia", CEXTDOCID)
                                            For Each MER In ComplementoComercioExterior(0).Mercancias
                                                MER.OperacionId = CEXTDOCID
                                                Dim MERDOCID As Integer = BAL.Save_Mercancia(MER, CEXTDOCID)
                                                If MERDOCID > 0 Then
                                                    If MER.DescripcionesEspecificas.Count > 0 Then
                                                        BAL.DeleteComercioExterior("DescripcionEspecifica", MERDOCID)
                                                        For Each DSPESP In MER.DescripcionesEspecificas
                                                            DSPESP.OperacionId = MERDOCID
                                                            Dim DSPESPDOCID As Integer = BAL.Save_DescripcionEspecifica(DSPESP, MERDOCID)
                                                        Next
                                                    End If
                                                End If
                                            Next
                                        End If

                                    End If

                                End If

                                'Es todo
                                Row("ResultMessage") = "Importado ok"
                                BitacoraInfo.IdgMaestra = IdgMaestra
                                Row("IdgMaestra") = IdgMaestra
                                BitacoraInfo.Message = CType(Row("ResultMessage"), String)

                                'Actualiza los demas libros si la opcion fue habilitada
                                If Not IsDBNull(Row("Origen")) AndAlso Not String.IsNullOrEmpty(CStr(Row("Origen"))) And (Not IsDBNull(Row("Version")) AndAlso Row("Version") <> 3.3) Then
                                    ' The flag list is positional. The order of the Add calls
                                    ' fixes which checkbox each index represents: client,
                                    ' supplier, worker, product, product-supplier, product-worker.
                                    Dim BocksOn As New List(Of Boolean)
                                    BocksOn.Add(ClienteCheckEdit.Checked)
                                    BocksOn.Add(ProveedorCheckEdit.Checked)
                                    BocksOn.Add(TrabajadorCheckEdit.Checked)
                                    BocksOn.Add(ProductoCheckEdit.Checked)
                                    BocksOn.Add(ProdProveedorCheckEdit.Checked)
                                    BocksOn.Add(ProdTrabajadorCheckEdit.Checked)

                                    Dim ComponentesBAL = New Core.BusinessLayer.CLS_AdditionalComponentsBAL
                                    ComponentesBAL.FillAdditionalBooks(CStr(Row("Origen")), CStr(Row("FullFileName")), BocksOn)

                                End If

                                ' Files the XML under an underscore, year and month suffix taken
                                ' from the detail's invoice date.
                                CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ProcessedPath, gComprobanteInfo.InvoiceDate.ToString("_yyyyMM"))

                            End If

                        End If

                    ElseIf Row("Version") = 3.3 Then

                        ' Version 3.3 is imported by importar_comprobante3_3 with the same row,
                        ' counter, log and folders. The addenda is saved afterwards whatever that
                        ' import produced.
                        importar_comprobante3_3(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                        Dim AddendaNumOrdenBAL As New CLS_AddendaNumOrden_BAL
                        If IsMisatix Then
                            If Not AddendanumOrden Is Nothing Then AddendaNumOrdenBAL.Save(AddendanumOrden)
                        End If

                    End If

                    ' Runs for every valid, non-duplicate row that gets here, including
                    ' unrecognized versions. The split payroll path has already exited.
                    If ChkEValidaEstatusSAT.Checked Then
                        ValidarDocumento(Row)
                    End If

                End If

            Else
                ' A duplicate is reported by Serie-Folio, marked IsValid 2 so it is not treated as
                ' importable, and moved to ErrorPath with no month suffix.
                Row("ResultMessage") = $"Ya existe el comprobante {Row("Serie")}-{Row("Folio")}"
                Row("IsValid") = 2
                BitacoraInfo.Message = CType(Row("ResultMessage"), String)
                CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ErrorPath, "")
            End If

        Catch ex As Exception
            ' Any failure from parsing, saving or file moves ends here. The exception text goes to
            ' the grid, the row is marked 2 and the file is moved to ErrorPath. If that move
            ' throws, the exception leaves the method after Finally runs.
            Row("ResultMessage") = ex.Message
            Row("IsValid") = 2
            BitacoraInfo.Message = CType(Row("ResultMessage"), String)
            CLS_IoXMLBAL.Movexml(CType(Row("FullFileName"), String), ErrorPath, "")
        Finally
            Application.DoEvents()
            ' Keeps the grid's focus on the row just processed, so progress is visible during a
            ' batch.
            ValidateFiles1GridView.FocusedRowHandle = Counter - 1
            ' Saves the log for every row, skipped and failed ones included. BitacoraInfo carries
            ' an IdgMaestra only when a master save succeeded; otherwise it keeps what the caller
            ' set.
            BitacoraBAL.Save(BitacoraInfo)
        End Try

    End Sub

#End Region

End Class
End Namespace
