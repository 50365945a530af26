' Validates invoices and credit notes before they are posted as accounting policies (POLIZAS), and
' posts a credit note's policy. ContabilizaNotaDeCredito runs duplicate and account checks in a
' fixed order and stops at the first non-empty message. It then takes a folio, builds the detail
' lines, saves the policy and writes the folio back onto the note. Every validator uses the same
' convention: an empty string means the document may proceed, text is a message for the user, and
' unexpected errors are rethrown with a Spanish context message. The validators read class fields
' shared across the partial class (ConfigGralCxCInfo, MesProceso, AnioProceso, ConnectionString),
' so those must be filled before they run; CargaMesAñoProceso fills the month and year.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf

Namespace BusinessLayer.Procesos
    Partial Public Class CLS_ContabilizaBAL

        ''' <summary>
        ''' Posts a credit note as a policy. StatusNotaCredito "N" means a new note and "C" a
        ''' cancellation. Any other value skips both duplicate checks and both write-backs, but
        ''' still builds and saves the policy. The method returns either the first validation
        ''' message found or a confirmation that holds the folio.
        ''' </summary>
        Public Function ContabilizaNotaDeCredito(StatusNotaCredito As String, NotaBookDocument As CLS_Book_Document) As String

            Dim MensajeValidacion As String = String.Empty

            Try

                ' Only the first header row is used. An empty dtEnc raises an exception here,
                ' which the Catch wraps.
                Dim RowNotaDeCredito As DataRow = NotaBookDocument.dtEnc.Rows(0)

                'Se verifica que la poliza no exista (recontabilizacion)
                If (StatusNotaCredito = "N") Then
                    ' For a new note, a non-empty result means a policy already exists for it.
                    ' Returning here stops before any folio is taken or any data is written.
                    MensajeValidacion = ValidaExiste_NotaEnPolizas(NotaBookDocument)
                    If MensajeValidacion <> String.Empty Then
                        Return MensajeValidacion
                    End If
                End If

                'Se verifica que la poliza de la cancelación no exista
                If (StatusNotaCredito = "C") Then
                    ' For a cancellation, the check looks for the cancellation's own policy, not
                    ' the one made when the note was created.
                    MensajeValidacion = ValidaExiste_CancelacionDeNotaEnPolizas(NotaBookDocument)
                    If MensajeValidacion <> String.Empty Then
                        Return MensajeValidacion
                    End If
                End If

                'Se verifica que exista la cuenta del cliente
                MensajeValidacion = Valida_CuentaCliente(RowNotaDeCredito)
                ' The customer-account check runs after the duplicate checks. A repeated posting
                ' is therefore reported as a duplicate even when the account is also missing.
                If MensajeValidacion <> String.Empty Then
                    Return MensajeValidacion
                End If

                'Se verifica que existen las cuentas para cada uno de los insumos
                MensajeValidacion = valida_ConceptosFactura(NotaBookDocument)
                ' The per-item account check over the detail rows is the last validation. From
                ' here on the method writes data, so any new check must go above this point.
                If MensajeValidacion <> String.Empty Then
                    Return MensajeValidacion
                End If

                'Se prepara la poliza
                Dim PolizasList As New List(Of CLS_PolizaInfo)
                ' The local period id drives the folio lookup below. IdCapturaContable, a class
                ' field, is filled by a separate call to the same function.
                Dim IdPeriodoCaptura = ObtenIdCapturaDePoliza()
                IdCapturaContable = ObtenIdCapturaDePoliza()
                Dim PolizasBookDataset As New CLS_BookDataset("POLIZAS", "1=0")
                ' The folio series comes from the note's own DFECHA, not from the process period.
                ' For example, a note dated in March asks for month 3 of that note's year.
                Dim MesNotaDeCredito As Integer = Month(CDate(RowNotaDeCredito("DFECHA")))
                Dim AñoNotaDeCredito As Integer = Year(CDate(RowNotaDeCredito("DFECHA")))

                'Instanciando clase de polizas
                Dim PolizaBal As New CLS_PolicyBAL With {
                    .ConnectionString = Me.ConnectionString}

                'Se obtiene el siguiente numero de folio de nota de credito
                Dim FolioPoliza As Long = PolizaBal.GetNextFolio_Serie_AnioMesProceso(AñoNotaDeCredito, MesNotaDeCredito, IdPeriodoCaptura)
                ' A zero folio means no folio series exists for that year, month and capture
                ' period, so nothing is saved.
                If FolioPoliza = 0 Then
                    Return "ERROR: No hay un folio dado de alta para el tipo de poliza de Nota de Crédito"
                End If

                'Datos del cliente
                Dim TextoCliente As String = IIf(IsDBNull(RowNotaDeCredito("CVE_CTE")) OrElse RowNotaDeCredito("CVE_CTE") = 0,
                    $"Factura {RowNotaDeCredito("CFD_CVE_DOC")}",
                    $"NC: Serie:ND {RowNotaDeCredito("CFD_CVE_DOC")} / Folio {RowNotaDeCredito("CVE_CTE")}")
                ' CLAVE_TP is read from the first TIPOPOL row selected with TextoCliente.
                ' TextoCliente is "Factura <doc>" when CVE_CTE is null or 0, and the NC series
                ' text otherwise. If no row matches, Rows(0) throws and the Catch wraps it.
                Dim TipoPolizaN As String = New CLS_BookDataset("TIPOPOL", TextoCliente).HeaderTable.Rows(0)("CLAVE_TP").ToString.Trim
                ' The general lines go into PolizasList first. The customer line follows, and its
                ' VAT account is CveCtaIva16 only when IMP_TOT2 equals 16; a null or any other
                ' value picks CveCtaIva11. One line per detail row comes last, so the saved policy
                ' keeps that order.
                PolizasList.AddRange(GeneraDetallesPoliza("N", StatusNotaCredito, RowNotaDeCredito, TipoPolizaN, FolioPoliza))

                'Cuenta del cliente
                PolizasList.Add(GeneraDetalleCliente(StatusNotaCredito, RowNotaDeCredito, IIf(Not IsDBNull(RowNotaDeCredito("IMP_TOT2")) AndAlso RowNotaDeCredito("IMP_TOT2") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), FolioPoliza))
                'Partidas generales

                Dim RowIndex As Integer = 0
                ' Each detail row adds one line, and RowIndex passes the row's zero-based
                ' position. For example, the third detail row gets 2.
                For Each RowNotaDet As DataRow In NotaBookDocument.dtDet.Rows
                    PolizasList.Add(GeneraDetalleInsumo(StatusNotaCredito, RowNotaDeCredito, RowNotaDet, FolioPoliza, RowIndex))
                    RowIndex += 1
                Next

                'Se salva la poliza
                Dim IdPolizaField As String = New CLS_PolizaBAL("POLIZAS") With {.ConnectionString = ConnectionString}.Save(PolizasList, Nothing)
                ' When Save returns an empty or null id, the value falls back to the note's
                ' CFD_CVE_DOC.
                Dim FolioPolizaField As String = IIf(String.IsNullOrEmpty(IdPolizaField), RowNotaDeCredito("CFD_CVE_DOC"), IdPolizaField)
                ' A new note stores the folio in POLR_NUMERO. A cancellation stores it in
                ' POLR_NUMERO_C, the same field that ValidaExiste_CancelacionDeFacturaEnPolizas
                ' reads on invoices.
                If (StatusNotaCredito = "N") Then
                    'se guarda el numero de póliza en la nota de crédito (solo cuando se trata de una nota nueva)
                    NotaBookDocument.dtEnc.Rows(0)("POLR_NUMERO") = FolioPoliza
                    ' The policy is already stored by the time this runs. If this save fails, the
                    ' policy stays saved but the note does not record its folio.
                    NotaBookDocument.Save()
                End If

                If (StatusNotaCredito = "C") Then
                    'se guarda el numero de póliza en la cancelación de la factura (solo cuando se tataá de la cancelación)
                    NotaBookDocument.dtEnc.Rows(0)("POLR_NUMERO_C") = FolioPoliza
                    NotaBookDocument.Save()
                End If

                'Mensaje devuelto
                MensajeValidacion = "Documento guardado con el numero de folio " & FolioPoliza
            Catch ex As Exception
                ' Only the inner message is carried over. The original exception is not attached
                ' as InnerException, so its type and stack are lost to callers.
                Throw New Exception(String.Format("No se pudo realizar la póliza de la factura. Detalle: {0} ", ex.Message))
            End Try

            Return MensajeValidacion

        End Function

        ''' <summary>
        ''' Checks whether an invoice has already been posted. If a policy matches the invoice's
        ''' CFD_CVE_DOC and UUID, it returns a message and fills POLR_NUMERO when that field is
        ''' blank. Otherwise it returns a message only when the invoice falls before the open
        ''' process month, because earlier periods cannot be posted.
        ''' </summary>
        Protected Function ValidaExiste_FacturaEnPolizas(FacturaBookDocument As CLS_Book_Document) As String

            Dim Resultado As String = String.Empty

            Try
                Dim RowFactura As DataRow = FacturaBookDocument.dtEnc.Rows(0)
                Dim CodigoClienteFactura = CStr(RowFactura("CFD_CVE_DOC"))
                Dim FolioFiscalFactura = RowFactura("UUID").ToString.Trim
                Dim NumeroPoliza As String = String.Empty

                'Se verifica si ya existe el poliza, comparando CFD_CVE_DOC+UUID
                Dim RowPolizaED As DataRow = ValidaExistePolizaDeFactura(CodigoClienteFactura, FolioFiscalFactura)
                If Not (RowPolizaED Is Nothing) Then
                    Dim SeriePoliza As String = RowPolizaED("SERIE").ToString.Trim
                    Dim FolioPoliza As String = RowPolizaED("FOLIO").ToString.Trim
                    NumeroPoliza = RowPolizaED("NUMERO_PO").ToString.Trim
                    Resultado = "La factura ya ha sido contabilizada en el Periodo " & SeriePoliza & ", Folio " & FolioPoliza & " y Número de Documento " & NumeroPoliza

                    ' The policy number is written only when the field is empty, so an existing
                    ' number is never overwritten.
                    If String.IsNullOrEmpty(RowFactura("POLR_NUMERO").ToString.Trim) Then
                        'se graba el numero de poliza en la factura
                        FacturaBookDocument.dtEnc.Rows(0)("POLR_NUMERO") = NumeroPoliza
                        FacturaBookDocument.Save()
                    End If

                    Return Resultado
                End If

                'busqueda de la factura en el sataadd

                Dim FechaFactura As Date = RowFactura("DFECHA")
                Dim MesPeriodoFactura As Integer = Month(FechaFactura)
                Dim AñoPeridoFactura As Integer = Year(FechaFactura)

                ' The cutoff is day 1 of the process month. For example, with MesProceso 5, an
                ' invoice dated in month 4 gets the message and any date from month 5 on passes. A
                ' null DFECHA cannot convert to Date and throws.
                If (FechaFactura < New Date(AnioProceso, MesProceso, 1)) Then
                    Resultado = "La factura no ha sido contabilizada en el Periodo " & CStr(MesProceso) & "." & CStr(AnioProceso) & " NO hay rollo hacia atras"
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo validar si la poliza de la factura ya existia. Detalles: {0}", ex.Message))
            End Try

            Return Resultado

        End Function

        ''' <summary>
        ''' Returns the first matching POLIZAS header row, or Nothing when there is no match or no
        ''' HeaderTable. Single quotes are doubled so a value containing an apostrophe stays inside
        ''' its literal.
        ''' </summary>
        Private Function ValidaExistePolizaDeFactura(CodigoClienteFactura As String, FolioFiscalFactura As String) As DataRow

            Dim RowResult As DataRow = Nothing
            Try

                Dim PolizaDataset As New CLS_BookDataset("POLIZAS", $"TXT_REFERENCIA='{Replace(CodigoClienteFactura, "'", "''")}' and TXT_NOMBRE='{Replace(FolioFiscalFactura, "'", "''")}'")
                If Not (PolizaDataset.HeaderTable Is Nothing) Then
                    If (PolizaDataset.HeaderTable.Rows.Count > 0) Then
                        RowResult = PolizaDataset.HeaderTable.Rows(0)
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return RowResult

        End Function

        ''' <summary>
        ''' Cancellation counterpart of ValidaExiste_FacturaEnPolizas. It first trusts POLR_NUMERO_C
        ''' on the invoice, then looks for a matching policy, and finally applies the process-month
        ''' cutoff to the cancellation date.
        ''' </summary>
        Protected Function ValidaExiste_CancelacionDeFacturaEnPolizas(FacturaBookDocument As CLS_Book_Document) As String

            Dim Resultado As String = String.Empty

            Try

                Dim RowFactura As DataRow = FacturaBookDocument.dtEnc.Rows(0)
                Dim NumeroCancelFactura = RowFactura("POLR_NUMERO_C").ToString.Trim
                Dim NumeroPoliza As String = String.Empty

                'Se verifica primeramente si el campo POLR_NUMERO_C existe como parte de los campos de la factura,
                'en cuyo caso, si ya tiene un numero de poliza, se responde de inmediato que la poliza ya existe

                If NumeroCancelFactura > "0" Then

                    Resultado = "La cancelación de la factura ya ha sido contabilizada en el Periodo " & NumeroCancelFactura

                Else

                    'se verifica si ya existe la poliza, comparando CFD_CVE_DOC+UUID
                    Dim RowPolizaED As DataRow = ValidaExistePolizaDeCancelacionDeFactura(RowFactura("CFD_CVE_DOC"), RowFactura("UUID"))
                    If Not (RowPolizaED Is Nothing) Then

                        Dim SerieFactura As String = RowPolizaED("SERIE").ToString.Trim
                        Dim FolioFactura As String = RowPolizaED("FOLIO").ToString.Trim
                        NumeroPoliza = RowPolizaED("NUMERO_PO").ToString.Trim
                        Resultado = "La cancelación de la factura ya ha sido contabilizada en el Periodo " & SerieFactura & ", Folio " & FolioFactura & " y Número de Documento " & NumeroPoliza

                        ' In this branch the field is empty or a value not above "0", such as "0".
                        ' Only the empty case is filled in with the found policy number.
                        If String.IsNullOrEmpty(NumeroCancelFactura) Then
                            'en el mismo caso, hay que hacer un update para grabar el numero de poliza de la cancelación de la factura
                            FacturaBookDocument.dtEnc.Rows(0)("POLR_NUMERO_C") = NumeroPoliza
                            FacturaBookDocument.Save()
                        End If

                    Else
                        'busqueda de la factura en el sataadd
                        Dim FechaFactura As Date = RowFactura("FECHA__CAN")
                        Dim MesPeriodoFactura As Integer = Month(FechaFactura)
                        Dim AñoPeridoFactura As Integer = Year(FechaFactura)

                        If (FechaFactura < New Date(AnioProceso, MesProceso, 1)) Then
                            Resultado = "La factura no ha sido contabilizada en el Periodo " & CStr(MesProceso) & "." & CStr(AnioProceso) & " NO hay rollo hacia atras"
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo validar si la poliza de la cancelación de la factura ya existia. Detalles: {0}", ex.Message))
            End Try

            Return Resultado

        End Function

        ''' <summary>
        ''' Runs the same query shape as ValidaExistePolizaDeFactura: reference equals the document
        ''' key and name equals the UUID, with quotes doubled. It returns the first row or Nothing.
        ''' </summary>
        Private Function ValidaExistePolizaDeCancelacionDeFactura(CodigoClienteFactura As String, FolioFiscalCancelFactura As String) As DataRow

            Dim RowResult As DataRow = Nothing
            Try

                Dim PolizaDataset As New CLS_BookDataset("POLIZAS", $"TXT_REFERENCIA='{Replace(CodigoClienteFactura, "'", "''")}' AND TXT_NOMBRE='{Replace(FolioFiscalCancelFactura, "'", "''")}'")
                If Not (PolizaDataset.HeaderTable Is Nothing) Then
                    If (PolizaDataset.HeaderTable.Rows.Count > 0) Then
                        RowResult = PolizaDataset.HeaderTable.Rows(0)
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return RowResult

        End Function

        ''' <summary>
        ''' Fails only when DESCUENTO is non-zero and no discount account is configured. A null
        ''' discount counts as 0 and always passes.
        ''' </summary>
        Protected Function Valida_Descuentos(RowFactura As DataRow) As String

            Try
                'Solo en caso de que la factura tenga un descuento, el codigo de la cuenta debe estar definido
                If CDbl(IIf(IsDBNull(RowFactura("DESCUENTO")), 0, RowFactura("DESCUENTO"))) <> 0 AndAlso String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaDescuento) Then
                    Return "No se ha definido una cuenta de descuento en la configuración de facturación eBook"
                End If

                Return String.Empty
            Catch ex As Exception
                Throw New Exception(String.Format("Existe un problema en la validación de descuentos en la factura. Detalle: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Loads the general receivables configuration. It returns the configuration only when Id
        ''' is above 0 and the 16% VAT account is set; otherwise it throws. It does not assign
        ''' ConfigGralCxCInfo itself.
        ''' </summary>
        Public Function CargaConfiguracionGeneralCxC() As CLS_GeneralConfigInfo

            Dim ConfigGralCxC As CLS_GeneralConfigInfo = Nothing

            Try
                Dim ConfigGralBal As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
                ConfigGralCxC = ConfigGralBal.GetEntityObject()

                ' A missing record and an Id of 0 or below are treated alike, both as "no
                ' configuration".
                If Not (ConfigGralCxC Is Nothing) AndAlso ConfigGralCxC.Id > 0 Then

                    If String.IsNullOrEmpty(ConfigGralCxC.CveCtaIva16) Then
                        Throw New Exception("No se encuentra dada de alta la cuenta para la provision del Iva al 16%")
                    End If

                    Return ConfigGralCxC
                Else
                    Throw New Exception("No existe una configuración eBook para el modulo de facturación")
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Reads the process month from the FOLIO value of project variable "meses" and the year
        ''' from its "anio" value. These fields set the cutoff used by the already-posted checks.
        ''' </summary>
        Protected Sub CargaMesAñoProceso()

            Dim VariableAnio As CLS_ProjectVariableInfo
            Dim ProjectVariableBal As CLS_ProjectVariableBAL = New CLS_ProjectVariableBAL With {.ConnectionString = ConnectionString}
            Dim VariableMes As CLS_ProjectVariableInfo = ProjectVariableBal.GetProjectVariable("meses", "meses", "FOLIO")
            MesProceso = VariableMes.NumeroValue

            VariableAnio = ProjectVariableBal.GetProjectVariable("meses", "meses", "anio")
            AnioProceso = VariableAnio.NumeroValue

        End Sub

        ''' <summary>
        ''' Fails only when IMP_ISH is non-zero and no lodging-tax account is configured. A null
        ''' counts as 0.
        ''' </summary>
        Protected Function Valida_ISH(RowFactura As DataRow) As String

            Try
                'Solo en caso de que la factura tenga un ISH, el codigo de la cuenta debe estar definido
                If CDbl(IIf(IsDBNull(RowFactura("IMP_ISH")), 0, RowFactura("IMP_ISH"))) <> 0 AndAlso
                        String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaISH) Then

                    Return "No se ha definido una cuenta de impuestos sobre hospedaje en la configuración de facturación eBook"
                End If

                Return String.Empty
            Catch ex As Exception
                Throw New Exception(String.Format("Existe un problema en la validación de ISH en la factura. Detalle: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Sums VALOR_ISR across the detail rows, counting nulls as 0. For example, rows of 10.5,
        ''' null and 4 give 14.5. A missing or empty detail table gives 0.
        ''' </summary>
        Protected Function Valida_ISR(FacturaBookDocument As CLS_Book_Document) As String

            Dim SumaISR As Double = 0
            Try
                If Not (FacturaBookDocument.dtDet Is Nothing) Then
                    If FacturaBookDocument.dtDet.Rows.Count > 0 Then
                        For Each RowFacura As DataRow In FacturaBookDocument.dtDet.Rows
                            SumaISR += IIf(IsDBNull(RowFacura("VALOR_ISR")), 0, RowFacura("VALOR_ISR"))
                        Next
                    End If
                End If
                ' The total is written to the header before the account check, so the header is
                ' updated even when the method returns a message.
                FacturaBookDocument.dtEnc.Rows(0)("VALOR_ISR") = SumaISR
                If (SumaISR <> 0) AndAlso
                        String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaISR) Then

                    Return "No se ha definido una cuenta de ISR en la configuración de facturación eBook"
                Else
                    Return String.Empty
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("Existe un problema en la validación de IVA Retenido en la factura. Detalle: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Sums VALOR_RETENIDO across the detail rows the same way, counting nulls as 0, and stores
        ''' the total in the header's VALOR_RETENIDO. It then requires an IVA Retenido account only
        ''' when the total is non-zero.
        ''' </summary>
        Protected Function Valida_IVARetenido(FacturaBookDocument As CLS_Book_Document) As String
            Dim SumaIVARetenido As Double = 0
            Try
                If Not (FacturaBookDocument.dtDet Is Nothing) Then
                    If FacturaBookDocument.dtDet.Rows.Count > 0 Then
                        For Each RowFacura As DataRow In FacturaBookDocument.dtDet.Rows
                            SumaIVARetenido += IIf(IsDBNull(RowFacura("VALOR_RETENIDO")), 0, RowFacura("VALOR_RETENIDO"))
                        Next

                    End If
                End If

                FacturaBookDocument.dtEnc.Rows(0)("VALOR_RETENIDO") = SumaIVARetenido

                If (SumaIVARetenido <> 0) AndAlso
                        String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaIvaRetenido) Then
                    Return "No se ha definido una cuenta de IVA Retenido en la configuración de facturación eBook"
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Existe un problema en la validación de IVA Retenido en la factura. Detalle: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Checks the tip amount only when the header table has an IMP3 column. Documents without
        ''' that column always pass.
        ''' </summary>
        Protected Function Valida_PropinaFront(RowFactura As DataRow) As String

            Try

                'Solo en caso de que la factura tenga una propina, el codigo de la cuenta debe estar definido
                If RowFactura.Table.Columns.Contains("IMP3") Then

                    ' A null IMP3 counts as 0. Only a non-zero amount needs CveCtaPropinaFront.
                    If CDbl(IIf(IsDBNull(RowFactura("IMP3")), 0, RowFactura("IMP3"))) <> 0 AndAlso
                            String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaPropinaFront) Then

                        Return "No se ha definido una cuenta de propina al frontera en la configuración de facturación eBook"

                    End If

                End If

                Return String.Empty

            Catch ex As Exception
                Throw New Exception(String.Format("Existe un problema en la validación de propinas en la factura. Detalle: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Makes sure an adjustment account exists in the configuration. When CveCtaAjuste is
        ''' empty, it creates a CUENTAS record with CUEN_CUENTA "4007", saves it, and copies the
        ''' saved value into ConfigGralCxCInfo.CveCtaAjuste. It always returns an empty string, and
        ''' failures surface only as exceptions.
        ''' </summary>
        Protected Function Valida_CuentaAjuste() As String

            Try

                'Solo en caso de que el cliente/importe tenga una cuenta de ajuste. 
                'esta debe existir y estar definida en la configuración de facturación eBook. 

                If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaAjuste) Then
                    Dim CuentaCtoBal As New CLS_CuentaContableBAL
                    Dim CuentasValidadas As Boolean = CuentaCtoBal.VerifyCuentasContables
                    Dim CuentaContableBookDoc As New CLS_Book_Document(New CLS_Book().GetBook(BookName.CUENTAS))
                    CuentaContableBookDoc.SetNumDocto(1)
                    CuentaContableBookDoc.dtEnc.Rows(0)("CUEN_CUENTA") = "4007"

                    CuentaContableBookDoc.Save()
                    ' The value is read back from the saved row rather than reusing the literal,
                    ' so whatever Save leaves in CUEN_CUENTA becomes the configured adjustment
                    ' account.
                    ConfigGralCxCInfo.CveCtaAjuste = CuentaContableBookDoc.dtEnc.Rows(0)("CUEN_CUENTA")

                End If

                Return String.Empty

            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo dar de Alta la Cuenta de Ajuste. Detalle {0}", ex.Message))
            End Try

        End Function

    End Class

End Namespace
