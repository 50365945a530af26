' Turns one invoice book document into a list of accounting entry lines and saves them as a
' poliza, either when the invoice is issued ("Facturacion") or when it is cancelled
' ("Cancelacion"). ContabilizaFactura drives the whole path. It loads the general receivables
' configuration when needed and stops early if an entry already exists. It then runs a chain of
' Valida_ checks that each return a message. Next it builds lines from the header row, the detail
' concepts and the tax, discount and order-account amounts. The lines are balanced with an
' adjustment and saved through CLS_PolizaBAL. The folio or save error is written back into the
' document header and returned as "PolizaID: ...".
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf

Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL

        Public Const ProgramName As String = "Polizas"
        Public Const SectionName As String = "Polizas"

        Protected MesProceso As Integer
        Protected AnioProceso As Integer
        ''' <summary>
        ''' Reassigned on every ContabilizaFactura call from ObtenIdCapturaDePoliza, so the 0 here
        ''' only holds until the first posting on this instance.
        ''' </summary>
        Protected IdCapturaContable As Integer = 0
        ''' <summary>
        ''' Compared with ConfigGralCxCInfo.CxCContabilizaCtasOrden near the end of
        ''' ContabilizaFactura; only an exact match turns on the two order-account lines.
        ''' </summary>
        Private sMetodoDevengar As String = "Devengar"

        Public Const versPoliza As String = "20191117"

        Private _ConnectionString As String

        ''' <summary>
        ''' Cached configuration: ContabilizaFactura reloads it only while it is Nothing or its Id
        ''' is zero or negative, so a caller can preload it and later calls on the same instance
        ''' reuse it.
        ''' </summary>
        Private _configGralCxCInfo As CLS_GeneralConfigInfo

        ''' <summary>
        ''' The connection string is copied from the global configuration only when that
        ''' configuration exists and its string is non-empty; otherwise it stays Nothing and the
        ''' caller must set ConnectionString before posting.
        ''' </summary>
        Public Sub New()

            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If

        End Sub

        ''' <summary>
        ''' Every helper this class creates (Aldevia.CLS_ContabilizaBAL, CLS_PolizaBAL) receives
        ''' this value, so all reads and the final save use the same database.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property

        Public Property ConfigGralCxCInfo As CLS_GeneralConfigInfo
            Get
                Return _configGralCxCInfo
            End Get
            Set(value As CLS_GeneralConfigInfo)
                _configGralCxCInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Returns either a validation or duplicate message, or "PolizaID: " followed by the saved
        ''' folio. Any exception inside is rethrown as a new Exception carrying only the original
        ''' message after a fixed prefix.
        ''' </summary>
        Public Overridable Function ContabilizaFactura(StatusFactura As String, FacturaBookDocument As CLS_Book_Document) As String
            Dim Result As String

            Try
                ' Only the first header row is used; an empty dtEnc throws here and surfaces
                ' through the Catch as the prefixed message.
                Dim FacturaRow As DataRow = FacturaBookDocument.dtEnc.Rows(0)
                'cargo la configuracion de cxc, para generar las polizas
                If ConfigGralCxCInfo Is Nothing OrElse ConfigGralCxCInfo.Id <= 0 Then
                    ConfigGralCxCInfo = CargaConfiguracionGeneralCxC()
                End If

                ' Runs before the capture id is fetched and before any line is built, on every
                ' call.
                CargaMesAñoProceso()

                ' obtengo la captura contable

                IdCapturaContable = ObtenIdCapturaDePoliza()

                ' The duplicate checks depend on the status string; any status other than these
                ' two exact values skips both checks and goes straight to validation.
                If StatusFactura = "Facturacion" Then
                    Dim ExistePoliza As String
                    ExistePoliza = ValidaExiste_FacturaEnPolizas(FacturaBookDocument)
                    If Not ExistePoliza = String.Empty Then
                        Result = ExistePoliza
                        Return Result
                    End If
                End If


                If StatusFactura = "Cancelacion" Then
                    Dim ExistePoliza As String
                    ExistePoliza = ValidaExiste_CancelacionDeFacturaEnPolizas(FacturaBookDocument)
                    If Not ExistePoliza = String.Empty Then
                        Result = ExistePoliza
                        Return Result
                    End If
                End If

                ' Validations run in this fixed order, and the first non-empty message is returned
                ' unchanged with nothing built or saved. A later check is therefore only reached
                ' when every earlier one passed.
                Result = Valida_Descuentos(FacturaRow)
                If Result <> String.Empty Then
                    Return Result
                End If

                Result = Valida_ISH(FacturaRow)
                If Result <> String.Empty Then
                    Return Result
                End If

                Result = Valida_ISR(FacturaBookDocument)
                If Result <> String.Empty Then
                    Return Result
                End If

                Result = Valida_IVARetenido(FacturaBookDocument)
                If Result <> String.Empty Then
                    Return Result
                End If

                Result = Valida_PropinaFront(FacturaRow)
                If Result <> String.Empty Then
                    Return Result
                End If


                Result = Valida_CuentaAjuste()
                If Result <> String.Empty Then
                    Return Result
                End If

                Result = Valida_ImpDerecho(FacturaRow)
                If Result <> String.Empty Then
                    Return Result
                End If

                Result = Valida_CuentaCliente(FacturaRow)
                If Result <> String.Empty Then
                    Return Result
                End If

                Result = valida_ConceptosFactura(FacturaBookDocument)
                If Result <> String.Empty Then
                    Return Result
                End If

                Dim PolizaList As New List(Of CLS_PolizaInfo)
                Dim vMes As Integer = Month(FacturaRow("FechaDocumentoISO8601"))
                Dim vAnio As Integer = Year(FacturaRow("FechaDocumentoISO8601"))
                ' The stamp date, or Date.MinValue when fecha_timbrado is null, is passed only to
                ' the first charge line.
                Dim fcha_ts = CDate(If(Not FacturaRow.IsNull("fecha_timbrado"), FacturaRow("fecha_timbrado"), Date.MinValue))
                Dim canceladaconaldevia As Boolean = False

                Dim NomPolizaCarga As String

                Dim TotalCargo As Double = 0.0
                Dim TotalCredito As Double = 0.0
                ' The template key is the series alone when IdTipoServicio is null or 0, otherwise
                ' series and service type joined by an underscore. For example, Serie "A" with
                ' IdTipoServicio 3 gives "A_3", and with 0 gives "A".
                Dim sDecsripcionCxC As String = IIf(IsDBNull(FacturaRow("IdTipoServicio")) OrElse FacturaRow("IdTipoServicio") = 0 _
                                                        , String.Format("{0}", FacturaRow("Serie")) _
                                                        , String.Format("{0}_{1}", FacturaRow("Serie"), FacturaRow("IdTipoServicio")))
                Dim GeneralCxC As New CLS_BookDataset("CFDI_PlantillaMovimientos", sDecsripcionCxC)

                ' The TipoCFDI of the template's first header row is used as the account argument
                ' of the main charge line; a template with no header rows throws here.
                NomPolizaCarga = GeneralCxC.HeaderTable.Rows(0)("TipoCFDI").ToString().Trim()


                Dim serie As String = FacturaRow("Serie")
                Dim IdBookDocument As Integer = FacturaRow("IDBookDocument")
                Dim DeptoPadre As String = String.Empty
                Dim ServicioFactura As String = String.Empty
                Dim ServicioCxC As String = String.Empty
                ' Department and service resolution below only happens when this catalog exposes
                ' an IdServicio column and CanceladasitieneComplemento returns True; otherwise
                ' both stay empty strings.
                Dim FactorizajeBookDataSet = New CLS_BookDataset("CFDI_CatFactorajes", "Cuentas")
                If FactorizajeBookDataSet IsNot Nothing Then
                    If FactorizajeBookDataSet.HeaderTable.Columns.Contains("IdServicio") Then
                        If CanceladasitieneComplemento() Then
                            Dim ContabilizaBAL As New Aldevia.CLS_ContabilizaBAL With {.ConnectionString = Me.ConnectionString}

                            ' A blank department, or a service that is blank or "NA", falls back
                            ' to the per-series value from the same helper.
                            DeptoPadre = ContabilizaBAL.ObtenDeptoContable(ContabilizaBAL.DepartamentoFactura)
                            If DeptoPadre.ToString().Trim() = String.Empty Then
                                DeptoPadre = ContabilizaBAL.ObtenDeptoVacio(serie)
                            End If
                            ServicioFactura = ContabilizaBAL.ServicioFactura
                            If ServicioFactura.ToString().Trim() = String.Empty Or ServicioFactura.ToString().Trim() = "NA" Then
                                ServicioFactura = ContabilizaBAL.ObtenServicioVacio(serie)
                            End If
                            ' Keeps the invoice-level service before the concept loop overwrites
                            ' ServicioFactura per row; the order-account lines use this saved
                            ' value.
                            ServicioCxC = ServicioFactura
                            ' Set only for a cancellation inside the gated branch, with a non-null
                            ' cancellation date and EstatusSAT equal to "Cancelado". It replaces
                            ' the per-concept lines with the single CtaBajaAldevia line below.
                            If StatusFactura = "Cancelacion" Then
                                If Not IsDBNull(FacturaRow("FechaCancelacionISO8601")) Then

                                    If FacturaRow("EstatusSAT") = "Cancelado" Then
                                        canceladaconaldevia = True
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If


                ' The first line is always the main charge, built with the resolved department,
                ' the service and the stamp date; fcha_ts is then cleared.
                PolizaList.Add(InsertaCargo("Facturacion", StatusFactura, FacturaRow, NomPolizaCarga, IdBookDocument, DeptoPadre, ServicioFactura, fcha_ts))
                fcha_ts = Date.MinValue
                '/- Inserto Iva solo si hay
                If CDbl(IIf(IsDBNull(FacturaRow("importeiva")), 0, FacturaRow("importeiva"))) <> 0 Then
                    ' A tasaiva of exactly 16 selects CveCtaIva16; any other rate, or a null one,
                    ' selects CveCtaIva11. A null importeiva counts as 0, so no line is added. IIf
                    ' evaluates both account properties before choosing.
                    PolizaList.Add(Inserta_IVA(StatusFactura, FacturaRow, IIf(Not IsDBNull(FacturaRow("tasaiva")) AndAlso FacturaRow("tasaiva") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), IdBookDocument))
                End If
                '/- Cargo por cliente
                If canceladaconaldevia = False Then
                    If Not FacturaBookDocument.dtDet Is Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then
                        ' The number passed to Inserta_Concepto starts at 3 and advances only when
                        ' a concept is actually added, so posted concepts get consecutive numbers
                        ' (3, 4, 5...) even when rows are skipped.
                        Dim idx As Integer = 3

                        For Each rowConcepto As DataRow In FacturaBookDocument.dtDet.Rows

                            If FactorizajeBookDataSet IsNot Nothing AndAlso FactorizajeBookDataSet.HeaderTable.Columns.Contains("IdServicio") Then
                                If CanceladasitieneComplemento() Then
                                    Dim ContabilizaBAL As Aldevia.CLS_ContabilizaBAL = New Aldevia.CLS_ContabilizaBAL With {.ConnectionString = Me.ConnectionString}

                                    ' Each concept takes its own IdServicio, falling back per
                                    ' series when it is blank or "NA". The department is only
                                    ' filled here if the earlier lookup left it blank.
                                    ServicioFactura = rowConcepto("IdServicio").ToString().Trim()
                                    If DeptoPadre.ToString().Trim() = String.Empty Then
                                        DeptoPadre = ContabilizaBAL.ObtenDeptoVacio(serie)
                                    End If
                                    If ServicioFactura.ToString().Trim() = String.Empty Or ServicioFactura.ToString().Trim() = "NA" Then
                                        ServicioFactura = ContabilizaBAL.ObtenServicioVacio(serie)
                                    End If
                                End If
                            End If
                            ' A null IdPolizaDet counts as False. A non-null value is converted
                            ' from its trimmed text to Boolean, and rows that convert to True are
                            ' not posted.
                            Dim PolizaDet As Boolean = False
                            If Not IsDBNull(rowConcepto("IdPolizaDet")) Then
                                PolizaDet = rowConcepto("IdPolizaDet").ToString().Trim()
                            End If
                            If PolizaDet = False Then
                                PolizaList.Add(Inserta_Concepto(StatusFactura, FacturaRow, rowConcepto, idx, IdBookDocument, ServicioFactura))
                                idx += 1
                            End If

                        Next

                    End If
                Else
                    Dim ContabilizaBAL As Aldevia.CLS_ContabilizaBAL = New Aldevia.CLS_ContabilizaBAL With {.ConnectionString = Me.ConnectionString}
                    If DeptoPadre.ToString().Trim() = String.Empty Then
                        DeptoPadre = ContabilizaBAL.ObtenDeptoVacio(serie)
                    End If
                    If ServicioFactura.ToString().Trim() = String.Empty Or ServicioFactura.ToString().Trim() = "NA" Then
                        ServicioFactura = ContabilizaBAL.ObtenServicioVacio(serie)
                    End If
                    Dim CuentasServicio As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
                    ' With no CtaBajaAldevia configured, this branch adds no line and the
                    ' concepts are not posted at all.
                    Dim CtaBajaAldevia As String = CuentasServicio.GetCtaBajaAldevia()
                    If (Not String.IsNullOrEmpty(CtaBajaAldevia)) Then
                        If StatusFactura = "Cancelacion" Then
                            PolizaList.Add(Me.InsertaCargo("Facturacion", StatusFactura, FacturaRow, CtaBajaAldevia, IdBookDocument, DeptoPadre, ServicioFactura, Date.MinValue))
                        End If
                    End If
                End If

                '/- Inserto descuento solo si hay

                If CDbl(IIf(IsDBNull(FacturaRow("descuento")), 0, FacturaRow("descuento"))) <> 0 Then
                    ' Unlike the other charge lines, this one passes StatusFactura as its first
                    ' argument and no department or service.
                    PolizaList.Add(InsertaCargo(StatusFactura, StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaDescuento, IdBookDocument, String.Empty, String.Empty, Date.MinValue))
                End If

                '/- Inserto comision solo si hay importe
                If CDbl(IIf(IsDBNull(FacturaRow("Total_ComisionIsr")), 0, FacturaRow("Total_ComisionIsr"))) <> 0 Then
                    If StatusFactura = "Facturacion" Then
                        PolizaList.Add(Inserta_ISH(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISH, FacturaRow("FechaDocumentoISO8601").ToString().Trim(), IdBookDocument))
                    End If
                    If StatusFactura = "Cancelacion" Then
                        PolizaList.Add(Inserta_ISH(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISH, FacturaRow("fecha_cancela").ToString().Trim(), IdBookDocument))
                    End If
                End If

                ' Posted to CveCtaImpDerecho, which Valida_ImpDerecho checked earlier in the
                ' chain.
                If CDbl(IIf(IsDBNull(FacturaRow("importe_impuestoderecho")), 0, FacturaRow("importe_impuestoderecho"))) <> 0 Then
                    If StatusFactura = "Facturacion" Then
                        PolizaList.Add(Inserta_ImpDerecho(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaImpDerecho, FacturaRow("FechaDocumentoISO8601").ToString().Trim(), IdBookDocument))
                    End If
                    If StatusFactura = "Cancelacion" Then
                        PolizaList.Add(Inserta_ImpDerecho(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaImpDerecho, FacturaRow("fecha_cancela").ToString().Trim(), IdBookDocument))
                    End If
                End If

                ' The ISR and retained IVA amounts drive lines whose settings Valida_ISR and
                ' Valida_IVARetenido checked against the whole document beforehand.
                Dim importeIsr = CDbl(IIf(IsDBNull(FacturaRow("importeisr")), 0, FacturaRow("importeisr")))
                If importeIsr <> 0 Then
                    If StatusFactura = "Facturacion" Then
                        PolizaList.Add(Inserta_ISR(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISR, FacturaRow("FechaDocumentoISO8601").ToString().Trim(), IdBookDocument))
                    End If
                    If StatusFactura = "Cancelacion" Then
                        PolizaList.Add(Inserta_ISR(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaISR, FacturaRow("fecha_cancela").ToString().Trim(), IdBookDocument))
                    End If
                End If

                Dim importeIvaRet = CDbl(IIf(IsDBNull(FacturaRow("ImporteIvaRetenido")), 0, FacturaRow("ImporteIvaRetenido")))
                If importeIvaRet <> 0 Then
                    If StatusFactura = "Facturacion" Then
                        PolizaList.Add(Inserta_IVARetenido(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaIvaRetenido, FacturaRow("FechaDocumentoISO8601").ToString().Trim(), IdBookDocument))
                    End If
                    If StatusFactura = "Cancelacion" Then
                        PolizaList.Add(Inserta_IVARetenido(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaIvaRetenido, FacturaRow("fecha_cancela").ToString().Trim(), IdBookDocument))
                    End If
                End If

                ' A non-zero ImporteEDO produces the line on CveCtaPropinaFront.
                If CDbl(IIf(IsDBNull(FacturaRow("ImporteEDO")), 0, FacturaRow("ImporteEDO"))) <> 0 Then
                    If StatusFactura = "Facturacion" Then
                        PolizaList.Add(Inserta_PropinaFront(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaPropinaFront, FacturaRow("FechaDocumentoISO8601").ToString().Trim(), IdBookDocument))
                    End If
                    If StatusFactura = "Cancelacion" Then
                        PolizaList.Add(Inserta_PropinaFront(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaPropinaFront, FacturaRow("fecha_cancela").ToString().Trim(), IdBookDocument))
                    End If
                End If


                '-----------------------------------------------------------------
                If ConfigGralCxCInfo IsNot Nothing Then
                    With ConfigGralCxCInfo
                        ' In "Devengar" mode two more charge lines are added, client order and
                        ' accrual order, both carrying the invoice-level service and no
                        ' department. Either account missing aborts the whole posting with a
                        ' message that the Catch wraps.
                        If .CxCContabilizaCtasOrden = sMetodoDevengar Then
                            If Not IsDBNull(.CtaClienteOrden) Then

                                PolizaList.Add(InsertaCargo("Facturacion", StatusFactura, FacturaRow, .CtaClienteOrden, IdBookDocument, String.Empty, ServicioCxC, Date.MinValue))

                                If Not IsDBNull(.CtaDevengarOrden) Then
                                    PolizaList.Add(Me.InsertaCargo("Facturacion", StatusFactura, FacturaRow, .CtaDevengarOrden, IdBookDocument, String.Empty, ServicioCxC, Date.MinValue))
                                Else
                                    Throw New Exception("Cta. Devengar no esta configurada")
                                End If
                            Else
                                Throw New Exception("Cta. Cliente no esta configurada")
                            End If
                        End If
                    End With
                End If

                ' The totals are Double sums of every line built so far, including the
                ' order-account lines, which is why the difference is rounded before comparing.
                If PolizaList IsNot Nothing AndAlso PolizaList.Count > 0 Then
                    For Each PolizaInfo As CLS_PolizaInfo In PolizaList
                        TotalCargo += PolizaInfo.Cargo
                        TotalCredito += PolizaInfo.Credito
                    Next
                End If

                ' Totals are compared after rounding their difference to cents. For example, 1160.00 in charges
                ' against 1159.99 in credits adds a line to CveCtaAjuste, which was validated
                ' earlier. The adjustment receives the full list so it can see every line already
                ' built.
                If Math.Round(TotalCargo - TotalCredito, 2) <> 0 Then
                    ' The adjustment is added only for the two known statuses; for any other
                    ' status the list is saved unbalanced.
                    If StatusFactura = "Facturacion" Then
                        PolizaList.Add(Inserta_Ajuste(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaAjuste, FacturaRow("FechaDocumentoISO8601").ToString().Trim(), PolizaList))
                    End If

                    If StatusFactura = "Cancelacion" Then
                        PolizaList.Add(Inserta_Ajuste(StatusFactura, FacturaRow, ConfigGralCxCInfo.CveCtaAjuste, FacturaRow("fecha_cancela").ToString().Trim(), PolizaList))
                    End If
                End If


                ' Save returns an empty string on success and an error text otherwise; it receives
                ' the complete list in build order.
                Dim errorMessage As String = (New CLS_PolizaBAL("CFDI_PlantillaMovimientos") With {.ConnectionString = Me.ConnectionString}).Save(PolizaList, Nothing)
                ' On success the folio is IdBookDocument, and on failure it is the error text
                ' itself. For example, a successful save of document 1520 returns "PolizaID:
                ' 1520", while a failed one stores and returns the error text in the same place.
                Dim sFoliopoliza As String = IIf(String.IsNullOrEmpty(errorMessage), IdBookDocument, errorMessage)
                If StatusFactura = "Facturacion" Then
                    If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                        ' Invoicing stores the folio in cbtePorBaja and cancelling stores it in
                        ' cbtePorBajaCanc, so both references can coexist on the same header; the
                        ' document is saved right after.
                        FacturaBookDocument.dtEnc.Rows(0)("cbtePorBaja") = sFoliopoliza
                        FacturaBookDocument.Save()
                    End If
                End If

                If StatusFactura = "Cancelacion" Then
                    If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                        FacturaBookDocument.dtEnc.Rows(0)("cbtePorBajaCanc") = sFoliopoliza
                        FacturaBookDocument.Save()
                    End If
                End If

                Result = "PolizaID: " + sFoliopoliza

            Catch ex As Exception
                ' The wrapped message replaces the original exception, so callers see only the
                ' text after the fixed prefix.
                Throw New Exception(String.Format("No se pudo cargar contabilizar el Documento. {0}", ex.Message))
            End Try

            Return Result
        End Function

    End Class
End Namespace
