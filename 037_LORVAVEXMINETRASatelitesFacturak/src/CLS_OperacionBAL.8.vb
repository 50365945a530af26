Option Strict Off

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Partial Public Class CLS_OperacionBAL


#Region "CFD"

    ''' <summary>
    ''' Appends each detail line's comma-separated customs references, dates and offices to the
    ''' receipt, matching entries by position.
    ''' </summary>
    Public Function InfoAduanaInBookCFDs(m_ComprobanteInfo As CLS_ComprobanteInfo,
                                         OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
        Try
            Dim ContD As Integer = 0
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer

            For Each OperacionDetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                ' Lines with a blank Pedimento are skipped entirely, together with their dates
                ' and customs offices.
                If Not String.IsNullOrEmpty(OperacionDetalleInfo.Pedimento.ToString.Trim()) Then
                    Dim m As Array = Split(OperacionDetalleInfo.Pedimento, ",")
                    Dim n As Array = Split(OperacionDetalleInfo.FhaPedimento, ",")
                    Dim o As Array = Split(OperacionDetalleInfo.AduanaPedimento, ",")
                    i = 0
                    ' Positions are driven by the Pedimento list only. Dates or customs
                    ' entries beyond its length are dropped: Pedimento "A" with dates "d1,d2"
                    ' yields only "d1".
                    For j = 0 To m.Length - 1
                        If Not m Is Nothing Then
                            If m.Length > 0 Then
                                If m.Length > j Then
                                    If Not String.IsNullOrEmpty(m(j).ToString.Trim()) Then
                                        ' ContD counts visited positions across all detail
                                        ' lines, not values appended, so every value after the
                                        ' very first position is prefixed with a comma.
                                        ' Example: line one "A,B" and line two "C" give
                                        ' "A,B,C".
                                        m_ComprobanteInfo.Pedimento = m_ComprobanteInfo.Pedimento & IIf(ContD > 0, "," & m(j).ToString.Trim(), m(j).ToString.Trim())
                                    End If
                                End If
                            End If
                        End If
                        If Not n Is Nothing Then
                            If n.Length > 0 Then
                                If n.Length > j Then
                                    If Not String.IsNullOrEmpty(n(j).ToString.Trim()) Then
                                        m_ComprobanteInfo.FechaPedimento = m_ComprobanteInfo.FechaPedimento & IIf(ContD > 0, "," & n(j).ToString.Trim(), n(j).ToString.Trim())
                                    End If
                                End If
                            End If
                        End If
                        If Not o Is Nothing Then
                            If o.Length > 0 Then
                                If o.Length > j Then
                                    If Not String.IsNullOrEmpty(o(j).ToString.Trim()) Then
                                        m_ComprobanteInfo.Aduana = m_ComprobanteInfo.Aduana & IIf(ContD > 0, "," & o(j).ToString.Trim(), o(j).ToString.Trim())
                                    End If
                                End If
                            End If
                        End If
                        ' This increments even when all three entries at this position were
                        ' blank.
                        ContD = ContD + 1
                    Next
                End If
            Next
            Return m_ComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds an unsigned preview with placeholder issuer RFC, name and certificate serial,
    ''' plus a fake stamp. Throws when company data, series, a valid prefactura or an active
    ''' certificate is missing.
    ''' </summary>
    Public Function GetFakeComprobante(ByVal OperacionInfo As CLS_OperacionInfo,
                                       ByVal AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo
        Dim ComprobanteInfo As New CLS_ComprobanteInfo
        Dim CompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
        Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()

        If CompaniaInfo Is Nothing Then
            Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
        End If

        ' The shared configuration is loaded once and reused. Later unqualified gGeneralConfig
        ' references read this same value.
        If MOD_General.gGeneralConfig Is Nothing Then
            Dim ConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}
            MOD_General.gGeneralConfig = ConfigBAL.LoadGeneralConfiguracion
        End If

        ' The receipt is late-bound as Object, so the property sets below rely on Option
        ' Strict Off and fail only at run time.
        Dim ComprobanteInfoCfd As Object = If(MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDv33,
                               Convert2Comprobante33(OperacionInfo, CompaniaInfo, AddendaInfo),
                              Convert2Comprobante(OperacionInfo, CompaniaInfo, AddendaInfo))

        Dim CFD3 As New CFDLib.CFD3
        Dim NewCFDInfo As CFDLib.Entities.CfdEntity
        Dim CertificadoCFD As CFDLib.Entities.CertificadoEntity
        Dim FolioCFD As CFDLib.Entities.FoliosEntity
        Dim CFDObject As CFDLib.CFD = New CFDLib.CFD
        Dim TrasladoCFD As CFDLib.Entities.TrasladoEntity = New CFDLib.Entities.TrasladoEntity

        Dim Configuracion As New CFDLib.Entities.ConfiguracionEntity With {
            .CantidadDecimalesEnCFD = gGeneralConfig.NoDecimalesCFD,
            .SellarComprobante = False
        }
        ' This overrides the False set just above, so the generator always receives sealing
        ' enabled and needs the restored key file.
        Configuracion.SellarComprobante = True
        ' Versions not listed keep whatever Version the conversion set.
        Select Case gGeneralConfig.CFDVersion
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDv20
                ComprobanteInfoCfd.Version = "2.0"
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDv30
                ComprobanteInfoCfd.Version = "3.0"
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDv22
                ComprobanteInfoCfd.Version = "2.2"
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDv32
                ComprobanteInfoCfd.Version = "3.2"
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDv33
                ComprobanteInfoCfd.Version = "3.3"
        End Select

        Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}
        Dim SerieInfo As CLS_SerieInfo

        ' An explicit Serie on the operation wins over the lookup by FolioSerie.
        If OperacionInfo.Serie Is Nothing Then
            SerieInfo = SerieBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)
        Else
            SerieInfo = OperacionInfo.Serie
        End If

        If OperacionInfo.TipoComprobante Is Nothing Then
            Throw New Exception("No se ha especificado TIPO de OPERACION.")
        Else
            If Not SerieInfo Is Nothing Then
                Dim OperacionBAL As New CLS_OperacionBAL
                If Not OperacionBAL.EsPrefacturaValida(OperacionInfo) Then
                    Throw New Exception("No es posible generar el CFD debido a que su prefactura es inválida.")
                End If
                ' The approval and active checks apply only to versions other than 3.3. For
                ' 3.3 an inactive or unapproved series still produces a preview.
                If (Not SerieInfo.Active Or SerieInfo.ApprovalNumber <= 0 Or
                    SerieInfo.ApprovalYear <= 0) And
                    Not MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDv33 Then
                    Throw New Exception(String.Format("La serie indicada [{0}] no es una serie valida", SerieInfo.Serie))
                End If
                ' For example, NextFolio 101 with LastFolio 100 throws here. For 3.3 this
                ' range is not enforced.
                If SerieInfo.NextFolio > SerieInfo.LastFolio And
                    Not MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDv33 Then
                    Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieInfo.Serie))
                End If
            Else
                Throw New Exception("No se ha especificado [SERIE] para la factura.")
            End If
        End If

        Dim CertificadoBAL As New CLS_CertificadoBAL With {
            .ConnectionString = Me.ConnectionString,
            .TempPath = Me.TempPath
        }

        ' The certificate is chosen by the invoice date, not by the current date.
        Dim CertificadoInfo As CLS_CertificadoInfo =
            CertificadoBAL.GetCertificadoActivo(OperacionInfo.InvoiceDate)

        If CertificadoInfo Is Nothing Then
            Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
        End If

        ' The restored key file path becomes KeyFile below.
        CertificadoInfo.ResultKeyFile = CertificadoBAL.RestoreCertificadoFileFromDb(CertificadoInfo)

        CertificadoCFD = New CFDLib.Entities.CertificadoEntity With {
            .Active = CertificadoInfo.Active,
            .Data = CertificadoInfo.Data,
            .SerialNumber = ("ESTO ES UNA PREFACTURA"),
            .ValidFrom = CertificadoInfo.ValidFrom,
            .ValidTo = CertificadoInfo.ValidTo,
            .PrivateKeyLength = CertificadoInfo.PrivateKeyLength
        }

        ' The folio is fixed at 9999 instead of SerieInfo.NextFolio, so the preview's folio
        ' never reflects the series' next folio.
        FolioCFD = New CFDLib.Entities.FoliosEntity With {
            .ApprovalNumber = SerieInfo.ApprovalNumber,
            .ApprovalYear = SerieInfo.ApprovalYear,
            .FirstFolio = SerieInfo.FirstFolio,
            .LastFolio = SerieInfo.LastFolio,
            .NextFolio = 9999,
            .Rfc = SerieInfo.Rfc,
            .SerialKey = SerieInfo.SerialKey,
            .Serie = SerieInfo.Serie
        }

        ' Other TipoCfd values keep the type set by the conversion.
        Select Case OperacionInfo.TipoComprobante.TipoCfd
            Case TypeCFD.Ingreso
                ComprobanteInfoCfd.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Ingreso
            Case TypeCFD.Egreso
                ComprobanteInfoCfd.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Egreso
            Case TypeCFD.Traslado
                ComprobanteInfoCfd.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Traslado
        End Select

        ComprobanteInfoCfd.Emisor.RFC = "PREFACTURA"
        ComprobanteInfoCfd.Emisor.RegimenFiscal = gGeneralConfig.RegimenFiscal.ToString.Trim()
        ComprobanteInfoCfd.Emisor.Nombre = ("ESTO ES UNA PREFACTURA")

        If Not AddendaInfo Is Nothing Then
            If AddendaInfo.AddendaComplemento = 1 Then
                Dim AddendaBAL As New CLS_AddendaBAL With {.ConnectionString = Me.ConnectionString}
                Dim dtAddenda As New DataTable
                dtAddenda = AddendaBAL.GetAddendaDocumentIdTable(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)

                ComprobanteInfoCfd.ComplementoDetallista = New CFDLib.Entities.ComplementoDetallistaEntity()
                With ComprobanteInfoCfd.ComplementoDetallista
                    ' Only the first row is used, so the table must hold at least one row or
                    ' this throws.
                    .documentStructureVersion = dtAddenda.Rows(0).Item("DSVersion").ToString
                    .referenceIdentification = dtAddenda.Rows(0).Item("OIRIdentification").ToString
                    .referenceDate = dtAddenda.Rows(0).Item("OIRDate").ToString
                    .glnBuyer = dtAddenda.Rows(0).Item("BGLN").ToString
                    .glnOfSeller = dtAddenda.Rows(0).Item("SGLN").ToString
                    .alternatePartyIdentification = dtAddenda.Rows(0).Item("SAlternatePartyIdentification").ToString
                    .amountTotalAmount = dtAddenda.Rows(0).Item("TAAmount").ToString
                    .specialServicesTypeOfTotalAllowanceCharge = dtAddenda.Rows(0).Item("SSType").ToString
                    .amountOfTotalAllowanceCharge = dtAddenda.Rows(0).Item("SSTAmount").ToString
                End With
            End If
        End If

        Dim KeyFile, OutFile, OriginalNode As String
        Dim iPos As Integer
        With CertificadoInfo
            KeyFile = .ResultKeyFile
            ' Every call writes the same file name under TempPath, so previews sharing a
            ' TempPath overwrite each other's output.
            OutFile = String.Format("{0}\factura.xml", TempPath)
        End With

        Select Case MOD_General.gGeneralConfig.CFDVersion
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDv30, CLS_GeneralConfigInfo.eCFDVersion.CFDv32
                Dim CFDv3 As New CFDLib.CFD3
                NewCFDInfo = CFDv3.GeneraFacturaEx(CertificadoCFD, FolioCFD, ComprobanteInfoCfd, KeyFile, OutFile, Configuracion)
            Case CLS_GeneralConfigInfo.eCFDVersion.CFDv33
                Dim cfd33 As New CFDLib.CFD33
                NewCFDInfo = cfd33.GeneraFacturaEx(CertificadoCFD, FolioCFD, ComprobanteInfoCfd, KeyFile, OutFile, Configuracion, gGeneralConfig.CFDIEnProduccion)

            Case Else
                Dim CFD As New CFDLib.CFD
                NewCFDInfo = CFD.GeneraFacturaEx(CertificadoCFD, FolioCFD, ComprobanteInfoCfd, KeyFile, OutFile, Configuracion)

        End Select

        ' The trailing Or True makes this condition always hold, so every preview gets the
        ' fake stamp whatever the configured version.
        If (MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDv30 OrElse
            MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDv32) Or True Then
            NewCFDInfo.CFDXML = CFD3.GetXMLWithFakeTimbre(NewCFDInfo.CFDXML)
        End If
        NewCFDInfo.Fecha = ComprobanteInfoCfd.Fecha
        ' Drops leading characters before the first "<". When there is no "<" (-1) or it is
        ' already first (0), nothing changes.
        iPos = NewCFDInfo.CFDXML.IndexOf("<")
        If iPos > 0 Then
            NewCFDInfo.CFDXML = NewCFDInfo.CFDXML.Substring(iPos, NewCFDInfo.CFDXML.Length - iPos)
        End If

        ' The addenda is merged after the fake stamp and trimming, so it goes into the final
        ' preview XML.
        GetAddendaToCfd(NewCFDInfo, OperacionInfo, AddendaInfo)

        If Not NewCFDInfo Is Nothing Then
            ComprobanteInfo = New CLS_ComprobanteInfo

            With ComprobanteInfo
                .CertificateSerialNumber = NewCFDInfo.NoCertificado
                .CFDXML = NewCFDInfo.CFDXML.Trim()
                .DigitalSeal = NewCFDInfo.Sello
                .FolioApprovalNumber = NewCFDInfo.ApprovalNumber
                .FolioApprovalYear = NewCFDInfo.ApprovalYear
                .FolioSeries = NewCFDInfo.Serie
                .FolioNumber = NewCFDInfo.Folio
                .OriginalString = NewCFDInfo.CadenaOriginal
                .Version = NewCFDInfo.Version
                .InvoiceDate = ComprobanteInfoCfd.Fecha
                .ReceptorRfc = ComprobanteInfoCfd.Receptor.RFC
                .ReceptorName = ComprobanteInfoCfd.Receptor.Nombre
                .Email = OperacionInfo.Receptor.Email
                .IsCancelled = False
                .IsSent = False
                .OperationType = OperacionInfo.TipoComprobante.Id

                ' The book id comes from the series, not from the operation.
                .OperationBookId = SerieInfo.BookId
                .OperationId = OperacionInfo.Id
                .SerieId = SerieInfo.Id
                .Impresiones = OperacionInfo.Impresiones
            End With

            Return ComprobanteInfo
        Else
            Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
        End If
    End Function

    ''' <summary>
    ''' Looks up the addenda by the receptor's RFC and merges it into CfdInfo. The return value
    ''' is always Nothing.
    ''' </summary>
    Private Function GetAddendaToCfd(ByVal CfdInfo As CFDLib.Entities.CfdEntity,
                                     ByVal OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
        Dim AddendaToCfd As CLS_AddendaInfo = Nothing
        Try
            Dim AddendaInfo As New CLS_AddendaInfo With {
                .Rfc = OperacionInfo.Receptor.Rfc
            }
            Dim AddendaBAL As New CLS_AddendaBAL
            AddendaInfo = AddendaBAL.GetAddenda(AddendaInfo)

            ' CfdInfo is a CfdEntity, so this resolves to the public three-argument overload,
            ' not to this method.
            GetAddendaToCfd(CfdInfo, OperacionInfo, AddendaInfo)

        Catch ex As Exception
            Throw ex
        End Try
        Return AddendaToCfd
    End Function

    ''' <summary>
    ''' Wraps the receipt in a CfdEntity for merging and copies back only the resulting XML;
    ''' every other receipt field is left untouched. Always returns Nothing, and throws when
    ''' ComprobanteInfo is Nothing.
    ''' </summary>
    Public Function GetAddendaToCfd(ByVal ComprobanteInfo As CLS_ComprobanteInfo,
                                    ByVal OperacionInfo As CLS_OperacionInfo,
                                    ByVal AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
        Dim AddendaToCfd As CLS_AddendaInfo = Nothing
        Try
            If Not ComprobanteInfo Is Nothing Then
                Dim CfdInfo As New CFDLib.Entities.CfdEntity

                With CfdInfo
                    .Version = ComprobanteInfo.Version
                    .NoCertificado = ComprobanteInfo.CertificateSerialNumber
                    .ApprovalNumber = ComprobanteInfo.FolioApprovalNumber
                    .ApprovalYear = ComprobanteInfo.FolioApprovalYear
                    .Serie = ComprobanteInfo.FolioSeries
                    .Folio = ComprobanteInfo.FolioNumber
                    .Fecha = ComprobanteInfo.InvoiceDate
                    .CadenaOriginal = ComprobanteInfo.OriginalString
                    .CFDXML = ComprobanteInfo.CFDXML
                End With

                GetAddendaToCfd(CfdInfo, OperacionInfo, AddendaInfo)

                ComprobanteInfo.CFDXML = CfdInfo.CFDXML
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return AddendaToCfd
    End Function

    ''' <summary>
    ''' Returns the applied AddendaInfo, or Nothing when no addenda qualifies. When AddendaInfo
    ''' is Nothing, it is looked up by the receptor's RFC.
    ''' </summary>
    Public Function GetAddendaToCfd(ByVal CfdInfo As CFDLib.Entities.CfdEntity,
                                    ByVal OperacionInfo As CLS_OperacionInfo,
                                    ByVal AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
        Dim AddendaToCfd As CLS_AddendaInfo = Nothing
        Try
            Dim AddendaBAL As New CLS_AddendaBAL With {
                .ConnectionString = Me.ConnectionString,
                .TempPath = Me.TempPath
            }

            If AddendaInfo Is Nothing Then
                AddendaInfo = New CLS_AddendaInfo With {
                    .Rfc = OperacionInfo.Receptor.Rfc
                }
                AddendaInfo = AddendaBAL.GetAddenda(AddendaInfo)
            End If

            ' The addenda is applied only when one was found and either it has no addenda book
            ' (0), or a document exists for this operation in that book. A negative
            ' AddendaBookId never applies.
            If Not AddendaInfo Is Nothing AndAlso
               (AddendaInfo.AddendaBookId = 0 OrElse (AddendaInfo.AddendaBookId > 0 AndAlso
               AddendaBAL.GetAddendaDocumentId(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId) <> 0)) Then

                ' Anything before the first "<" is cut so the merge starts at markup. An iPos
                ' of 0 or -1 leaves the text unchanged.
                Dim iPos As Integer = CfdInfo.CFDXML.IndexOf("<")
                If iPos > 0 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Substring(iPos, CfdInfo.CFDXML.Length - iPos)
                End If

                Dim AddendaTypeBAL As New CLS_AddendaTypeBAL
                ' The type is looked up even when AddendaType is zero; its Code is read only
                ' for positive types.
                Dim AddendaTypeInfo As CLS_AddendaTypeInfo = AddendaTypeBAL.GetAddendaType(AddendaInfo.AddendaType)
                AddendaInfo.Addenda = AddendaBAL.GetAddendaFromFile(AddendaInfo)

                ' A type of zero or less, or a code not listed below, falls back to the
                ' generic parse and merge.
                If AddendaInfo.AddendaType > 0 Then
                    Select Case AddendaTypeInfo.Code
                        Case "AHMSA"
                            Dim AddendaAHMSABAL As New BusinessLayer.Addendas.CLS_AddendaAHMSABAL

                            AddendaAHMSABAL.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                            AddendaAHMSABAL.MergeCfdAndAddenda(CfdInfo, AddendaInfo)

                        Case "Santander"
                            Dim AddendaSantanderBAL As New BusinessLayer.Addendas.CLS_AddendaSantanderBAL

                            AddendaSantanderBAL.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                            AddendaSantanderBAL.MergeCfdAndAddenda(CfdInfo, AddendaInfo)

                        Case "Ralteno"
                            Dim AddendaRaltenoBAL As New BusinessLayer.Addendas.CLS_AddendaRaltenoBAL

                            AddendaRaltenoBAL.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                            AddendaRaltenoBAL.MergeCfdAndAddenda(CfdInfo, AddendaInfo)

                        Case Else
                            AddendaBAL.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                            AddendaBAL.MergeCfdAndAddenda(CfdInfo, AddendaInfo)

                    End Select
                Else
                    AddendaBAL.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                    AddendaBAL.MergeCfdAndAddenda(CfdInfo, AddendaInfo)
                End If

                AddendaToCfd = AddendaInfo
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return AddendaToCfd
    End Function

#End Region

End Class
