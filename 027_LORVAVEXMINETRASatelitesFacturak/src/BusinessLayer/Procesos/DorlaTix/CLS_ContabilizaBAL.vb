' Turns one invoice document into a list of CLS_PolizaInfo lines and saves them as a single
' accounting entry through CLS_PolizaBAL. ContabilizaFactura drives the work: it loads shared
' base-class state (general receivables configuration, process month and year, IdCapturaContable),
' then runs a chain of validators that each return an error text or an empty string, stopping at
' the first non-empty one. It then looks up the client by RFC and trade name through
' ObtenClientexRFC and takes either the currency "01" path or the foreign-currency path. It adds
' one line per charge, tax, concept and retention and writes the returned folio back to the
' invoice header. Data-rule problems come back as strings starting with "ERROR", while lookup
' failures are thrown as exceptions.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Funciones
Namespace BusinessLayer.Procesos.DorlaTix
''' <summary>
''' Overrides ContabilizaFactura of its base class and adds client and dollar-account checks; the
''' Inserta_Proveedor and InsertaCargoIVARetenido builders here copy the IdCapturaContable that
''' ContabilizaFactura sets before any line is built.
''' </summary>
Public Class CLS_ContabilizaBAL
    Inherits Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const ColNameXMLPolizaCapturaDocCancelado As String = "ColNameXMLPolizaCapturaDocCancelado"
    ''' <summary>
    ''' Header column that receives the folio of the saved entry when StatusFactura is "Facturado".
    ''' </summary>
    Private Const ColNameXMLPolizaCapturaDocFacturado As String = "ColNameXMLPolizaCapturaDocFacturado"
    ''' <summary>
    ''' StatusFactura must equal this exact text for the line builders to swap debit into credit and
    ''' for the retention lines to be dated with Cancelado_fechaemision.
    ''' </summary>
    Private Const CveProcesoCB_Contabilizada_Cancelacion As String = "CveProcesoCB_Contabilizada_Cancelacion"
    ''' <summary>
    ''' Passed as CveProcesoCB for the discount line; in the builders it selects the NC reference
    ''' text and the raw descuento amount.
    ''' </summary>
    Private Const CveProcesoCB_Contabilizada_NC As String = "CveProcesoCB_Contabilizada_NC"
    ''' <summary>
    ''' Copied unchanged into CveDepartamento of every line built in this class.
    ''' </summary>
    Private Const Departamento_Pendiente As String = "Departamento_Pendiente"
    ''' <summary>
    ''' Copied unchanged into Estatus of every line built in this class.
    ''' </summary>
    Private Const StatusPoliza_Pendiente As String = "StatusPoliza_Pendiente"


    ''' <summary>
    ''' Returns the client built from the first row that matches the RFC and the trade name. Every
    ''' failure, including no match, is printed to the console and rethrown as a new plain Exception
    ''' that carries only the original message, so the original exception type and stack are not
    ''' kept.
    ''' </summary>
    Public Function GetClient(ByVal RFC As String, ByVal nombreComercial As String) As CLS_ClientInfo
        Try

            Dim lRows() As DataRow = ObtenClientexRFC(RFC, nombreComercial)
            If lRows IsNot Nothing Then
                If lRows.Count > 0 Then

                    ' Only the first matching row is used, even when several clients share the RFC
                    ' and match the trade-name pattern.
                    Dim client = (New CLS_ClientDAL).GetClient(lRows(0))
                    Return client
                Else
                    Throw New Exception("No se encontraron datos de cliente")
                End If
            Else
                Throw New Exception("No se encontraron datos de cliente")
            End If

        Catch ex As Exception
            Dim lstrMensaje As String = String.Format("{0}", ex.Message)
            Console.WriteLine(lstrMensaje)
            Throw New Exception(lstrMensaje)
        End Try
    End Function


    ''' <summary>
    ''' Queries the Clients book with a WHERE clause built by text formatting; single quotes in both
    ''' arguments are doubled, so a value such as ab'c becomes 'ab''c' and stays inside its literal.
    ''' The trade name is compared with LIKE, so any % or _ in it acts as a wildcard. Throws when
    ''' the book gives no header table or no rows, so a caller that gets a result always has at
    ''' least one row; all matching rows are returned.
    ''' </summary>
    Private Function ObtenClientexRFC(ByVal RFC As String, ByVal nombreComercial As String) As DataRow()
        Try
            Dim book As CLS_BookDataset = New CLS_BookDataset(BookDatasetKeys.Clients, String.Format("WHERE RFC='{0}' and nombreComercial like '{1}'", Replace(RFC, "'", "''"), Replace(nombreComercial, "'", "''")))
            If book.HeaderTable IsNot Nothing Then
                If book.HeaderTable.Rows.Count > 0 Then
                    Return book.HeaderTable.Select()
                Else
                    Throw New Exception("No se encontraron datos de cliente")
                End If
            Else
                Throw New Exception("No se encontraron datos de cliente")
            End If
        Catch ex As Exception
            ' Throw ex rethrows the same exception object, which in VB resets its stack trace to
            ' this line.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the trimmed cveCtaContableDolar of the first matching client, or an empty string if
    ''' no row array comes back; a failed lookup propagates as the exception from ObtenClientexRFC.
    ''' </summary>
    Public Function ObtenClienteCveCtaContableMonedaExtranjera(ByVal rfcFactura As String, ByVal nombreComercial As String) As String
        Try
            Dim cvecontable As Object = String.Empty
            Dim rowCliente() As DataRow = ObtenClientexRFC(rfcFactura, nombreComercial)
            If rowCliente IsNot Nothing Then
                rowCliente(0)("cvecontable").ToString.Trim()
                cvecontable = rowCliente(0)("cveCtaContableDolar").ToString.Trim()
                rowCliente(0)("cveCtaContableDolarCxP").ToString.Trim()
            End If
            Return cvecontable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Valida si el cliente en la factura tiene configuradas las dos cuentas contables moneda extranjera.
    ''' Cliente - cuentas cxc extranjero y cuenta cxp Extranjero
    ''' </summary>
    ''' <param name="rfcFactura"></param>
    ''' <param name="nombreComercial"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ValidaCuentasConfiguradasDolares(ByVal rfcFactura As String, ByVal nombreComercial As String) As String
        Try
            ' The receivable dollar account (cveCtaContableDolar) is tested before the payable one
            ' (cveCtaContableDolarCxP), so a client missing both gets only the client message. An
            ' empty return means both are filled in; whether they exist in the chart is checked
            ' separately by ValidaCuentasDolaresCliente.
            Dim rowCliente() As DataRow = ObtenClientexRFC(rfcFactura, nombreComercial)
            Dim CtaCxC As Object = String.Empty
            Dim CtaCxP As Object = String.Empty
            If rowCliente IsNot Nothing Then
                rowCliente(0)("cvecontable").ToString.Trim()
                CtaCxC = rowCliente(0)("cveCtaContableDolar").ToString.Trim()
                CtaCxP = rowCliente(0)("cveCtaContableDolarCxP").ToString.Trim()
            End If
            'Verificamos que no esten vacias, en caso de ser asi regresamos el error
            If CtaCxC = String.Empty Then
                Return "ERROR, El cliente no cuenta con una cuenta contable asignada en moneda extranjera (venta en dolares)"
            ElseIf CtaCxP = String.Empty Then
                Return "ERROR, El proveedor no cuenta con una cuenta contable asignada en moneda extranjera (Compras en dolares)"
            End If
            Return String.Empty
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Builds and saves the entry for the invoice in FacturaBookDocument and returns either the
    ''' first validation message or "Se agrego poliza con Folio n". StatusFactura "Facturado" posts
    ''' the invoice, and the cancellation status posts it with debits and credits swapped inside the
    ''' line builders. Any other value skips both duplicate checks and adds no dated retention
    ''' lines. The header table must hold at least one row, since row 0 is read without a check.
    ''' </summary>
    Public Overrides Function ContabilizaFactura(StatusFactura As String, FacturaBookDocument As CLS_Book_Document) As String
        Try
            Dim rowFactura As DataRow = FacturaBookDocument.dtEnc.Rows(0)
            ' Configuration is loaded once and reused while it holds an Id above zero; it supplies
            ' the IVA, discount and retention accounts used further down.
            If ConfigGralCxCInfo Is Nothing OrElse ConfigGralCxCInfo.Id <= 0 Then
                CargaConfiguracionGeneralCxC()
            End If
            CargaMesAñoProceso()
            ' IdCapturaContable is shared state that every line builder copies, so it must be set
            ' before the first Inserta_* call.
            IdCapturaContable = ObtenIdCapturaDePoliza()
            Dim Lstr_MensajeValida As String
            'Verificamos que no exista la factura ya antes de crearla
            If StatusFactura = "Facturado" Then
                ' Only the status being posted is checked for an existing entry, so an invoice
                ' already posted as "Facturado" can still be posted as a cancellation.
                Lstr_MensajeValida = ValidaExiste_FacturaEnPolizas(FacturaBookDocument)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
            End If
            If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                Lstr_MensajeValida = ValidaExiste_CancelacionDeFacturaEnPolizas(FacturaBookDocument)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
            End If
            'Validamos si tiene descuentos de conceptos,no se puede contabilizar en caso  de ser asi 
            'puesto que desconocemos la cuenta contable con la que debe contabilizarse
            Lstr_MensajeValida = Valida_Descuentos(rowFactura)
            If Lstr_MensajeValida <> String.Empty Then
                Return Lstr_MensajeValida
            End If
            ' Validators run in a fixed order and the first non-empty message is returned, so an
            ' invoice with several problems reports only the first one. The ISR, tip,
            ' adjustment-account and right-tax checks run only after the ISH check passes.
            Lstr_MensajeValida = Valida_ISH(rowFactura)
            If Lstr_MensajeValida <> String.Empty Then
                Return Lstr_MensajeValida
            Else
                Lstr_MensajeValida = Valida_ISR(FacturaBookDocument)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
                Lstr_MensajeValida = Valida_PropinaFront(rowFactura)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
                Lstr_MensajeValida = Valida_CuentaAjuste()
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
                Lstr_MensajeValida = Valida_ImpDerecho(rowFactura)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida

                End If
            End If

            ' A null Moneda becomes an empty string, which is not "01", so that invoice takes the
            ' foreign-currency path and needs both dollar accounts.
            Dim TipoFactura As String = IIf(IsDBNull(rowFactura("Moneda")), String.Empty, rowFactura("Moneda")).ToString.ToUpper
            If TipoFactura = "01" Then
                'solo iniciara si no tiene ninguno de estos descuentos
                Lstr_MensajeValida = Valida_CuentaCliente(rowFactura)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
            End If
            'Nos aseguramos que o existan las planillas si ya estan configuradas
            Dim lBookPlan As CLS_Book_Document
            ' The plan-of-accounts book supplies, in its first header row, the account key that
            ' must exist before anything is posted.
            lBookPlan = New CLS_Book_Document(New CLS_Book().GetBook("PLANCUENTAS"))
            lBookPlan.SetNumDocto(0) 'Evita que se cargue con sql el dataset

            ' The identifica value must name an account with an Id above zero at level 8.
            ' ValidaPlanillaDetalleCuenta returns an empty string when it does, and the same
            ' variable then carries on as the message holder.
            Lstr_MensajeValida = lBookPlan.dtEnc.Rows(0)("identifica").ToString.Trim
            Lstr_MensajeValida = ValidaPlanillaDetalleCuenta(Lstr_MensajeValida)
            If Lstr_MensajeValida <> String.Empty Then
                Return Lstr_MensajeValida
            End If

            'Obtengo la cuenta del cliente
            Dim strCliProv As String = rowFactura("rfcEmisor")
            ' The client is found by the invoice's rfcEmisor together with nombreclienteproveedor.
            ' ObtenClientexRFC throws when nothing matches, so a missing client ends this method
            ' with an exception rather than a returned message.
            Dim strnombrecomercial As String = rowFactura("nombreclienteproveedor") 'Cambio para validar ClienteProveedor
            Dim rowCliente() As DataRow
            Dim cvecontable As String
            Dim CtaCxC As Object
            Dim CtaCxP As Object
            rowCliente = ObtenClientexRFC(strCliProv, strnombrecomercial)
            cvecontable = String.Empty
            CtaCxC = String.Empty
            CtaCxP = String.Empty
            ' cvecontable feeds the single charge line of a "01" invoice. CtaCxC feeds the client
            ' line from Inserta_Proveedor and CtaCxP the line from InsertaCargoIVARetenido on the
            ' foreign-currency path.
            If rowCliente IsNot Nothing Then
                cvecontable = rowCliente(0)("cvecontable").ToString.Trim()
                CtaCxC = rowCliente(0)("cveCtaContableDolar").ToString.Trim()
                CtaCxP = rowCliente(0)("cveCtaContableDolarCxP").ToString.Trim()
            End If

            ' For any currency other than "01", both dollar accounts must be filled in, and each
            ' must exist at level 8, before any line is built.
            If TipoFactura <> "01" Then
                If CtaCxC = String.Empty Then
                    Return "ERROR, El cliente no cuenta con una cuenta contable asignada en moneda extranjera (venta en dolares)"
                ElseIf CtaCxP = String.Empty Then
                    Return "ERROR, El proveedor no cuenta con una cuenta contable asignada en moneda extranjera (Compras en dolares)"
                End If
                ' Both dollar accounts go through the same level-8 chart check, receivable first,
                ' and the first failure is returned.
                Lstr_MensajeValida = ValidaCuentasDolaresCliente(CtaCxC)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
                Lstr_MensajeValida = ValidaCuentasDolaresCliente(CtaCxP)
                If Lstr_MensajeValida <> String.Empty Then
                    Return Lstr_MensajeValida
                End If
            End If
            'Obtenemos la cuenta multiple para el detalle pasando nuestro dt de detalles
            lstr_MensajeValida = valida_ConceptosFactura(rowFactura("bookdocumentdet"))
            If lstr_MensajeValida <> String.Empty Then
                Return lstr_MensajeValida
            End If
            ' Lines are collected in posting order; nothing in this method is persisted before the
            ' Save call near the end.
            Dim ListPoliza As New List(Of CLS_PolizaInfo)
            Dim Mes As Integer = Month(rowFactura("fechaemision"))
            Dim Any As Integer = Year(rowFactura("fechaemision"))

            'Empezamos con la poliza
            Dim NumPoliza As Integer = rowFactura("folio")
            ' A "01" invoice gets one charge line on the client's cvecontable with the "Facturado"
            ' process key.
            If TipoFactura = "01" Then
                ListPoliza.Add(InsertaCargo("Facturado", StatusFactura, rowFactura,
                        cvecontable, NumPoliza, String.Empty, String.Empty, Date.MinValue))
            End If

            ' A foreign-currency invoice gets two lines instead, and their amounts split the same
            ' base between them. Example: base 1000 and Tipocambio 20 give 50 on CtaCxC and 950 on
            ' CtaCxP.
            If TipoFactura <> "01" Then
                ListPoliza.Add(Inserta_Proveedor("Facturado", StatusFactura, rowFactura,
                                  CtaCxC, NumPoliza))
                ListPoliza.Add(InsertaCargoIVARetenido("Facturado", StatusFactura, rowFactura,
                                  CtaCxP, NumPoliza))
            End If
            '21/08/2017 No se maneja vuelta para el cliente

            ListPoliza.Add(Inserta_IVA(StatusFactura, rowFactura,
                    IIf(rowFactura("trasladoiva") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11),
                    NumPoliza))
            'Conceptos
            Dim rowsDetalles() As DataRow = FacturaBookDocument.dtDet.Select
            ' After the IVA line (a trasladoiva of exactly 16 picks CveCtaIva16, and any other
            ' value picks CveCtaIva11), each detail row of the document becomes one concept line.
            If rowsDetalles IsNot Nothing AndAlso rowsDetalles.Length > 0 Then
                Dim IdMovto As Integer = 3 ' Los movimientos de detalle inician en 3
                For Each rowDet In rowsDetalles
                    Dim LleanTEXTO As Boolean = False
                    ' lleanTEXTO is converted from its trimmed text to Boolean, and a null counts
                    ' as False. Rows where it is true get no line and use no movement number, so
                    ' three posted rows take movements 3, 4 and 5 whatever text rows sit between
                    ' them.
                    If Not IsDBNull(rowDet("lleanTEXTO")) Then LleanTEXTO = (rowDet("lleanTEXTO").ToString().Trim())
                    If Not LleanTEXTO Then
                        ListPoliza.Add(Inserta_Concepto(StatusFactura, rowFactura, rowDet, IdMovto, NumPoliza,
                                    String.Empty))
                        IdMovto = IdMovto + 1
                    End If
                Next
            End If
            ' A non-null, nonzero descuento adds a line through InsertaCargo with the NC process
            ' key and the configured discount account; the current StatusFactura is still passed,
            ' so a cancellation swaps that line as well.
            If IIf(IsDBNull(rowFactura("descuento")), 0, rowFactura("descuento")) <> 0 Then
                ListPoliza.Add(InsertaCargo(CveProcesoCB_Contabilizada_NC, StatusFactura, rowFactura,
                        ConfigGralCxCInfo.CveCtaDescuento, NumPoliza, String.Empty, String.Empty, Date.MinValue))
            End If

            ' The ISH retention line is added only when its column is non-null and nonzero. It is
            ' dated fechaemision for "Facturado" and Cancelado_fechaemision for a cancellation,
            ' and any other status adds nothing even when an amount is set.
            If IIf(IsDBNull(rowFactura("CveCtaISHRet")), 0, rowFactura("CveCtaISHRet")) <> 0 Then
                If StatusFactura = "Facturado" Then
                    ListPoliza.Add(Inserta_ISH(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISH,
                                           rowFactura("fechaemision"), NumPoliza))
                End If
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    ListPoliza.Add(Inserta_ISH(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISH,
                                           rowFactura("Cancelado_fechaemision"), NumPoliza))
                End If
            End If

            ' Same rule as the ISH block, for the right-tax retention with its own configured
            ' account.
            If IIf(IsDBNull(rowFactura("CveCtaImpDerechoRet")), 0, rowFactura("CveCtaImpDerechoRet")) <> 0 Then
                If StatusFactura = "Facturado" Then
                    ListPoliza.Add(Inserta_ImpDerecho(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaImpDerecho,
                                           rowFactura("fechaemision"), NumPoliza))
                End If
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    ListPoliza.Add(Inserta_ImpDerecho(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaImpDerecho,
                                           rowFactura("Cancelado_fechaemision"), NumPoliza))
                End If
            End If

            ' Same rule as the ISH block, for the ISR retention with its own configured account.
            If IIf(IsDBNull(rowFactura("CveCtaISRRet")), 0, rowFactura("CveCtaISRRet")) <> 0 Then
                If StatusFactura = "Facturado" Then
                    ListPoliza.Add(Inserta_ISR(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISR,
                                           rowFactura("fechaemision"), NumPoliza))
                End If
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    ListPoliza.Add(Inserta_ISR(StatusFactura, rowFactura, ConfigGralCxCInfo.CveCtaISR,
                                           rowFactura("Cancelado_fechaemision"), NumPoliza))
                End If
            End If


            ' Same rule for the tip retention. The same column also raises the base amount inside
            ' both foreign-currency builders, where it replaces the dollar total with IVA_retenido
            ' plus the tip.
            If IIf(IsDBNull(rowFactura("CveCtaPropinaFrontRet")), 0, rowFactura("CveCtaPropinaFrontRet")) <> 0 Then
                If StatusFactura = "Facturado" Then
                    ListPoliza.Add(Inserta_PropinaFront(StatusFactura, rowFactura,
                                                        ConfigGralCxCInfo.CveCtaPropinaFront, rowFactura("fechaemision"), NumPoliza))
                End If
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    ListPoliza.Add(Inserta_PropinaFront(StatusFactura, rowFactura,
                                                        ConfigGralCxCInfo.CveCtaPropinaFront, rowFactura("Cancelado_fechaemision"), NumPoliza))
                End If
            End If

            'Guardamos la poliza
            Dim BL_poliza As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL With {
                    .ConnectionString = ConnectionString
                }
            ' The whole list is passed to Save, which returns the folio of the stored entry.
            Dim folio As Integer = BL_poliza.Save(ListPoliza, Nothing)
            ' rowFactura is dtEnc.Rows(0), so the assignment after the If writes the same cell
            ' again. The document itself is saved only inside the row-count check.
            If StatusFactura = "Facturado" Then
                If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                    FacturaBookDocument.dtEnc.Rows(0)(ColNameXMLPolizaCapturaDocFacturado) = folio
                    FacturaBookDocument.Save()
                End If
                rowFactura(ColNameXMLPolizaCapturaDocFacturado) = folio
            End If
            ' Same write-back for a cancellation, into the cancellation folio column.
            If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                    FacturaBookDocument.dtEnc.Rows(0)(ColNameXMLPolizaCapturaDocCancelado) = folio
                    FacturaBookDocument.Save()
                End If
                rowFactura(ColNameXMLPolizaCapturaDocCancelado) = folio
            End If

            ' Reaching this line means every validation passed and the entry was saved under this
            ' folio.
            Lstr_MensajeValida = "Se agrego poliza con Folio " & folio
            Return Lstr_MensajeValida


        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Validamos que la cuenta por detalle exista
    ''' </summary>
    ''' <param name="Lstr_Identifica"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaPlanillaDetalleCuenta(Lstr_Identifica As String) As Object
        ' Returns an empty string when the key maps to an account with Id above zero and Nivel 8.
        ' A null result and an Id of zero or less both give the "NO existe" message, and any other
        ' level gives the "8 digitos" message. The return is typed Object but every path returns a
        ' String.
        Try
            'Consultamos si existe la cuenta contable dada de alta
            'y que sea de 8 digitos
            Dim BL_Cuenta As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
            Dim Cta As CLS_CuentaContableInfo = BL_Cuenta.GetCuentaInfo(Lstr_Identifica)
            If Cta IsNot Nothing Then
                If Cta.Id > 0 Then
                    If Cta.Nivel <> 8 Then
                        Dim Lstr_Mensaje As String = "ERROR, La cuenta contable " & Lstr_Identifica & " contenida dentro de la planilla NO es de 8 digitos."
                        Return Lstr_Mensaje
                    End If
                Else
                    Dim Lstr_Mensaje As String = "ERROR, La cuenta contable " & Lstr_Identifica & " contenida dentro de la planilla NO existe."
                    Return Lstr_Mensaje
                End If
            Else
                Dim Lstr_Mensaje As String = "ERROR, La cuenta contable " & Lstr_Identifica & " contenida dentro de la planilla NO existe."
                Return Lstr_Mensaje
            End If
            Return String.Empty

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Applies the same three-way check to a dollar account key of the client: missing, Id of zero
    ''' or less, or a level other than 8. The message text names the planilla in every case.
    ''' </summary>
    Public Function ValidaCuentasDolaresCliente(CveCtaContable As String) As Object
        Try
            'Consultamos si existe la cuenta contable dada de alta
            'y que sea de 8 digitos
            Dim BL_Cuenta As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
            Dim Cta As CLS_CuentaContableInfo = BL_Cuenta.GetCuentaInfo(CveCtaContable)
            If Cta IsNot Nothing Then
                If Cta.Id > 0 Then
                    If Cta.Nivel <> 8 Then
                        Dim Lstr_Mensaje As String = "ERROR, La cuenta contable " & CveCtaContable & " contenida dentro de la planilla NO es de 8 digitos."
                        Return Lstr_Mensaje
                    End If
                Else
                    Dim Lstr_Mensaje As String = "ERROR, La cuenta contable " & CveCtaContable & " contenida dentro de la planilla NO existe."
                    Return Lstr_Mensaje
                End If
            Else
                Dim Lstr_Mensaje As String = "ERROR, La cuenta contable " & CveCtaContable & " contenida dentro de la planilla NO existe."
                Return Lstr_Mensaje
            End If
            Return String.Empty

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Funcion para insertar el movimiento del proveedor
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Inserta_Proveedor(CveProceso As String,
                             StatusFactura As String,
                             lRowFact As DataRow,
                             CveCtaProveedor As String,
                             ldouble_NumPoliza As Integer) As CLS_PolizaInfo
        ' Builds movement 1 of a foreign-currency entry on the client's receivable dollar account,
        ' with the amount converted by the exchange rate.
        Try
            Dim dbl As Double

            Dim p As New CLS_PolizaInfo
            With p
                .CveBusqueda1 = ""
                .CveBusqueda2 = ""
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    .CveBusqueda1 = ""
                    .CveBusqueda2 = ""
                End If
                .Estatus = StatusPoliza_Pendiente
                .CveCtaContable = CveCtaProveedor
                .CveDepartamento = Departamento_Pendiente
                .EstatusDet = 0
                Dim BL_cta As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                ' The account description is read from the chart; ContabilizaFactura checks this
                ' account at level 8 first, so a null here only arises when the builder is reached
                ' without that check.
                Dim ctainfo = BL_cta.GetCuentaInfo(CveCtaProveedor)
                .DescripCuenta = ctainfo.Descripcion
                ' For a cancellation the CANCELACION reference is assigned last and replaces the
                ' FACTURA or NC text. A process key other than "Facturado" or the NC key leaves
                ' ReferenciaMovto unset unless the status is a cancellation.
                If CveProceso = "Facturado" Then
                    .ReferenciaMovto = StringLimit("FACTURA" _
                        & lRowFact("serieFactura") _
        & lRowFact("folio") _
        & " CLIENTE " _
        & lRowFact("nombreclienteproveedor"), 150, Nothing)
                End If
                If CveProceso = CveProcesoCB_Contabilizada_NC Then
                    .ReferenciaMovto = StringLimit("NC" _
        & lRowFact("serieFactura") _
        & lRowFact("folio") _
        & lRowFact("nombreclienteproveedor"), 150, Nothing)
                End If
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    .ReferenciaMovto = StringLimit("CANCELACION" _
        & lRowFact("serieFactura") _
        & lRowFact("folio") _
        & lRowFact("nombreclienteproveedor"), 150, Nothing)
                End If
                ' The entry date moves to Cancelado_fechaemision on cancellation, while
                ' FechaDocumento, MesProceso and AnioProceso stay on fechaEmision.
                .FechaPoliza = lRowFact("fechaEmision")
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    .FechaPoliza = lRowFact("Cancelado_fechaemision")
                End If
                .FechaMovto = Now
                .FechaDocumento = lRowFact("fechaEmision")
                .FolioPoliza = ldouble_NumPoliza
                .NumPoliza = lRowFact("folio")
                .SerieReferencia = lRowFact("serieFactura")
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                dbl = 0
                ' The base amount is total_en_dolares when that column exists and is non-null and
                ' nonzero, else IVA_retenido. A nonzero CveCtaPropinaFrontRet then replaces it
                ' with IVA_retenido plus that value, for example 160 + 40 = 200, whatever the
                ' dollar total was.
                If lRowFact.Table.Columns.Contains("total_en_dolares") Then
                    dbl = IIf(IsDBNull(lRowFact("total_en_dolares")), 0, lRowFact("total_en_dolares"))
                    If dbl = 0 Then
                        dbl = lRowFact("IVA_retenido")
                    End If
                Else
                    dbl = lRowFact("IVA_retenido")
                End If
                Dim dblPropina As Double = IIf(IsDBNull(lRowFact("CveCtaPropinaFrontRet")), 0, lRowFact("CveCtaPropinaFrontRet"))
                If dblPropina <> 0 Then
                    dbl = lRowFact("IVA_retenido") + dblPropina
                End If
                Dim lMoneda As String = IIf(IsDBNull(lRowFact("Moneda")), String.Empty, lRowFact("Moneda"))
                ' A null Tipocambio counts as 1, which leaves the base unchanged; a Tipocambio of
                ' 0 makes the Double division give Infinity, or NaN when the base is also 0.
                Dim lDivision As Double = IIf(IsDBNull(lRowFact("Tipocambio")), 1, lRowFact("Tipocambio"))

                ' Example: base 1000 with Tipocambio 20 gives 50, which becomes the debit (or the
                ' credit on cancellation) and also MontoXML.
                dbl = dbl / lDivision

                .Moneda = lMoneda
                .Paridad = CStr(lDivision)

                ' Outside a cancellation the amount is a debit and Credito is 0; on cancellation
                ' Cargo is 0 and the amount is credited. For the NC key the raw descuento is used,
                ' without the exchange-rate division.
                If StatusFactura <> CveProcesoCB_Contabilizada_Cancelacion Then
                    If CveProceso = "Facturado" Then
                        .Cargo = dbl
                    End If
                    If CveProceso = CveProcesoCB_Contabilizada_NC Then
                        .Cargo = lRowFact("descuento")
                    End If
                    .Credito = 0
                Else
                    .Cargo = 0
                    If CveProceso = "Facturado" Then
                        .Credito = dbl
                    End If
                    If CveProceso = CveProcesoCB_Contabilizada_NC Then
                        .Credito = lRowFact("descuento")
                    End If
                End If
                ' NumReferencia and TipoMovimiento are set only for the "Facturado" key, so an NC
                ' line leaves them at whatever CLS_PolizaInfo starts with.
                If CveProceso = "Facturado" Then
                    .NumReferencia = lRowFact("folio")
                End If
                If CveProceso = "Facturado" Then
                    .TipoMovimiento = "Facturado"
                End If
                .ReferPoliza = String.Empty
                .MesProceso = Month(lRowFact("fechaEmision"))
                .AnioProceso = Year(lRowFact("fechaEmision"))
                .RFCxml = lRowFact("rfcEmisor").ToString.Trim()
                .UUIDxml = lRowFact("Folio_fiscal").ToString.Trim()
                .MontoXML = dbl
                .versPoliza = "1.7"

            End With

            Return p
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Funcion para insertar valores de retencion de iva
    ''' </summary>
    ''' <remarks></remarks>
    Private Function InsertaCargoIVARetenido(CveProceso As String,
                             StatusFactura As String,
                             lRowFact As DataRow,
                             CveCtaIVARetenido As String,
                             ldouble_NumPoliza As Integer) As CLS_PolizaInfo
        ' Builds the second line of a foreign-currency entry on the payable dollar account. It
        ' starts from the same base amount as Inserta_Proveedor but keeps only the part left after
        ' the converted amount.
        Try
            'Asignamos la linea de detalle para el producto
            '3 realiza abonos y retenciones, concepto
            Dim dbl As Double

            Dim p As New CLS_PolizaInfo
            With p
                .CveBusqueda1 = ""
                .CveBusqueda2 = ""
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    .CveBusqueda1 = ""
                    .CveBusqueda2 = ""
                End If
                .Estatus = StatusPoliza_Pendiente
                .CveCtaContable = CveCtaIVARetenido
                .CveDepartamento = Departamento_Pendiente
                .EstatusDet = 0
                Dim BL_cta As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                Dim ctainfo = BL_cta.GetCuentaInfo(CveCtaIVARetenido)
                .DescripCuenta = ctainfo.Descripcion
                If CveProceso = "Facturado" Then
                    .ReferenciaMovto = StringLimit("FACTURA" _
                        & lRowFact("serieFactura") _
        & lRowFact("folio") _
        & " CLIENTE " _
        & lRowFact("nombreclienteproveedor"), 150, Nothing)
                End If
                If CveProceso = CveProcesoCB_Contabilizada_NC Then
                    .ReferenciaMovto = StringLimit("NC" _
        & lRowFact("serieFactura") _
        & lRowFact("folio") _
        & lRowFact("nombreclienteproveedor"), 150, Nothing)
                End If
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    .ReferenciaMovto = StringLimit("CANCELACION" _
        & lRowFact("serieFactura") _
        & lRowFact("folio") _
        & lRowFact("nombreclienteproveedor"), 150, Nothing)
                End If
                .FechaPoliza = lRowFact("fechaEmision")
                If StatusFactura = CveProcesoCB_Contabilizada_Cancelacion Then
                    .FechaPoliza = lRowFact("Cancelado_fechaemision")
                End If
                .FechaMovto = Now
                .FechaDocumento = lRowFact("fechaEmision")
                .FolioPoliza = ldouble_NumPoliza
                .NumPoliza = lRowFact("folio")
                .SerieReferencia = lRowFact("serieFactura")
                .IdCapturaContable = IdCapturaContable
                ' This line carries NumMovimiento 1 as well, the same number as the line from
                ' Inserta_Proveedor.
                .NumMovimiento = 1
                dbl = 0
                If lRowFact.Table.Columns.Contains("total_en_dolares") Then
                    dbl = IIf(IsDBNull(lRowFact("total_en_dolares")), 0, lRowFact("total_en_dolares"))
                    If dbl = 0 Then
                        dbl = lRowFact("IVA_retenido")
                    End If
                Else
                    dbl = lRowFact("IVA_retenido")
                End If
                Dim dblPropina As Double = IIf(IsDBNull(lRowFact("CveCtaPropinaFrontRet")), 0, lRowFact("CveCtaPropinaFrontRet"))
                If dblPropina <> 0 Then
                    dbl = lRowFact("IVA_retenido") + dblPropina
                End If
                Dim lMoneda As String = IIf(IsDBNull(lRowFact("Moneda")), String.Empty, lRowFact("Moneda"))
                Dim lDivision As Double = IIf(IsDBNull(lRowFact("Tipocambio")), 1, lRowFact("Tipocambio"))

                Dim dblMoneda As Double = 0
                dblMoneda = dbl / lDivision
                ' Example: base 1000 and Tipocambio 20 give dblMoneda 50 and a line amount of 950,
                ' so this line and the 50 from Inserta_Proveedor add up to the base. With
                ' Tipocambio 1, or a null one, the amount here is 0.
                dbl = dbl - dblMoneda

                .Moneda = lMoneda
                .Paridad = CStr(lDivision)

                ' Debit or credit follows the same cancellation rule as Inserta_Proveedor, and the
                ' NC key again uses the unconverted descuento.
                If StatusFactura <> CveProcesoCB_Contabilizada_Cancelacion Then
                    If CveProceso = "Facturado" Then
                        .Cargo = dbl
                    End If
                    If CveProceso = CveProcesoCB_Contabilizada_NC Then
                        .Cargo = lRowFact("descuento")
                    End If
                    .Credito = 0
                Else
                    .Cargo = 0
                    If CveProceso = "Facturado" Then
                        .Credito = dbl
                    End If
                    If CveProceso = CveProcesoCB_Contabilizada_NC Then
                        .Credito = lRowFact("descuento")
                    End If
                End If
                If CveProceso = "Facturado" Then
                    .NumReferencia = lRowFact("folio")
                End If
                If CveProceso = "Facturado" Then
                    .TipoMovimiento = "Facturado"
                End If
                .ReferPoliza = String.Empty
                .MesProceso = Month(lRowFact("fechaEmision"))
                .AnioProceso = Year(lRowFact("fechaEmision"))
                .RFCxml = lRowFact("rfcEmisor").ToString.Trim()
                .UUIDxml = lRowFact("Folio_fiscal").ToString.Trim()
                ' MontoXML gets the remainder after conversion, not the base amount.
                .MontoXML = dbl
                .versPoliza = "1.7"

            End With

            Return p
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Looks up the product through ObtenProducto and requires both cvecontable and
    ''' cvecontablePortico. The general account is tested first, so a product with neither account,
    ''' or no product row at all, gets only the first message; an empty string means both are set.
    ''' </summary>
    Public Function ValidaProductosSin2cuentas(claveProducto As Object) As String
        Try

            Dim RowProducto As DataRow = ObtenProducto(claveProducto)
            Dim cueCtaCont As String = String.Empty
            Dim cuePortico As Object = String.Empty
            If RowProducto IsNot Nothing Then
                cueCtaCont = RowProducto("cvecontable").ToString.Trim()
                cuePortico = RowProducto("cvecontablePortico").ToString.Trim()
            End If
            'Verificamos que no esten vacias, en caso de ser asi regresamos el error
            If cueCtaCont = String.Empty Then
                Return "ERROR, El producto no cuenta con una cuenta contable asignada (sin signos y acentos)"
            Else
                If cuePortico = String.Empty Then
                    Return "ERROR, El producto no cuenta con una cuenta contable asignada (Portico)"
                End If
            End If
            Return String.Empty
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
