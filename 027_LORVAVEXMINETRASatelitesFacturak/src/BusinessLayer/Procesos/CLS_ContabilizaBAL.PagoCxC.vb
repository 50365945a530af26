' Builds and saves one accounting entry (póliza) for a customer payment covering one or more
' invoice rows, using the CXCPAG book configuration. ContabilizaPagoCxC checks the date against
' the process period, loads the CXCPAG account settings and reserves a folio. It then appends
' lines to ListaPoliza in a fixed order: the CveCtaBanco line, one customer line per invoice row
' with optional tax and exchange-difference lines, and, when CteCtaGastosBco is "SI", a further
' block of lines. The two AddPoliza overloads shown each turn one amount into a CLS_PolizaInfo
' line, with opposite sign conventions. Nothing is saved until the single Save call at the end,
' and the function returns the folio used, or 2 when no folio is available.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.DIOT
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf


Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL

    ''' <summary>
    ''' Every row of eFacturasPagar_DataSet.HeaderTable is one invoice being paid. Row 0 also
    ''' supplies values for the whole payment: the payment exchange rate (ImpPagadoFactura) and the
    ''' serie/folio used as the entry's reference. An empty HeaderTable therefore fails at the first
    ''' Rows(0) access. EsCancelacion is passed unchanged to every AddPoliza call, which flips the
    ''' debit/credit side and the reference texts of each line.
    ''' </summary>
    Public Function ContabilizaPagoCxC(ByVal CveCtaCliente As String, ByVal MontoPagoTotal As Double, ByVal Moneda As String, ByVal CveCtaBanco As String, ByVal FechaPoliza As Date, ByVal eFacturasPagar_DataSet As CLS_BookDataset, Optional ByVal EsCancelacion As Boolean = False) As Integer
        'eFacturasPagar_DataSet.HeaderTable Viene con las columnas: SaldoFacturaME (13,2), CveCtaCliente (50), ImpPagadoFactura (19,4), CveCtaContable (50) & OK

        Dim ListaPoliza As List(Of CLS_PolizaInfo)
        Dim IdCapturaContable As Integer

        Dim SerieFactura As String
        Dim FolioFactura As String

        Try
            ListaPoliza = New List(Of CLS_PolizaInfo)

            ' Holds 0 when no "PAGO" capture configuration exists. That 0 is then carried into
            ' every line and into the folio request.
            IdCapturaContable = ObtenIdCapturaDePoliza()

            ' Called before the period check, which reads MesProceso and AnioProceso.
            CargaMesAñoProceso()

            If Microsoft.VisualBasic.Month(FechaPoliza) <> MesProceso OrElse Microsoft.VisualBasic.Year(FechaPoliza) <> AnioProceso Then
                ' A date before the process period is rejected. With process period 5/2024,
                ' 3/2024 and 8/2023 are rejected, while 8/2024 and any date of a later year pass.
                If Microsoft.VisualBasic.Year(FechaPoliza) < AnioProceso OrElse (Microsoft.VisualBasic.Year(FechaPoliza) = AnioProceso AndAlso Microsoft.VisualBasic.Month(FechaPoliza) < MesProceso) Then
                    Throw New Exception("El año de la fecha del periodo no coincide con el mes en proceso:" & MesProceso & "/" & AnioProceso & ", debe actualizar su mes o año de proceso.")
                End If
            End If


            ' All account keys read later (CteCtaDiferencias, CteOpcionDifer,
            ' CteAplicaDiferencias, CteCtaGastosBco, ClienteCTA, and the others) come from row 0
            ' of this book's dtEnc after document 1 is selected. A missing or empty header
            ' therefore stops the process before any line is built.
            Dim ConfigCuentas = (New CoreFoundation.eBook.BusinessLayer.CLS_Book()).GetBook("CXCPAG")
            Dim ConfigCxC As New CLS_Book_Document(ConfigCuentas)

            ConfigCxC.SetNumDocto(1)
            If ConfigCxC.dtEnc Is Nothing OrElse ConfigCxC.dtEnc.Rows.Count <= 0 Then
                Throw New Exception("No se ha configurado Cuentas Contables.")
            End If

            '/* Contabiliza la póliza a partir de la fecha seleccionada y el mes y año siguientes
            Dim FolioPoliza As Long = (New CLS_PolicyBAL() With {.ConnectionString = ConnectionString}).GetNextFolio_Serie_AnioMesProceso(Microsoft.VisualBasic.Year(FechaPoliza), Microsoft.VisualBasic.Month(FechaPoliza), IdCapturaContable)

            ' The whole payment uses the rate in row 0's ImpPagadoFactura. An empty value gives
            ' 0.0, which would make the converted MontoPagoTotal below 0 for a non-MXN payment.
            Dim TipoDeCambioPagado As Double = IIf(String.IsNullOrEmpty(eFacturasPagar_DataSet.HeaderTable.Rows(0)("ImpPagadoFactura").ToString.Trim), 0.0, eFacturasPagar_DataSet.HeaderTable.Rows(0)("ImpPagadoFactura"))
            ' These checks run only when CteAplicaDiferencias is "SI" (compared
            ' case-insensitively) and the payment currency is not MXN. That is the same case in
            ' which the loop later posts to TipoCambioCliente and reads CteOpcionDifer.
            If String.Compare(ConfigCxC.dtEnc.Rows(0)("CteAplicaDiferencias").ToString.Trim, "SI", True) = 0 AndAlso String.Compare(Moneda, "MXN", True) <> 0 Then
                If String.IsNullOrEmpty(ConfigCxC.dtEnc.Rows(0)("TipoCambioCliente").ToString.Trim) Then
                    Throw New Exception("Se requiere una cuenta de tipo de cambio del Cliente para la diferencia de tipos de cambio.")
                ElseIf String.IsNullOrEmpty(ConfigCxC.dtEnc.Rows(0)("CteOpcionDifer").ToString.Trim) Then
                    Throw New Exception("Se requiere el tipo de operación 'Suma/Resta' para las diferencias de Cuentas por Cobrar.")
                End If
            End If

            ' The folio check comes after the configuration checks, so a missing configuration is
            ' reported as an exception even when folios are exhausted.
            If FolioPoliza = 0 Then
                Return 2 'Manda mensaje de error de No hay folios disponibles.
            End If

            ' These row-0 values act as the reference of the whole entry: SerieFactura is the
            ' reference of the bank line and the NumPoliza of the customer lines.
            SerieFactura = eFacturasPagar_DataSet.HeaderTable.Rows(0)("NumDoctoCaja")
            FolioFactura = eFacturasPagar_DataSet.HeaderTable.Rows(0)("FacturaFolio").ToString.Trim

            '/* Si el sistema obtendrá la información de depto y servicio de la factura, se debe contar con columnas en la tabla de Cuentas por Cobrar
            Dim FacturaVista As CLS_Book_Document = ObtenInfoFACTURA(FolioFactura, SerieFactura)
            Dim FacturasBAL As New Aldevia.CLS_ContabilizaBAL With {.ConnectionString = Me.ConnectionString}

            Dim DepartoFAC As String = String.Empty
            Dim ServicioFAC As String = String.Empty
            Dim ServicioYDepartoc As String = String.Empty
            ' Department and service are filled only when the dataset carries a ClienteCTA column
            ' and ObtenerDeptoServicioFactura returns True. Otherwise both stay empty, and
            ' AddPoliza then falls back to department "0001".
            If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("ClienteCTA") Then

                If ObtenerDeptoServicioFactura() = True Then
                    FacturasBAL.ObtenInfoFACTURA(FacturaVista)
                    DepartoFAC = FacturasBAL.ObtenDeptoContable(FacturasBAL.DepartamentoFactura)

                    If DepartoFAC.ToString.Trim = String.Empty Then
                        DepartoFAC = FacturasBAL.ObtenDeptoVacio(FolioFactura)
                    End If

                    ServicioFAC = FacturasBAL.ServicioFactura
                    ' A service of "OBSOLETO" is treated the same as an empty one and replaced by
                    ' the fallback lookup.
                    If ServicioFAC.ToString.Trim = String.Empty Or ServicioFAC.ToString.Trim = "OBSOLETO" Then
                        ServicioFAC = FacturasBAL.ObtenServicioVacio(FolioFactura)
                    End If

                    ' Only the service, not the department, is kept in ServicioYDepartoc. That
                    ' value is reused as the service for the bank-charge block lines.
                    ServicioYDepartoc = ServicioFAC
                End If

            End If

            ' Converts the payment total to MXN with row 0's rate. For example, 1000 USD at 17.5
            ' becomes 17500. An MXN payment (any letter case) is left unchanged.
            If String.Compare(Moneda, "MXN", True) <> 0 Then MontoPagoTotal = (MontoPagoTotal * TipoDeCambioPagado)

            ' First overload: a positive amount lands in Cargo on the bank account. numMovimiento
            ' 0 is stored as 1, so secuencia starts at 2 for the lines that follow.
            ListaPoliza.Add(AddPoliza(CveCtaBanco, MontoPagoTotal, SerieFactura, FechaPoliza, IdCapturaContable, FolioPoliza, EsCancelacion, ServicioFAC, DepartoFAC, 0))

            Dim secuencia As Integer = 2
            For Each visita As DataRow In eFacturasPagar_DataSet.HeaderTable.Rows
                Dim FacturaNum As String = visita("FacturaFolio")
                Dim SerieFac As String = visita("NumDoctoCaja")
                ' A DBNull balance counts as 0. ParidadPago has no such guard, so a DBNull rate
                ' fails the conversion to Decimal.
                Dim MontoPagado As Double = IIf(IsDBNull(visita("SaldoFacturaME")), 0.0, visita("SaldoFacturaME"))
                Dim CveMonedaTipoDeCambio As String = visita("TipoMoneda").ToString.Trim
                Dim TipoCambioPago As Decimal = visita("ParidadPago")

                Dim ImporteAplicadoFAC As Decimal = MontoPagado

                ' Each invoice is converted at its own rate, not the payment's. For example, 100
                ' USD at ParidadPago 17.0 gives ImporteAplicadoFAC 1700. An empty or MXN currency
                ' keeps the original amount.
                If Not String.IsNullOrEmpty(CveMonedaTipoDeCambio) AndAlso String.Compare(CveMonedaTipoDeCambio, "MXN", True) <> 0 Then
                    ImporteAplicadoFAC = (ImporteAplicadoFAC * TipoCambioPago)
                End If


                ' FacturaVista is reassigned on every pass. After the loop it still holds the
                ' invoice of the last row, and the bank-charge block below reads its dtDet.
                FacturaVista = ObtenInfoFACTURA(FacturaNum, SerieFac)

                'Se realiza cada ciclo de cargo según la factura aplicada
                If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("ClienteCTA") Then

                    If ObtenerDeptoServicioFactura() = True Then
                        FacturasBAL.ObtenInfoFACTURA(FacturaVista)
                        DepartoFAC = FacturasBAL.ObtenDeptoContable(FacturasBAL.DepartamentoFactura)

                        If DepartoFAC.ToString.Trim = String.Empty Then
                            DepartoFAC = FacturasBAL.ObtenDeptoVacio(FacturaNum)
                        End If

                        ServicioFAC = FacturasBAL.ServicioFactura
                        If ServicioFAC.ToString.Trim = String.Empty Or ServicioFAC.ToString.Trim = "OBSOLETO" Then
                            ServicioFAC = FacturasBAL.ObtenServicioVacio(FacturaNum)
                        End If
                    End If

                End If
                'Abono a la cuenta del cliente
                ListaPoliza.Add(AddPoliza(visita("CveCtaCliente").ToString.Trim,
                                      visita("CveCtaContable").ToString.Trim,
                                      SerieFac,
                                      ImporteAplicadoFAC,
                                      SerieFactura,
                                      FacturaNum,
                                      CveMonedaTipoDeCambio,
                                      TipoDeCambioPagado,
                                      FechaPoliza,
                                      FolioPoliza,
                                      IdCapturaContable,
                                      EsCancelacion,
                                      ServicioFAC, DepartoFAC, secuencia))

                ' secuencia advances only after customer lines. The tax and difference lines added
                ' below do not consume a sequence number.
                secuencia = secuencia + 1
                'Aplicaca al Cliente
                Dim CvePorDiferTipoCambioComprador As String = String.Empty
                If ConfigCxC.dtEnc.Rows(0)("CteCtaDiferencias") IsNot Nothing AndAlso ConfigCxC.dtEnc.Rows(0)("CteCtaDiferencias") IsNot DBNull.Value Then
                    CvePorDiferTipoCambioComprador = ConfigCxC.dtEnc.Rows(0)("CteCtaDiferencias")
                End If
                If String.IsNullOrWhiteSpace(CvePorDiferTipoCambioComprador) Then
                    If String.Compare(CvePorDiferTipoCambioComprador.ToString.Trim, "SI", True) = 0 Then

                        Dim ImporteOperDifer As Double = 0.0

                        If ImporteOperDifer > 0.0 Then
                            'Se debe considerar en la siguiente línea que la cuenta del cliente viene negativa, por lo que es cargo, pues se indica el distinto de cargo.
                            ListaPoliza.Add(AddPoliza(CveCtaCliente, SerieFac, ImporteOperDifer, ConfigCxC.dtEnc.Rows(0)("CteCtaIvaTras").ToString.Trim, SerieFactura, FechaPoliza, FolioPoliza, IdCapturaContable, EsCancelacion, "0001"))

                            ListaPoliza.Add(AddPoliza(CveCtaCliente, SerieFac, ImporteOperDifer, ConfigCxC.dtEnc.Rows(0)("CteCtaOperDifer").ToString.Trim, SerieFactura, FechaPoliza, FolioPoliza, IdCapturaContable, FacturaNum, EsCancelacion))
                        End If
                    End If
                End If


                ' Runs for each invoice when CteOpcionDifer equals "SI", independently of the
                ' exchange-difference block that follows.
                Dim CveOpcionDiferTipCambioComprador As String = String.Empty
                If ConfigCxC.dtEnc.Rows(0)("CteOpcionDifer") IsNot Nothing AndAlso ConfigCxC.dtEnc.Rows(0)("CteOpcionDifer") IsNot DBNull.Value Then
                    CveOpcionDiferTipCambioComprador = ConfigCxC.dtEnc.Rows(0)("CteOpcionDifer")
                End If
                If Not String.IsNullOrWhiteSpace(CveOpcionDiferTipCambioComprador) Then
                    If String.Compare(CveOpcionDiferTipCambioComprador.ToString.Trim, "SI", True) = 0 Then

                        Dim TotalFactura As Double = ObtenTotalFYImpuestosTraslado(FacturaVista)

                        ' The ratio ImporteAplicadoFAC / MontoPagado equals the invoice's
                        ' ParidadPago for a foreign invoice, 1 for an MXN one, and 0 when the
                        ' balance is zero or negative. For example, TotalFactura 116 with a ratio
                        ' of 17 gives ImporteOperDifer 1972. The two lines that follow post this
                        ' amount to CteCtaIvaTras and CteCtaOperDifer.
                        Dim TasaIVA As Double = IIf(MontoPagado <= 0, 0, (ImporteAplicadoFAC / MontoPagado))
                        Dim ImporteOperDifer As Double = TotalFactura * TasaIVA

                        If ImporteOperDifer > 0.0 Then
                            'Se debe considerar en la siguiente línea que la cuenta del cliente viene negativa, por lo que es cargo, pues se indica el distinto de cargo.
                            ListaPoliza.Add(AddPoliza(CveCtaCliente, SerieFac, ImporteOperDifer, CStr(ConfigCxC.dtEnc.Rows(0)("CteCtaIvaTras")), SerieFactura, FechaPoliza, FolioPoliza, IdCapturaContable, EsCancelacion, "0001"))

                            ListaPoliza.Add(AddPoliza(CveCtaCliente, SerieFac, ImporteOperDifer, CStr(ConfigCxC.dtEnc.Rows(0)("CteCtaOperDifer")), SerieFactura, FechaPoliza, FolioPoliza, IdCapturaContable, FacturaNum, EsCancelacion))
                        End If

                    End If
                End If

                Dim DivisionPagoAlCliente As String = String.Empty
                If ConfigCxC.dtEnc.Rows(0)("CteAplicaDiferencias") IsNot Nothing AndAlso ConfigCxC.dtEnc.Rows(0)("CteAplicaDiferencias") IsNot DBNull.Value Then
                    DivisionPagoAlCliente = ConfigCxC.dtEnc.Rows(0)("CteAplicaDiferencias")
                End If

                ' Only a non-blank CteAplicaDiferencias of "SI" takes the first path. A non-blank
                ' value other than "SI" posts no difference at all. Only a blank value falls to
                ' the Else branch.
                If Not String.IsNullOrWhiteSpace(DivisionPagoAlCliente) Then
                    If String.Compare(DivisionPagoAlCliente, "SI", True) = 0 Then
                        If Not String.IsNullOrEmpty(CveMonedaTipoDeCambio) AndAlso String.Compare(Moneda, "MXN", True) <> 0 Then
                            ' Example: payment 100 USD at 17.5 gives MontoPagoTotal 1750. An
                            ' invoice of 100 USD at 17.0 gives ImporteAplicadoFAC 1700. The
                            ' difference term is 1700 × 0.5 = 850, so MontoPagoProvOLD = 1750 −
                            ' 1700 − 850 = −800, posted to TipoCambioCliente.
                            Dim MontoPagoProvOLD As Double = MontoPagoTotal - ImporteAplicadoFAC - (ImporteAplicadoFAC * (TipoDeCambioPagado - TipoCambioPago))
                            ListaPoliza.Add(AddPoliza(CStr(ConfigCxC.dtEnc.Rows(0)("TipoCambioCliente")), SerieFac, MontoPagoProvOLD,
                                                     SerieFactura,
                                                     FacturaNum,
                                                     FechaPoliza, FolioPoliza, IdCapturaContable, EsCancelacion))

                            ' With the same numbers, ImporteDifer = 1700 × (17.5 − 17.0) = 850.
                            ' CteOpcionDifer is passed in the second position.
                            Dim ImporteDifer As Double = (ImporteAplicadoFAC * (TipoDeCambioPagado - TipoCambioPago))
                            ListaPoliza.Add(AddPoliza(CStr(ConfigCxC.dtEnc.Rows(0)("CteCtaOperDifer")), CStr(ConfigCxC.dtEnc.Rows(0)("CteOpcionDifer")), SerieFac, ImporteDifer, SerieFactura, FacturaNum, CveMonedaTipoDeCambio, CDec(TipoDeCambioPagado), visita("CveCtaCliente").ToString.Trim, FechaPoliza, FolioPoliza, IdCapturaContable, EsCancelacion))
                        End If
                    End If
                Else
                    ' This branch tests the invoice's currency, whereas the "SI" branch above
                    ' tests the payment's Moneda.
                    If Not String.IsNullOrEmpty(CveMonedaTipoDeCambio) AndAlso String.Compare(CveMonedaTipoDeCambio, "MXN", True) <> 0 Then
                        ' Rate gaps of 0.05 or less post nothing. For example, 17.50 against 17.46
                        ' is skipped, while 17.5 against 17.0 proceeds.
                        If Math.Abs(TipoDeCambioPagado - TipoCambioPago) > 0.05 Then
                            ' Re-prices the original foreign balance at the payment rate and
                            ' subtracts what was already credited. For example, 100 × 17.5 − 1700
                            ' = 50.
                            Dim ImporteDifer As Decimal = (CDec(MontoPagado * TipoDeCambioPagado) - ImporteAplicadoFAC)
                            ListaPoliza.Add(AddPoliza(CStr(ConfigCxC.dtEnc.Rows(0)("CteCtaOperDifer")), CStr(ConfigCxC.dtEnc.Rows(0)("CteOpcionDifer")), SerieFac, ImporteDifer, SerieFactura, FacturaNum, CveMonedaTipoDeCambio, CDec(TipoDeCambioPagado), visita("CveCtaCliente").ToString.Trim, FechaPoliza, FolioPoliza, IdCapturaContable, EsCancelacion))
                        End If
                    End If
                End If
            Next
            Dim CtaBancoComisiones As String = String.Empty
            If ConfigCxC.dtEnc.Rows(0)("CteCtaGastosBco") IsNot Nothing AndAlso ConfigCxC.dtEnc.Rows(0)("CteCtaGastosBco") IsNot DBNull.Value Then
                CtaBancoComisiones = ConfigCxC.dtEnc.Rows(0)("CteCtaGastosBco")
            End If

            If Not String.IsNullOrWhiteSpace(CtaBancoComisiones) Then
                If String.Compare(CtaBancoComisiones, "SI", True) = 0 Then

                    ' visita here is the configuration header row, not an invoice row. ClienteCTA
                    ' and CteCtaBancoDeposito are read from the CXCPAG configuration.
                    Dim visita = ConfigCxC.dtEnc.Rows(0)

                    If Not IsDBNull(visita("ClienteCTA")) Then

                        'SECUENCIA DEL CARGO
                        ListaPoliza.Add(AddPoliza(CStr(visita("ClienteCTA")), MontoPagoTotal, SerieFactura, FolioFactura, FechaPoliza, FolioPoliza, IdCapturaContable, EsCancelacion, ServicioYDepartoc, secuencia))

                        secuencia = secuencia + 1

                        Dim FacturasBAL2 As New CLS_ComprobanteBAL()

                        For Each FacturaSeleccionada As DataRow In eFacturasPagar_DataSet.HeaderTable.Rows
                            ' A row lacking either NumDoctoCtaCobrar or NumPagoCaja raises the
                            ' exception in the Else branch. Since Save runs only at the end, the
                            ' whole entry is then discarded.
                            If Not IsDBNull(FacturaSeleccionada("NumDoctoCtaCobrar")) AndAlso Not IsDBNull(FacturaSeleccionada("NumPagoCaja")) Then
                                Dim FacturaNum As String = FacturaSeleccionada("FacturaFolio")
                                Dim ServieFac As String = FacturaSeleccionada("NumDoctoCaja")

                                Dim ImpPagado As Double = IIf(IsDBNull(FacturaSeleccionada("SaldoFacturaME")), 0.0, FacturaSeleccionada("SaldoFacturaME"))
                                Dim CveMonedaTipoDeCambio As String = FacturaSeleccionada("TipoMoneda").ToString.Trim
                                Dim TipoCambioPago As Decimal = FacturaSeleccionada("ParidadPago")
                                Dim IdDocCtaCobrar As Integer = FacturaSeleccionada("NumDoctoCtaCobrar")
                                Dim NumPagoCaja As Integer = FacturaSeleccionada("NumPagoCaja")

                                Dim ImporteAplicadoFAC As Decimal = ImpPagado

                                If Not String.IsNullOrEmpty(CveMonedaTipoDeCambio) AndAlso String.Compare(CveMonedaTipoDeCambio, "MXN", True) <> 0 Then
                                    ImporteAplicadoFAC = (ImporteAplicadoFAC * TipoCambioPago)
                                End If

                                ' Each selected row walks the detail rows of FacturaVista, the
                                ' invoice loaded last in the first loop, and posts
                                ' ImporteAplicadoFAC once per detail row. For example, three
                                ' detail rows give three lines of the same amount, each with its
                                ' own secuencia.
                                If FacturaVista.dtDet IsNot Nothing AndAlso FacturaVista.dtDet.Rows.Count > 0 Then
                                    For Each visitaDeta As DataRow In FacturaVista.dtDet.Rows

                                        If eFacturasPagar_DataSet.HeaderTable.Columns.Contains("ClienteCTA") Then
                                            Dim DeptoContable As String = visitaDeta("CveContable").ToString.Trim
                                            ' DepartoFAC keeps whatever the first loop left and is
                                            ' looked up again only if still empty. The service
                                            ' instead comes from each detail row's CveContable.
                                            If DepartoFAC.ToString.Trim = String.Empty Then
                                                DepartoFAC = FacturasBAL.ObtenDeptoVacio(FacturaNum)
                                            End If
                                            ServicioFAC = DeptoContable

                                            If ServicioFAC.ToString.Trim = String.Empty Or ServicioFAC.ToString.Trim = "OBSOLETO" Then
                                                ServicioFAC = FacturasBAL.ObtenServicioVacio(FacturaNum)
                                            End If
                                        End If

                                        ListaPoliza.Add(AddPoliza(FacturaSeleccionada("CveCtaCliente").ToString.Trim,
                                              visitaDeta("CveContable").ToString.Trim,
                                              ServieFac,
                                              ImporteAplicadoFAC,
                                              SerieFactura,
                                              FacturaNum,
                                              CveMonedaTipoDeCambio,
                                              TipoDeCambioPagado,
                                              FechaPoliza,
                                              FolioPoliza,
                                              IdCapturaContable, EsCancelacion,
                                              IdDocCtaCobrar, ServicioFAC, DepartoFAC, secuencia))

                                        secuencia = secuencia + 1
                                    Next
                                End If
                            Else
                                Throw New Exception("La factura no tiene conceptos, consulte con el administrador.")
                            End If

                        Next

                        'ABONO A LA CUENTA DEL BANCO

                        ListaPoliza.Add(AddPoliza(CStr(visita("ClienteCTA")), MontoPagoTotal, SerieFactura, FechaPoliza, IdCapturaContable, FolioPoliza, EsCancelacion, ServicioYDepartoc, String.Empty, secuencia))

                        secuencia = secuencia + 1

                        ' Second overload with an empty first argument, so UUIDxml is empty. The
                        ' CteCtaBancoDeposito account receives MontoPagoTotal as a Credito, with
                        ' the payment rate as Paridad and no currency.
                        ListaPoliza.Add(AddPoliza(String.Empty, visita("CteCtaBancoDeposito"), SerieFactura, MontoPagoTotal, SerieFactura, FolioFactura, String.Empty, TipoDeCambioPagado, FechaPoliza, FolioPoliza, IdCapturaContable, EsCancelacion, ServicioYDepartoc, String.Empty, secuencia))

                    Else
                        Throw New Exception("No se ha configurado ninguna cuenta del cliente en la configuración de Cobranza.")
                    End If
                End If
            End If

            'Guarda las Pólizas y Genera los Documentos Correspondiente
            Dim DocBAL As New CLS_PolizaBAL("CXCPAG")
            ' This is the only point where lines are persisted. Any exception raised earlier
            ' leaves ListaPoliza unsaved.
            DocBAL.Save(ListaPoliza, Nothing)

            ' On success the caller receives the folio, not a status code.
            Return FolioPoliza

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Looks up the capture configuration named "PAGO" in the CXCPAG book and returns its Id, or 0
    ''' when the lookup returns Nothing.
    ''' </summary>
    Protected Function ObtenIdCapturaDePoliza() As Integer
        Try
            Dim _CapturaPolizaInfo As New CLS_PolicyConfigInfo()

            Dim PolizaBAL As New CLS_PolizaBAL("CXCPAG")
            _CapturaPolizaInfo = PolizaBAL.GetCapturaPolizaCxC_CxP("PAGO")

            If _CapturaPolizaInfo IsNot Nothing Then
                Return _CapturaPolizaInfo.Id
            End If

            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a single-account line where a positive Monto is a Cargo and a negative one a Credito
    ''' for its absolute value. For example, 500 gives Cargo 500, and −500 gives Credito 500. When
    ''' cancelling, Monto always goes to Credito as given, even if negative. Referencia is stored as
    ''' NumPoliza, and NumReferencia is fixed at 0.
    ''' </summary>
    Private Function AddPoliza(ByVal CveCtaContable As String, ByVal Monto As Double, ByVal Referencia As String, ByVal Fecha As Date, ByVal IdCapturaContable As Integer, ByVal FolioPoliza As Long, ByVal EsCancelacion As Boolean, ByVal CopaConceptoServicio As String, ByVal CopaDeptoContable As String, ByVal numMovimiento As Integer) As CLS_PolizaInfo
        Try
            Dim _eBookPagoInfo As New CLS_PolizaInfo
            With _eBookPagoInfo
                ' "PAGO" marks a normal payment line and "XCANC" a cancellation line. Both search
                ' keys always carry the same value.
                .CveBusqueda1 = "PAGO"
                .CveBusqueda2 = "PAGO"
                If EsCancelacion Then
                    .CveBusqueda1 = "XCANC"
                    .CveBusqueda2 = "XCANC"
                End If
                .Estatus = "ACTIVO"
                .CveCtaContable = CveCtaContable
                .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CopaDeptoContable), CopaDeptoContable, "0001")

                .EstatusDet = CInt(0)

                ' The account description is read from the chart of accounts for every line. This
                ' overload has no null guard, so an unknown key fails on Cuenta.Descripcion.
                Dim Cuenta As CLS_CuentaContableInfo = (New CLS_CuentaContableBAL()).GetCuentaInfo(CveCtaContable)
                .DescripCuenta = Cuenta.Descripcion

                .ReferenciaMovto = "CXC - Anticipos Pagados"
                If EsCancelacion Then .ReferenciaMovto = "CXC Cancelación - Anticipos Pagados"

                .FechaPoliza = Fecha
                ' A cancellation is dated today, while MesProceso and AnioProceso below still come
                ' from Fecha. The line can therefore carry a date outside its stored period.
                If EsCancelacion Then .FechaPoliza = Now.Date
                .FechaMovto = Now

                ' CInt raises an overflow exception if the folio exceeds the Int32 range.
                .FolioPoliza = CInt(FolioPoliza)
                .NumPoliza = Referencia
                .IdCapturaContable = IdCapturaContable

                ' Any numMovimiento of 0 or below is stored as 1.
                .NumMovimiento = If(numMovimiento > 0, numMovimiento, 1)

                .CopaConceptoServicio = CopaConceptoServicio
                If EsCancelacion Then
                    .Cargo = 0.0
                    .Credito = Monto
                Else
                    If Monto < 0 Then
                        .Cargo = 0.0
                        .Credito = (Monto * -1)
                    Else
                        .Cargo = Monto
                        .Credito = 0.0
                    End If
                End If

                .NumReferencia = 0
                .ReferPoliza = String.Empty

                .MesProceso = Month(Fecha)
                .AnioProceso = Year(Fecha)
            End With

            Return _eBookPagoInfo
        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' Mirror of the overload above with the opposite sign convention: a positive Monto is a
    ''' Credito, a negative one a Cargo for its absolute value, and a cancellation puts Monto in
    ''' Cargo as given. CveCuentaCUENTA is the account actually posted. CveCtaContable is only
    ''' copied to UUIDxml. Unlike the first overload, this one also fills Moneda, Paridad and the
    ''' serie/folio references.
    ''' </summary>
    Private Function AddPoliza(ByVal CveCtaContable As String, ByVal CveCuentaCUENTA As String, ByVal Folio As String,
                               ByVal Monto As Double,
                               ByVal NumPoliza As String,
                               ByVal Serie As String, ByVal Moneda As String, ByVal Paridad As Double, ByVal Fecha As Date, ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, ByVal EsCancelacion As Boolean, ByVal CopaConceptoServicio As String, ByVal CopaDeptoContable As String, ByVal numMovimiento As Integer) As CLS_PolizaInfo
        Try
            Dim _eBookPagoInfo As New CLS_PolizaInfo
            With _eBookPagoInfo
                .CveBusqueda1 = "PAGO"
                .CveBusqueda2 = "PAGO"
                If EsCancelacion Then
                    .CveBusqueda1 = "XCANC"
                    .CveBusqueda2 = "XCANC"
                End If
                .Estatus = "ACTIVO"
                .CveCtaContable = CveCuentaCUENTA
                .CveDepartamento = If(Not String.IsNullOrWhiteSpace(CopaDeptoContable), CopaDeptoContable, "0001")

                .EstatusDet = CInt(0)

                Dim Cuenta As CLS_CuentaContableInfo = (New CLS_CuentaContableBAL()).GetCuentaInfo(CveCuentaCUENTA)
                .DescripCuenta = Cuenta.Descripcion

                ' The text joins Serie then Folio. In the customer-line call, FacturaNum arrives
                ' as Serie and the row's NumDoctoCaja as Folio, so the folio precedes
                ' NumDoctoCaja. For example, "123" and "A" give "Ref. Fac: 123A".
                .ReferenciaMovto = "CXC - Ref. Fac: " & Serie & Folio & " Ctae.Cte: " & CveCuentaCUENTA
                If EsCancelacion Then .ReferenciaMovto = "CXC Cancelación - Ref. Fac: " & Serie & Folio & " Ctae.Cte: " & CveCuentaCUENTA

                .FechaPoliza = Fecha
                If EsCancelacion Then .FechaPoliza = Now.Date
                .FechaMovto = Now

                .FolioPoliza = CInt(FolioPoliza)
                .NumPoliza = NumPoliza
                .IdCapturaContable = IdCapturaContable

                .NumMovimiento = If(numMovimiento > 0, numMovimiento, 1)

                .CopaConceptoServicio = CopaConceptoServicio

                If EsCancelacion Then
                    .Cargo = Monto
                    .Credito = 0.0
                Else
                    If Monto < 0 Then
                        .Cargo = Monto * -1
                        .Credito = 0.0
                    Else
                        .Cargo = 0.0
                        .Credito = Monto
                    End If
                End If

                .Moneda = Moneda
                ' The rate is stored as text. CStr uses the current culture, so the decimal
                ' separator follows the machine settings.
                .Paridad = CStr(Paridad)
                ' Folio is assigned as text to NumReferencia here, while the first overload sets
                ' it to 0.
                .NumReferencia = Folio
                .SerieReferencia = Serie
                .TipoMovimiento = "ACTIVO"
                .ReferPoliza = String.Empty

                .MesProceso = Month(Fecha)
                .AnioProceso = Year(Fecha)

                ' ToString on an empty CveCtaContable yields an empty UUIDxml, as in the final
                ' CteCtaBancoDeposito line. A Nothing value would fail here.
                .UUIDxml = CveCtaContable.ToString
            End With

            Return _eBookPagoInfo
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

End Class

End Namespace
