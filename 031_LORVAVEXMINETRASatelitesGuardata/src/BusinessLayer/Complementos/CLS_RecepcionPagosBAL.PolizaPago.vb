' Stores received payments and their related documents, updates existing ones, builds accounting
' entry lines from a payment, reverses a posted entry, and finds or creates the report subset that
' lists payments. Save and SaveMulti both run the same insert chain: Insert2 stores a payment, its
' returned Id becomes each related document's OperacionId, and Insert3 then stores the document.
' Save also looks up each payment's NoDeControl through ExistePago first; a stored payment gets
' its Id and IsGenerated copied and is skipped. Entry generation reads the instance
' ConnectionString, which must be set before the call, while the reversal runs against the global
' system connection.
Imports System.Globalization
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Linq
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos


    Partial Public Class CLS_RecepcionPagosBAL


#Region "Propiedades"

#End Region

#Region "Metodos"

        ''' <summary>
        ''' Builds one CLS_PolizaInfo per related document of the payment, each charged to the
        ''' client's ledger account and labelled with the client's business name. The checks run in
        ''' order: an empty ConnectionString, then an unknown RFC, then a missing SINF
        ''' configuration. Each one raises an exception before any entry line is built. A Nothing
        ''' payment skips all of this and returns the empty result.
        ''' </summary>
        Public Function GenerarPolizaPago_DorlaTixEntityObject(ByVal Pago As Facturak.EntityObjects.Complementos.CLS_Pago, Optional ByVal EsCancelacion As Boolean = False) As String
            Dim result As String = ""

            If Not Pago Is Nothing Then
                'Cuando se importa el archivo de consulta de pagos se debe de configurar la conexión 
                'hacia la base que contiene la configuración de la contabilización.
                If String.IsNullOrEmpty(ConnectionString) Then
                    ' The client catalog and the accounting configuration below are both read
                    ' through this connection, so it is checked before either lookup.
                    Throw New Exception("No estableció la conexión para el sistema contable.")

                Else
                    Dim MontoDocPagado As String = Pago.Monto

                    ' Date.Parse follows the current culture and throws FormatException when
                    ' FechaPago cannot be read as a date, which stops the whole entry generation.
                    Dim FechaPago As DateTime = Date.Parse(Pago.FechaPago)

                    'Buscar la configuración del cliente y proveedor.
                    Dim cveCtaContable As String = ""
                    Dim NomVendMonNal As String

                    Dim clientesBal As New Client With {.ConnectionString = ConnectionString}
                    ' The client is looked up by RFC. Its CveCtaContable becomes the account of
                    ' every entry line, and its RazonSocial becomes the reference text.
                    Dim ClienteInfo As CLS_ClientInfo = clientesBal.GetClient(Pago.RFC)

                    If ClienteInfo Is Nothing Then
                        Throw New Exception(String.Format("No es posible contabilizar este pago debido a que el cliente [{0}] no se encuentra en el catalogo.", Pago.RFC))
                    Else
                        'Obtengo las cuentas contables.
                        cveCtaContable = ClienteInfo.CveCtaContable
                        NomVendMonNal = ClienteInfo.RazonSocial
                    End If

                    Dim DeudorMonNal As String = Pago.CuentaPago
                    Dim folioPoliza As Integer = 0

                    Dim mBal As New CLS_AccountingSystemBAL With {.ConnectionString = Me.ConnectionString}

                    ' The "SINF" code selects which accounting-system configuration must exist;
                    ' only its presence is checked here.
                    Dim eBook As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_AccountingSystemInfo = mBal.GetEntityObjects("SINF")

                    'Proceso para generar mis polizas
                    Dim poliza As CLS_PolizaInfo
                    Dim lstPolizas As New List(Of CLS_PolizaInfo)
                    If Not eBook Is Nothing Then
                        For Each DocRelInfo As CLS_DoctoRelacionado In Pago.Documentos
                            poliza = New CLS_PolizaInfo()
                            With poliza
                                .CveCtaContable = cveCtaContable
                                .ReferPoliza = NomVendMonNal
                                .NumReferencia = DocRelInfo.Folio
                                .Credito = DocRelInfo.ImpPagado
                                .SerieReferencia = DocRelInfo.Serie
                                ' Val reads leading digits and accepts only a period as the
                                ' decimal separator. So "17.50" gives 17.5, while an empty, zero,
                                ' negative or non-numeric rate falls back to a parity of 1.
                                .Paridad = IIf(Val(Pago.TipoCambioP) <= 0, 1, Val(Pago.TipoCambioP))
                                .Moneda = Pago.MonedaP
                                ' When the payment and the document use different currencies, the
                                ' rate is derived from the document's TipoCambioDR. For example, a
                                ' TipoCambioDR of 0.05 gives a Paridad of 20, which replaces the
                                ' TipoCambioP value set above.
                                If Pago.MonedaP <> DocRelInfo.MonedaDR AndAlso Val(DocRelInfo.TipoCambioDR) > 0 Then
                                    'Recalculo el tipo de cambio, Documentos en Diferente Moneda
                                    .Paridad = 1 / Val(DocRelInfo.TipoCambioDR)
                                End If
                                ' MontoXML receives the document's exchange rate, not an amount,
                                ' with the same fallback: a TipoCambioDR of "" or "0" stores 1.
                                .MontoXML = IIf(Val(DocRelInfo.TipoCambioDR) <= 0, 1, Val(DocRelInfo.TipoCambioDR))
                                .RFCxml = Pago.RFC
                                ' The payer RFC and the related document's IdDocumento are copied,
                                ' so each line carries the identifiers of the invoice it pays.
                                .UUIDxml = DocRelInfo.IdDocumento
                            End With

                            lstPolizas.Add(poliza)

                        Next
                    Else
                        Throw New Exception("No fue posible encontrar la configuración del sistema contable SINF.")
                    End If

                    If folioPoliza > 0 Then
                        Dim bitacora As New CLS_Bitacora
                        bitacora.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Insert, "JPR: Póliza fué Grabada con éxito, con el Folio #" & folioPoliza)
                        Return folioPoliza
                    End If
                End If
            End If

            Return result
        End Function


        ''' <summary>
        ''' Reverses a posted entry by negating num_doc on the ePoliza rows with the given
        ''' folioPoliza, then returns the folio text unchanged.
        ''' </summary>
        Public Function GenerarPolizaPagoCancela_DorlaTix(ByVal cxcFolioPoliza_Pago As String) As String


            Try
                'Regresar en negativo el documento folio de la cfdi
                Dim folio As Long
                ' Parsing to Long with the invariant culture means the SQL below is built only
                ' from a valid integer. Text such as "12a" or "" raises ArgumentException before
                ' any statement runs.
                If Not Long.TryParse(cxcFolioPoliza_Pago, NumberStyles.Integer, CultureInfo.InvariantCulture, folio) Then
                    Throw New ArgumentException("El folio de la póliza no es válido.")
                End If
                ' The num_Doc>0 filter makes repeated calls idempotent: a row with num_doc 15
                ' becomes -15 once, and later calls leave it at -15.
                Dim strSql As String = "UPDATE ePoliza SET num_doc = (num_doc * -1) WHERE folioPoliza=" & folio.ToString(CultureInfo.InvariantCulture) & " AND num_Doc>0"
                ' Runs against the global system connection, not the instance ConnectionString
                ' used by entry generation.
                SqlHelper.ExecuteNonQuery(strSql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                Return cxcFolioPoliza_Pago
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Inserts only payments whose NoDeControl is not already stored, and returns the Id of the
        ''' first payment in the list, whether it was inserted or found. A Nothing or empty list
        ''' raises an exception.
        ''' </summary>
        Public Function Save(ByVal PagoList As List(Of Facturak.EntityObjects.Complementos.CLS_Pago)) As Integer
            If Not PagoList Is Nothing AndAlso PagoList.Count > 0 Then
                Dim FolioOP As Integer = 0
                Dim FolioDR As Integer = 0

                For Each pago As Facturak.EntityObjects.Complementos.CLS_Pago In PagoList
                    ' ExistePago fills Id and IsGenerated for stored payments, so skipped items
                    ' still carry their database Id afterwards.
                    If Not ExistePago(pago) Then
                        ' FolioOP follows the loop position, so PagoList(FolioOP) is the current
                        ' pago, and Insert2's return becomes its new Id.
                        PagoList(FolioOP).Id = Insert2(pago)
                        For Each DocRel As CLS_DoctoRelacionado In pago.Documentos
                            ' Each related document is linked to its payment through OperacionId
                            ' before it is inserted.
                            DocRel.OperacionId = PagoList(FolioOP).Id
                            FolioDR = Insert3(DocRel)
                            ' VB string comparison treats Nothing as equal to "". Documents with
                            ' an empty series and documents with a Nothing series both get their
                            ' new Id stored and are passed to Update3.
                            If DocRel.Serie = "" Then
                                DocRel.Id = FolioDR
                                Update3(DocRel)
                            End If
                        Next
                    End If
                    ' The index also advances for skipped payments, which keeps it aligned with
                    ' the For Each position. For example, with three payments where the second
                    ' already exists, indexes 0 and 2 receive inserted Ids.
                    FolioOP += 1
                Next

                ' When the first payment already existed, this is the Id that ExistePago copied.
                Return PagoList(0).Id
            Else
                Throw New Exception("No recibí ningun pago para guardar.")
            End If
        End Function

        ''' <summary>
        ''' Matches on NoDeControl alone. A match copies its Id and IsGenerated onto the incoming
        ''' payment and returns True; otherwise Id is reset to 0 and the method returns False.
        ''' </summary>
        Private Function ExistePago(ByVal PagoInfo As Facturak.EntityObjects.Complementos.CLS_Pago) As Boolean
            Try
                Dim PagoCatalogoInfo As Facturak.EntityObjects.Complementos.CLS_Pago = _RecepcionPagosDAO.GetPagoByNoDeControl(PagoInfo.NoDeControl)

                If Not PagoCatalogoInfo Is Nothing Then
                    PagoInfo.Id = PagoCatalogoInfo.Id
                    PagoInfo.IsGenerated = PagoCatalogoInfo.IsGenerated
                    Return True
                Else
                    PagoInfo.Id = 0
                End If

                Return False
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Realiza el guardado de los pagos
        ''' </summary>
        ''' <param name="PagoList">Recibe por referencia la lista de pagoInfo</param>
        ''' <returns>Devuelve lista de pagos con los ids guardados</returns>
        Public Function SaveMulti(ByRef PagoList As List(Of Facturak.EntityObjects.Complementos.CLS_Pago)) As List(Of Facturak.EntityObjects.Complementos.CLS_Pago)

            ' Unlike Save, this makes no ExistePago check, so every payment in the list goes
            ' through Insert2. The list is changed in place and also returned, with the Ids
            ' filled.
            If Not PagoList Is Nothing AndAlso PagoList.Count > 0 Then
                Dim FolioDR As Integer = 0
                Dim iPagoIdx As Integer = 0
                For Each pago As Facturak.EntityObjects.Complementos.CLS_Pago In PagoList
                    PagoList(iPagoIdx).Id = Insert2(pago)
                    For Each DocRel As CLS_DoctoRelacionado In pago.Documentos
                        DocRel.OperacionId = PagoList(iPagoIdx).Id
                        FolioDR = Insert3(DocRel)
                        If DocRel.Serie = "" Then
                            DocRel.Id = FolioDR
                            Update3(DocRel)
                        End If
                    Next
                    iPagoIdx += 1
                Next

                Return PagoList
            Else
                Throw New Exception("No recibí ningun pago para guardar.")
            End If
        End Function

        ''' <summary>
        ''' Applies the same IdPago to every payment in the list and writes each UpdatePago result
        ''' into the first element, so the returned value comes from the last payment processed.
        ''' Each related document is found by its UUID, and the first match receives the
        ''' partial-payment data.
        ''' </summary>
        Public Function ActualizarPagos(ByVal IdPago As Integer, ByVal PagoList As List(Of Facturak.EntityObjects.Complementos.CLS_Pago)) As Integer
            Dim DocPago As New List(Of Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)

            If Not PagoList Is Nothing AndAlso PagoList.Count > 0 Then

                For Each pago As Facturak.EntityObjects.Complementos.CLS_Pago In PagoList
                    PagoList(0).Id = _RecepcionPagosDAO.UpdatePago(IdPago, pago)
                    For Each DocRel As CLS_DoctoRelacionado In pago.Documentos
                        DocPago = _RecepcionPagosDAO.GetDocByUUID(DocRel.IdDocumento)
                        ' If GetDocByUUID returns an empty list, DocPago(0) throws, and the
                        ' updates stop part-way through the list.
                        _RecepcionPagosDAO.UpdateParcialidadDoc(DocPago(0).Id, DocRel)
                    Next
                Next
                Return PagoList(0).Id
            Else
                Throw New Exception("No recibí ningun pago para guardar.")
            End If
        End Function

        ''' <summary>
        ''' Returns the payments subset whose code is the proveedores or clientes prefix followed by
        ''' "Guardata" for Satellite 0, or "AuditaNET" for any other value. An existing subset that
        ''' lacks its processes or its header-detail relationship is completed and saved. A missing
        ''' subset is created only when its header report exists; otherwise the method returns
        ''' Nothing.
        ''' </summary>
        Public Function GetOrCreateSubsetGenericPagosProveedoresClientes(ByVal Satellite As Integer, ByVal Origen As String) As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim resultado As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing

            Dim defaultSubsetHeader As String = String.Empty
            Dim defaultSubesetRelated As String = String.Empty

            ' Origen must equal "Proveedores" exactly; any other text selects the issued-payments
            ' reports. For example, Satellite 0 with Origen "Clientes" uses
            ' Guardata_ComplementosPagosEmitidos for the header and
            ' Guardata_Facturas_ComplementosPagosEmitidos for the detail.
            If Satellite = 0 Then 'Para Guardata
                If Origen = "Proveedores" Then
                    defaultSubesetRelated = "Guardata_ComplementosPagosRecibidos"
                    defaultSubsetHeader = "Guardata_Facturas_ComplementosPagosRecibidos"
                Else
                    defaultSubesetRelated = "Guardata_ComplementosPagosEmitidos"
                    defaultSubsetHeader = "Guardata_Facturas_ComplementosPagosEmitidos"
                End If

            End If

            ' A Satellite value other than 0 or 1 leaves both report names empty, while the code
            ' lookup below still uses the AuditaNET suffix.
            If Satellite = 1 Then 'Para AuditaNET
                If Origen = "Proveedores" Then
                    defaultSubesetRelated = "AuditaNET_ComplementosPagosRecibidos"
                    defaultSubsetHeader = "AuditaNET_Facturas_ComplementosPagosRecibidos"
                Else
                    defaultSubesetRelated = "AuditaNET_ComplementosPagosEmitidos"
                    defaultSubsetHeader = "AuditaNET_Facturas_ComplementosPagosEmitidos"
                End If
            End If

            Dim BalSubVentas As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim subsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = BalSubVentas.GetSubSetConfiguration(String.Format("{0}{1}", If(Origen = "Proveedores", m_DefaultSubsetCodePagosProveedores, m_DefaultSubsetCodePagosClientes), If(Satellite = 0, "Guardata", "AuditaNET")))
            If Not subsetInfo Is Nothing Then
                ' The repair fills only what is absent. Processes are added only when the list is
                ' empty, and the relationship is set only when RelationShipFieldEnc is empty, so
                ' values already configured are kept.
                If subsetInfo.Processes.Count = 0 Or String.IsNullOrEmpty(subsetInfo.RelationShipFieldEnc) Then
                    Dim RepBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim IdRepRelated As Integer = RepBAL.GetId(defaultSubsetHeader)

                    'procesos
                    Dim processesList As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)
                    processesList = Conf_ProcesosPagos()

                    If subsetInfo.Processes.Count = 0 Then
                        For Each pInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo In processesList
                            subsetInfo.Processes.Add(pInfo)
                        Next
                    End If

                    If String.IsNullOrEmpty(subsetInfo.RelationShipFieldEnc) Then
                        'Relaciones
                        subsetInfo.SourceDetail = True
                        subsetInfo.SourceIdDetail = IdRepRelated
                        subsetInfo.SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        ' Header rows are related to detail rows by pairing the header's UUID
                        ' field with the detail's UUIDP field.
                        subsetInfo.RelationShipFieldEnc = "UUID"
                        subsetInfo.RelationShipFieldDet = "UUIDP"
                    End If

                    ' Save's return value replaces Id, so the repaired subset that is returned
                    ' carries the stored Id.
                    subsetInfo.Id = BalSubVentas.Save(subsetInfo)
                End If
                resultado = subsetInfo
            Else
                Dim rbal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

                Dim IdRepPago As Integer = rbal.GetId(defaultSubesetRelated)
                Dim IdRepFacPago As Integer = rbal.GetId(defaultSubsetHeader)

                ' Only IdRepPago must be positive; IdRepFacPago is used for the detail source
                ' exactly as returned.
                If IdRepPago > 0 Then
                    subsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                    subsetInfo.Processes = New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)
                    With subsetInfo
                        ' The new subset is read-only, allows multi-select and shows the Excel and
                        ' preview buttons. Its code follows the same Origen and Satellite choices
                        ' as the lookup above, so a later call finds this saved subset.
                        .AllowEdit = False
                        .AllowNew = False
                        .Code = String.Format("{0}{1}", If(Origen = "Proveedores", m_DefaultSubsetCodePagosProveedores, m_DefaultSubsetCodePagosClientes), If(Satellite = 0, "Guardata", "AuditaNET"))
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .MultiSelect = True
                        .SourceId = IdRepPago
                        .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        .Title = String.Format("{0}{1}", If(Origen = "Proveedores", "Complementos de Pagos Recibidos ", "Complementos de Pagos Emitidos "), If(Satellite = 0, "Guardata", "AuditaNET"))
                        'Relaciones
                        .SourceDetail = True
                        .SourceIdDetail = IdRepFacPago
                        .SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                        .RelationShipFieldEnc = "UUID"
                        .RelationShipFieldDet = "UUIDP"
                    End With

                    'procesos
                    Dim processesList As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo)
                    processesList = Conf_ProcesosPagos()

                    For Each pInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetProcessInfo In processesList
                        subsetInfo.Processes.Add(pInfo)
                    Next

                    subsetInfo.Id = BalSubVentas.Save(subsetInfo)
                    resultado = subsetInfo
                End If
            End If

            Return resultado
        End Function
#End Region

    End Class

End Namespace
