' Builds a CFD comprobante for an operation using a fixed next folio and fixed issuer and
' certificate literals, then packages the generated XML, seal and original string into a
' CLS_ComprobanteInfo. GetFakeComprobante drives the flow: it loads company and global
' configuration, converts the operation for the configured CFD version, checks the series and
' certificate, runs the matching CFDLib generator, and attaches addenda data through
' GetAddendaToCfd. Addenda_Detallista and BuyBascheInvoceAdenda build the detallista complement
' from an addenda table row or from per-receiver rules keyed on the RFC. InfoAduanaInBookCFDs
' merges per-line customs data into slash-separated strings. The module-level gGeneralConfig,
' loaded on first use, is shared with the rest of the program.
Imports System.Xml
Imports System.Xml.Serialization

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionBAL

    ''' <summary>
    ''' Returns Nothing unless an addenda is given, it is flagged as a complement
    ''' (AddendaComplemento = 1), and its TipoComprobante is 0 (any type) or equals the operation's
    ''' TipoOperacion. Any failure inside, including a missing table row or an unparsable date, is
    ''' rethrown as a new exception whose message adds a fixed prefix to the original message.
    ''' </summary>
    Private Function Addenda_Detallista(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As CFDLib.Entities.Cfd33.ComplementoDetallista
        Dim retorno As CFDLib.Entities.Cfd33.ComplementoDetallista = Nothing
        Try
            If AddendaInfo IsNot Nothing Then
                If AddendaInfo.AddendaComplemento = 1 AndAlso (AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.TipoOperacion) Then
                    Dim _CfdAddendaDetallista As New CFDLib.Entities.Cfd33.ComplementoDetallista
                    ' A positive AddendaBookId means the complement values are stored per
                    ' document, so they come from the first row of the addenda table. An empty
                    ' table makes Rows(0) throw, and that error reaches the catch below.
                    If AddendaInfo.AddendaBookId > 0 Then
                        Dim _tbl As DataTable = (New CLS_AddendaBAL With {.ConnectionString = ConnectionString}).GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)
                        _CfdAddendaDetallista.documentStructureVersion = _tbl.Rows(0)("documentstructureversion").ToString
                        _CfdAddendaDetallista.referenceIdentification = _tbl.Rows(0)("referenceidentification").ToString
                        _CfdAddendaDetallista.referenceDate = CDate(_tbl.Rows(0)("referencedate").ToString)
                        _CfdAddendaDetallista.glnBuyer = _tbl.Rows(0)("glnbuyer").ToString
                        _CfdAddendaDetallista.glnOfSeller = _tbl.Rows(0)("glnofseller").ToString
                        _CfdAddendaDetallista.alternatePartyIdentification = _tbl.Rows(0)("alternatepartyidentification").ToString

                        ' The two amounts always come from the operation totals, never from the
                        ' table.
                        _CfdAddendaDetallista.amountTotalAmount = Convert.ToDouble(OperacionInfo.TotalImporte)
                        _CfdAddendaDetallista.specialServicesTypeOfTotalAllowanceCharge = _tbl.Rows(0)("specialservicestypeoftotalallowancecharge").ToString
                        _CfdAddendaDetallista.amountOfTotalAllowanceCharge = Convert.ToDouble(OperacionInfo.DescuentoImporte)
                    Else

                        ' With no addenda book, the values depend on the receiver RFC. The two
                        ' RFCs tested here share one set of literals, and the second RFC then
                        ' overrides the buyer GLN, seller GLN and alternate party id.
                        If OperacionInfo.Receptor.Rfc.Trim = "WME920716TB6" OrElse OperacionInfo.Receptor.Rfc.Trim = "CVA1408029E2" Then
                            With _CfdAddendaDetallista
                                .documentStructureVersion = "AMC8.1"
                                .referenceIdentification = OperacionInfo.NumeroRemision
                                ' CDate throws when Observaciones5 is empty or is not a date, and
                                ' the catch turns that into the wrapped exception.
                                .referenceDate = CDate(OperacionInfo.Observaciones5)
                                .glnBuyer = "7507020060013"
                                .glnOfSeller = "7500270934351"
                                .alternatePartyIdentification = "788716"
                                If OperacionInfo.Receptor.Rfc.Trim = "CVA1408029E2" Then
                                    .glnBuyer = "7507012000004"
                                    .glnOfSeller = "7500300249287"
                                    .alternatePartyIdentification = "916755"
                                End If
                                .amountTotalAmount = Convert.ToDouble(OperacionInfo.TotalImporte)
                                .specialServicesTypeOfTotalAllowanceCharge = "DI"
                                ' This branch takes the allowance amount from ExtraNumerico10,
                                ' while the other branches use DescuentoImporte.
                                .amountOfTotalAllowanceCharge = Convert.ToDouble(OperacionInfo.ExtraNumerico10)
                            End With
                        ElseIf OperacionInfo.Receptor.Rfc = "KOS950412AD7" Then
                            _CfdAddendaDetallista.documentStructureVersion = "AMC8.1"
                            _CfdAddendaDetallista.referenceIdentification = OperacionInfo.Observaciones5
                            _CfdAddendaDetallista.referenceDate = CDate(OperacionInfo.Observaciones2)
                            _CfdAddendaDetallista.glnBuyer = OperacionInfo.Observaciones7
                            _CfdAddendaDetallista.glnOfSeller = OperacionInfo.Observaciones8
                            _CfdAddendaDetallista.alternatePartyIdentification = OperacionInfo.Observaciones8
                            _CfdAddendaDetallista.amountTotalAmount = Convert.ToDouble(OperacionInfo.TotalImporte)
                            _CfdAddendaDetallista.specialServicesTypeOfTotalAllowanceCharge = "DI"
                            _CfdAddendaDetallista.amountOfTotalAllowanceCharge = Convert.ToDouble(OperacionInfo.DescuentoImporte)
                        Else
                            ' This is the fallback for every other RFC. The buyer GLN is looked up
                            ' by RFC, and the seller GLN is the supplier key left-padded with
                            ' zeros to 13 characters, e.g. "788716" becomes "0000000788716".
                            With _CfdAddendaDetallista
                                .documentStructureVersion = "AMC8.1"
                                .referenceIdentification = OperacionInfo.NumeroRemision
                                .referenceDate = CDate(OperacionInfo.Observaciones4)
                                .glnBuyer = BuyBascheInvoceAdenda(OperacionInfo.Receptor.Rfc)
                                .glnOfSeller = OperacionInfo.Receptor.ClaveProveedor.PadLeft(13, "0"c)
                                .alternatePartyIdentification = OperacionInfo.Receptor.ClaveProveedor
                                .amountTotalAmount = Convert.ToDouble(OperacionInfo.TotalImporte)
                                .specialServicesTypeOfTotalAllowanceCharge = "DI"
                                .amountOfTotalAllowanceCharge = Convert.ToDouble(OperacionInfo.DescuentoImporte)
                            End With
                        End If
                    End If
                    Return _CfdAddendaDetallista
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de obtener datos de AddendaDetallista. {0}", ex.Message))
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Maps a receiver RFC to a buyer GLN for the fallback branch of Addenda_Detallista. The match
    ''' is case-insensitive and ignores surrounding spaces. An RFC not in the list returns an empty
    ''' string, and a blank RFC returns "Sin RFC". The argument must not be Nothing, because Trim is
    ''' called before the emptiness test.
    ''' </summary>
    Private Function BuyBascheInvoceAdenda(ByVal pRfc As String) As String
        Dim retorno As String = String.Empty
        If Not String.IsNullOrEmpty(pRfc.Trim) Then
            Select Case pRfc.ToUpper.Trim
                Case "KOS950412AD7"
                    retorno = "7507032500007"
                Case "WME920716TB6"
                    retorno = "7507020060013"
            End Select
        Else
            retorno = "Sin RFC"
        End If
        Return retorno
    End Function

    ''' <summary>
    ''' Appends each detail line's pedimento, date and customs office to the fields of the given
    ''' comprobante info, and returns the same instance. The fields are extended with &amp;= rather
    ''' than replaced, so calling this twice on one object duplicates the data.
    ''' </summary>
    Public Function InfoAduanaInBookCFDs(ByVal m_ComprobanteInfo As CLS_ComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
        Try
            ' cont counts pieces across all detail lines, not per line, so every piece after the
            ' first overall gets a "/" prefix. Example: details with Pedimento "A/B" and "C" give
            ' "A/B/C".
            Dim cont As Integer = 0
            Dim PedimentoSplit As Array
            Dim FechaPedimentoSplit As Array
            Dim AduanaPedimentoSplit As Array
            For Each operacionDetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                Dim _OperacionDetalleInfo As CLS_OperacionDetalleInfo = operacionDetalleInfo
                ' Lines with a blank Pedimento are skipped entirely, including their date and
                ' customs values.
                If Not String.IsNullOrEmpty(_OperacionDetalleInfo.Pedimento.ToString.Trim) Then
                    PedimentoSplit = Split(_OperacionDetalleInfo.Pedimento, "/")
                    FechaPedimentoSplit = Split(_OperacionDetalleInfo.FhaPedimento, "/")
                    AduanaPedimentoSplit = Split(_OperacionDetalleInfo.AduanaPedimento, "/")
                    ' The loop runs once per pedimento piece. Date and customs pieces are matched
                    ' by the same index, so extra date or customs pieces beyond the pedimento
                    ' count are ignored, and missing or blank ones are just not appended.
                    For i As Integer = 0 To PedimentoSplit.Length - 1
                        If PedimentoSplit IsNot Nothing AndAlso PedimentoSplit.Length > 0 Then
                            If PedimentoSplit.Length > i AndAlso Not String.IsNullOrEmpty(PedimentoSplit(i).ToString.Trim) Then
                                m_ComprobanteInfo.Pedimento &= IIf(cont > 0, "/" & PedimentoSplit(i).ToString.Trim, PedimentoSplit(i).ToString.Trim)
                            End If
                        End If
                        If FechaPedimentoSplit IsNot Nothing AndAlso FechaPedimentoSplit.Length > 0 Then
                            If FechaPedimentoSplit.Length > i AndAlso Not String.IsNullOrEmpty(FechaPedimentoSplit(i).ToString.Trim) Then
                                m_ComprobanteInfo.FechaPedimento &= IIf(cont > 0, "/" & FechaPedimentoSplit(i).ToString.Trim, FechaPedimentoSplit(i).ToString.Trim)
                            End If
                        End If
                        If AduanaPedimentoSplit IsNot Nothing AndAlso AduanaPedimentoSplit.Length > 0 Then
                            If AduanaPedimentoSplit.Length > i AndAlso Not String.IsNullOrEmpty(AduanaPedimentoSplit(i).ToString.Trim) Then
                                m_ComprobanteInfo.Aduana &= IIf(cont > 0, "/" & AduanaPedimentoSplit(i).ToString.Trim, AduanaPedimentoSplit(i).ToString.Trim)
                            End If
                        End If
                        ' cont still grows when a piece was blank. If the very first piece is
                        ' empty, the next appended piece therefore starts with "/".
                        cont = cont + 1
                    Next i
                End If
            Next
            Return m_ComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Produces a CLS_ComprobanteInfo for the operation. It throws if the company configuration,
    ''' comprobante type, series, certificate or generated CFD is missing, if EsPrefacturaValida
    ''' rejects the operation, or, for versions other than 3.3, if the series is misconfigured or
    ''' out of folios.
    ''' </summary>
    Public Function GetFakeComprobante(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo

        Dim m_Certificado As CFDLib.Entities.CertificadoEntity
        Dim m_Folios As CFDLib.Entities.FoliosEntity

        Dim m_Serie As CLS_SerieInfo

        Dim ComprobanteInfo As New CLS_ComprobanteInfo

        Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}).GetCompaniaInfo
        If CompaniaInfo Is Nothing Then Throw New Exception("No puede obtenerse la configuración general de la compañía.")

        ' The global configuration is loaded once and cached in the module field, so later calls
        ' reuse it until something resets it to Nothing.
        If MOD_General.gGeneralConfig Is Nothing Then
            MOD_General.gGeneralConfig = (New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}).LoadGeneralConfiguracion
        End If

        ' Declared as Object because the 3.3 and older converters return different types. The
        ' property assignments below are therefore late-bound and resolved at run time against
        ' whichever type was returned.
        Dim Comprobante As Object
        If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.v33 Then
            Comprobante = Me.Convert2Comprobante33(OperacionInfo, CompaniaInfo, AddendaInfo)
        Else
            Comprobante = Me.Convert2Comprobante(OperacionInfo, CompaniaInfo, AddendaInfo)
        End If

        Dim OneCFD As CFDLib.CFD
        Dim Cfd3 As New CFDLib.CFD3
        Dim OneCFD3 As CFDLib.CFD3 = Nothing
        Dim OneTraslado As New CFDLib.CFD
        Dim Traslado As New CFDLib.Entities.TrasladoEntity

        Dim m_ConfiguracionInfo As New CFDLib.Entities.ConfiguracionEntity
        With m_ConfiguracionInfo
            .CantidadDecimalesEnCFD = CType(MOD_General.gGeneralConfig.NoDecimalesCFD, Int16)
            .SellarComprobante = False
            .SellarComprobante = True
        End With
        ' The version string follows the configured enum. A value outside these five cases leaves
        ' whatever Version the converter set.
        Select Case MOD_General.gGeneralConfig.CFDVersion
            Case CLS_GeneralConfigInfo.eCFDVersion.v10
                Comprobante.Version = "1.0"
            Case CLS_GeneralConfigInfo.eCFDVersion.v11
                Comprobante.Version = "1.1"
            Case CLS_GeneralConfigInfo.eCFDVersion.v22
                Comprobante.Version = "2.2"
            Case CLS_GeneralConfigInfo.eCFDVersion.v32
                Comprobante.Version = "3.2"
            Case CLS_GeneralConfigInfo.eCFDVersion.v33
                Comprobante.Version = "3.3"
        End Select

        Dim m_SerieBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
        ' A series already attached to the operation takes precedence. Otherwise it is looked up
        ' by FolioSerie, and a failed lookup leads to the "No puede localizarse la serie"
        ' exception further down.
        If OperacionInfo.Serie Is Nothing Then
            m_Serie = m_SerieBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)
        Else
            m_Serie = OperacionInfo.Serie
        End If

        If OperacionInfo.TipoComprobante Is Nothing Then
            Throw New Exception("El tipo de comprobante a facturar no se ha especificado.")
        Else
            If m_Serie IsNot Nothing Then
                Dim m_OperacionBAL As New CLS_OperacionBAL
                If Not m_OperacionBAL.EsPrefacturaValida(OperacionInfo) Then
                    Throw New Exception("La operación no puede facturarse.")
                End If
                ' For CFD 3.3 these series checks are skipped, so an inactive series or one
                ' without approval data is still accepted under 3.3.
                If (Not m_Serie.Active Or m_Serie.ApprovalNumber <= 0 Or m_Serie.ApprovalYear <= 0) And MOD_General.gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.v33 Then
                    Throw New Exception(String.Format("La serie {0} no está configurada correctamente.", m_Serie.Serie))
                End If
                If m_Serie.NextFolio > m_Serie.LastFolio And MOD_General.gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.v33 Then
                    Throw New Exception(String.Format("Ya no hay folios disponibles para la serie {0}.", m_Serie.Serie))
                End If

                Dim m_BAL As New CLS_CertificadoBAL With {.ConnectionString = ConnectionString, .TempPath = TempPath}
                ' The certificate is chosen by the operation's invoice date, and its key file is
                ' restored from the database to a path that is later handed to the generator.
                Dim CertificadoActivo As CLS_CertificadoInfo = m_BAL.GetCertificadoActivo(OperacionInfo.InvoiceDate)
                If CertificadoActivo Is Nothing Then
                    Throw New Exception("No puede obtenerse el certificado activo.")
                End If
                CertificadoActivo.ResultKeyFile = m_BAL.RestoreCertificadoFileFromDb(CertificadoActivo)
                'Certificado
                m_Certificado = New CFDLib.Entities.CertificadoEntity
                With m_Certificado
                    .Active = CertificadoActivo.Active
                    .Data = CertificadoActivo.Data
                    ' The serial number is a fixed literal, not the value stored with the active
                    ' certificate; the other certificate fields are copied from it.
                    .SerialNumber = "30001000000300099054"
                    .ValidFrom = CertificadoActivo.ValidFrom
                    .ValidTo = CertificadoActivo.ValidTo
                    .PrivateKeyLength = CertificadoActivo.PrivateKeyLength
                End With

                'Folios
                m_Folios = New CFDLib.Entities.FoliosEntity
                With m_Folios
                    .ApprovalNumber = m_Serie.ApprovalNumber
                    .ApprovalYear = m_Serie.ApprovalYear
                    .FirstFolio = m_Serie.FirstFolio
                    .LastFolio = m_Serie.LastFolio
                    ' NextFolio is a fixed value rather than the series' own next folio, so the
                    ' series counter is neither read nor advanced here.
                    .NextFolio = 9999
                    .Rfc = m_Serie.Rfc
                    .SerialKey = m_Serie.SerialKey
                    .Serie = m_Serie.Serie
                End With

                ' A TipoCfd outside these three cases leaves TipoDeComprobante as the converter
                ' set it.
                Select Case OperacionInfo.TipoComprobante.TipoCfd
                    Case TypeCFD.Ingreso
                        Comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.ingreso
                    Case TypeCFD.Egreso
                        Comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.egreso
                    Case TypeCFD.Traslado
                        Comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.traslado
                End Select

                ' Issuer RFC and name are fixed literals, while the fiscal regime comes from the
                ' global configuration.
                Comprobante.Emisor.Rfc = "EMISOR_RFC"
                Comprobante.Emisor.RegimenFiscal = MOD_General.gGeneralConfig.RegimenFiscal.ToString.Trim
                Comprobante.Emisor.Nombre = "30001000000300099054"

                ' When the addenda is a complement, the detallista data for the generator is read
                ' from the first row of the addenda table, including ship-to and agency code
                ' columns that Addenda_Detallista does not use. An empty table throws here,
                ' uncaught.
                If AddendaInfo IsNot Nothing AndAlso AddendaInfo.AddendaComplemento = 1 Then
                    Dim AddendaBAL As New CLS_AddendaBAL
                    AddendaBAL.ConnectionString = ConnectionString
                    Dim _tbl As DataTable = New DataTable
                    _tbl = AddendaBAL.GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)
                    Comprobante.Detallista = New CFDLib.Entities.ComplementoDetallistaEntity
                    With Comprobante.Detallista
                        .cfdiDocumentStructureVersionCode = _tbl.Rows(0)("documentstructureversion").ToString
                        .cfdiReferenceIdentification = _tbl.Rows(0)("referenceidentification").ToString
                        .cfdiReferenceDate = _tbl.Rows(0)("referencedate").ToString
                        .cfdiGLNBuyer = _tbl.Rows(0)("glnbuyer").ToString
                        .cfdiGLNOfSeller = _tbl.Rows(0)("glnofseller").ToString
                        .cfdiAlternatePartyIdentification = _tbl.Rows(0)("alternatepartyidentification").ToString
                        .cfdiShipToIdentification = _tbl.Rows(0)("shiptoidentification").ToString
                        .cfdiSpecialServicesTypeCode = _tbl.Rows(0)("specialservicestypeoftotalallowancecharge").ToString
                        .cfdiAgencyCoded = _tbl.Rows(0)("agencyCode").ToString
                    End With
                End If

                Dim KeyFile As String = CertificadoActivo.ResultKeyFile
                Dim CFD_DatosPDF As String = String.Format("{0}\CFD_DatosPDF.txt", TempPath)
                Dim CadenaOriginal As String
                Dim rCFD As CFDLib.Entities.CfdEntity
                ' Versions 1.1 and 3.2 use CFD3, 3.3 uses CFD33, which also receives the
                ' production flag, and every other version, such as 1.0 and 2.2, uses the base CFD
                ' generator. All of them write PDF data to CFD_DatosPDF.txt under TempPath.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.v11, CLS_GeneralConfigInfo.eCFDVersion.v32
                        rCFD = New CFDLib.CFD3().GeneraFacturaEx(m_Certificado,
                                                                 m_Folios,
                                                                 Comprobante,
                                                                 KeyFile,
                                                                 CFD_DatosPDF,
                                                                 m_ConfiguracionInfo)
                    Case CLS_GeneralConfigInfo.eCFDVersion.v33
                        rCFD = New CFDLib.CFD33().GeneraFacturaEx(m_Certificado,
                                                            m_Folios,
                                                            Comprobante,
                                                            KeyFile,
                                                            CFD_DatosPDF,
                                                            m_ConfiguracionInfo,
                                                            MOD_General.gGeneralConfig.CFDIEnProduccion)

                    Case Else
                        rCFD = New CFDLib.CFD().GeneraFacturaEx(m_Certificado,
                                                                m_Folios,
                                                                Comprobante,
                                                                KeyFile,
                                                                CFD_DatosPDF,
                                                                m_ConfiguracionInfo)
                End Select

                If rCFD Is Nothing Then Throw New Exception("Error al generar el comprobante")
                ' The generated XML is passed through GetXMLWithFakeTimbre before it is stored, so
                ' the returned XML is what that method produces, not the raw generator output.
                rCFD.CFDXML = Cfd3.GetXMLWithFakeTimbre(rCFD.CFDXML)
                rCFD.Fecha = CDate(Comprobante.Fecha)
                ' Any text before the XML declaration is dropped. For example, if "<?xml" starts
                ' at index 3, the first three characters are removed. An index of 0 or -1 leaves
                ' the string unchanged.
                Dim iXML As Integer = rCFD.CFDXML.IndexOf("<?xml")
                If iXML > 0 Then
                    rCFD.CFDXML = rCFD.CFDXML.Substring(iXML, rCFD.CFDXML.Length - iXML)
                End If

                'CFDAddendaDetallista
                GetAddendaToCfd(rCFD, OperacionInfo, AddendaInfo)

                If rCFD IsNot Nothing Then
                    ' A fresh instance replaces the one created at the start. The book id and
                    ' series id come from the series, not from the operation, and the invoice date
                    ' and receiver come from the comprobante object, not from the operation.
                    ComprobanteInfo = New CLS_ComprobanteInfo
                    With ComprobanteInfo
                        .CertificateSerialNumber = rCFD.NoCertificado
                        .CFDXML = rCFD.CFDXML.Trim
                        .DigitalSeal = rCFD.Sello
                        .FolioApprovalNumber = rCFD.ApprovalNumber
                        .FolioApprovalYear = rCFD.ApprovalYear
                        .FolioSeries = rCFD.Serie
                        .FolioNumber = rCFD.Folio
                        .OriginalString = rCFD.CadenaOriginal
                        .Version = rCFD.Version
                        .InvoiceDate = Comprobante.Fecha
                        .ReceptorRfc = Comprobante.Receptor.Rfc
                        .ReceptorName = Comprobante.Receptor.Nombre
                        .Email = OperacionInfo.Receptor.Email
                        .IsCancelled = False
                        .IsSent = False
                        .OperationType = OperacionInfo.TipoComprobante.Id
                        .OperationBookId = m_Serie.BookId
                        .OperationId = OperacionInfo.Id
                        .SerieId = m_Serie.Id
                        .Impresiones = OperacionInfo.Impresiones
                    End With
                Else
                    Throw New Exception("Error al generar el comprobante")
                End If
            Else
                Throw New Exception("No puede localizarse la serie del comprobante a facturar.")
            End If
        End If

        Return ComprobanteInfo

    End Function

    ''' <summary>
    ''' Looks up the stored addenda for the operation's receiver RFC by passing a new
    ''' CLS_AddendaInfo carrying only that RFC to GetAddenda. It applies the result to the given CFD
    ''' through GetAddendaToCfd and returns the addenda that GetAddenda produced.
    ''' </summary>
    Private Function GetAddendaFake(ByVal pCfd As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo

        Dim oAddenda As CLS_AddendaInfo
        Try
            Dim _AddendaInfo As New CLS_AddendaInfo
            oAddenda = _AddendaInfo
            oAddenda.Rfc = OperacionInfo.Receptor.Rfc

            Dim _Addenda As CLS_AddendaInfo = (New CLS_AddendaBAL With {.ConnectionString = ConnectionString}).GetAddenda(oAddenda)
            oAddenda = _Addenda
            GetAddendaToCfd(pCfd, OperacionInfo, oAddenda)
            Return oAddenda

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
