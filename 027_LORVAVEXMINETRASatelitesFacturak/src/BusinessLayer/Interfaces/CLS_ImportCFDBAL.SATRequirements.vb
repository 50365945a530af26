' Runs each imported invoice row through a fixed series of numbered checks and records each
' stage's outcome on the row through SetVerificationStatus. For each row, the XML is loaded, its
' type and header values are read, and the emitter and receiver RFCs are taken. CFDI types are
' then checked against the SAT status service, followed by the certificate, the folio ranges, the
' digital seal, the RFC blacklist service and, for payments, the payment amount. When
' ValidarSoloEnSAT is True and the SAT finds the document, the local stages 2 to 5 and the
' comprobante load are skipped. Temporary files keyed by a per-row UniqueId pass data between
' stages and are deleted at the end of each row.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Errors
Imports LORVAVEX.MINETRA.CoreFoundation.Tools
Imports LORVAVEX.MINETRA.CoreFoundation.Configuration
Imports LORVAVEX.MINETRA.CoreFoundation.Connections

Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccessLayer
Imports LORVAVEX.EVRERA.BusinessLayer.Tools
Imports LORVAVEX.EVRERA.BusinessLayer.Enumerations
Imports LORVAVEX.EVRERA.Data

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Enumerations

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL

#Region "Class Variables"

    Private d As Boolean

#End Region

#Region "Validate SAT Reuirements"

    ''' <summary>
    ''' Returns True whenever no exception escapes. Per-row failures do not change the return value;
    ''' they are stored on the row as stage statuses, and the final stage 777 summarises them
    ''' through ErrorStatus. If the table is null or empty, or lacks the XML file column, the loop
    ''' and the progress reset are skipped entirely.
    ''' </summary>
    Public Function ValidateSATRequirements() As Boolean

        Dim Row As System.Data.DataRow
        Dim Result As String
        Dim ErrorStatus As Boolean
        Dim PathName As String
        Dim FileName As String

        Dim Randomnumber As Integer
        Dim UniqueId As String
        Dim XMLFilePath As String

        Try

            If ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDXMLTable.Rows.Count > 0 AndAlso ImportCFDXMLTable.Columns.Contains(ConstantsXML.XMLFileCol) Then

                Dim CurrentCount As Integer = 0

                ' Each row's share of the progress bar is 100 divided by the row count, rounded to
                ' Integer. For example, 3 rows give 33.33, which rounds to 33, so the bar reads
                ' 33, 66 and 99. With more than 200 rows the share rounds to 0.
                Dim IndividualCount As Integer = 100 / ImportCFDXMLTable.Rows.Count()

                Me.ProgressTable.Rows(0).Item(ConstantsXML.CurrentText) = CurrentCount
                Me.ProgressTable.Rows(0).Item(ConstantsXML.BarOne) = CurrentCount

                ' Every step inside the loop has its own Try, so a failing stage marks the row and
                ' sets ErrorStatus but the remaining stages still run for that row.
                For Each Row In ImportCFDXMLTable.Rows

                    FileName = String.Empty

                    ' When the row already carries XML text in XMLNote1, that text is cleaned and
                    ' written to a temp file named after the row Key. PathName then points at this
                    ' file, so LoadComprobante and GetOriginalString can read it from disk like an
                    ' imported file.
                    If Row.Table.Columns.Contains(ConstantsXML.XMLNote1) AndAlso Not String.IsNullOrEmpty(Row(ConstantsXML.XMLNote1).ToString()) Then

                        FileName = String.Format("{0}", Row(ConstantsXML.Key))

                        CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, FileName), EliminaCaracteresEspeciales(Row(ConstantsXML.XMLNote1).ToString()))

                        PathName = Path.Combine(TempPath, FileName)

                    Else

                        PathName = CStr(Row(ConstantsXML.PathCol))

                    End If

                    'Para las validaciones

                    ErrorStatus = False
                    ' ErrorStatus and Result are reset for each row because the final stage-777
                    ' status reads both.
                    Result = String.Empty

                    Dim Reader As System.Xml.XmlDocument = New System.Xml.XmlDocument()
                    Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()

                    Dim TipoDeComprobante As String = String.Empty
                    Dim Fecha As DateTime
                    Dim Certificado As String = String.Empty
                    Dim SelloDigital As String = String.Empty
                    Dim NoCertificado As String = String.Empty
                    Dim RFCEmisor As String = String.Empty
                    Dim RFCReceptor As String = String.Empty
                    Dim NoAprobacion As String = String.Empty
                    Dim AnoAprobacion As String = String.Empty
                    Dim Serie As String = String.Empty
                    Dim Folio As String = String.Empty

                    Dim ExistEnSAT As Boolean = False

                    Dim PlaceError As String = String.Empty

                    ' Random.Next excludes its upper bound, so the suffix is 1 to 9998. UniqueId
                    ' is the current date as ddMMyy, a dash and that number, and it names this
                    ' row's temp files.
                    Randomnumber = New Random().Next(1, 9999)
                    UniqueId = String.Format("{0}-{1}", Format(Now, "ddMMyy"), Randomnumber)

                    ' This path keeps the UniqueId from before the RFC prefix is added at the RFC
                    ' step. It holds the certificate text written in stage 3 and is passed to
                    ' ValidateCertificate and ValidateData.
                    XMLFilePath = System.IO.Path.Combine(TempPath, String.Format("ImportKey-{0}.xml", UniqueId))

                    ' Stage 0 is marked as passed before any check runs.
                    SetVerificationStatus(Row, 0, True, String.Empty)

                    Dim XMLString1 As String = String.Empty
                    Dim ErrorMessageLoad As String = String.Empty

                    Try

                        ' If the path exists, XMLNote1 is replaced by the file's content read
                        ' through GetXMLString, including a temp file just written from the note
                        ' itself. A non-empty load message aborts stage 1 through the catch below.
                        If File.Exists(PathName) Then
                            Row(ConstantsXML.XMLNote1) = CLS_Xml.GetXMLString(PathName, ErrorMessageLoad)

                            If Not String.IsNullOrEmpty(ErrorMessageLoad) Then
                                Throw New Exception(ErrorMessageLoad)
                            End If
                        End If

                        ' LoadXml throws on malformed XML, which the catch below records as a
                        ' stage-1 failure.
                        Reader.LoadXml(Row(ConstantsXML.XMLNote1).ToString())

                        If Reader IsNot Nothing Then

                            TipoDeComprobante = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.Tipode)
                            Row(ConstantsXML.TipodeCol) = TipoDeComprobante
                            Certificado = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.Folio)
                            NoCertificado = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.NAprobacion)
                            ' Fecha is assigned from a string attribute, so an unparseable value
                            ' throws here and fails stage 1. If stage 1 fails before this line,
                            ' Fecha stays at DateTime.MinValue, which passes under every date
                            ' cutoff in the later stages.
                            Fecha = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.OrgFechaHora)
                            SelloDigital = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.DigestValue)
                            Serie = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.ImpTotal)
                            Folio = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.NoCertificado)
                            NoAprobacion = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.ServicioId)
                            AnoAprobacion = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.NoAprobacionP)
                            ' The emitter and receiver nodes are chosen by document type: the CFD
                            ' node names are used for the two CFD types, and the CFDI node names
                            ' for every other type.
                            RFCEmisor = FacturaHandler.GetAttributeFromNode(Reader, IIf(TipoDeComprobante = ConstantsXML.TipoFacturaCFD OrElse TipoDeComprobante = ConstantsXML.TipoNotaCFD, ConstantsXML.NodoEmisorCFD, ConstantsXML.NodoEmisorCFDI), ConstantsXML.AtributoRFC)
                            RFCReceptor = FacturaHandler.GetAttributeFromNode(Reader, IIf(TipoDeComprobante = ConstantsXML.TipoFacturaCFD OrElse TipoDeComprobante = ConstantsXML.TipoNotaCFD, ConstantsXML.NodoReceptorCFD, ConstantsXML.NodoReceptorCFDI), ConstantsXML.AtributoRFC)

                            ' When the type-based lookup finds no emitter RFC, the CFD emitter
                            ' node is tried as a fallback.
                            If String.IsNullOrEmpty(RFCEmisor) Then
                                RFCEmisor = FacturaHandler.GetAttributeFromNode(Reader, ConstantsXML.NodoEmisorCFD, ConstantsXML.AtributoRFC)

                            End If

                            ' The RFC is prefixed only after XMLFilePath was built, so later names
                            ' that use UniqueId (the OriginalData file and the ImportFileFormat
                            ' file) include the RFC. If stage 1 fails before this line, those
                            ' names lack the RFC.
                            UniqueId = RFCEmisor + UniqueId

                            PlaceError = FacturaHandler.GetDocumentAttribute(Reader, ConstantsXML.PlaceError)

                            ' Any type outside the five listed values throws ErrorValid4bis, so
                            ' the SAT check and the rest of stage 1 are skipped and stage 1 is
                            ' marked failed.
                            Select Case TipoDeComprobante
                                Case ConstantsXML.TipoFacturaCFD
                                    TcFacturas.ImportarFacturaCFD()
                                Case ConstantsXML.TipoNotaCFD
                                    TcFacturas.ImportarNotaCFD()
                                Case ConstantsXML.TipoFactura
                                    TcFacturas.ImportarFactura()
                                Case ConstantsXML.TipoNota
                                    TcFacturas.ImportarNota()
                                Case ConstantsXML.TipoPago
                                    TcFacturas.ImportarPago()
                                Case Else
                                    Throw New Exception(ConstantsXML.ErrorValid4bis)
                            End Select

                            Dim CLS_ComprobanteBAL As New CLS_ComprobanteBAL

                            Dim ErrorMessageEx As String = String.Empty

                            ' XMLString1 is the XML text with the approval section cut out, and it
                            ' is later loaded at stage 6. The cut starts at the first NoAprobacion
                            ' and ends at a fixed offset past the last end marker. For example, a
                            ' start of 120 and a last AnoAprobacion at 300 give an end of 309, so
                            ' Remove(120, 189) drops characters 120 to 308.
                            If Row(ConstantsXML.XMLNote1).ToString().Contains(ConstantsXML.NoAprobacion) AndAlso (Row(ConstantsXML.XMLNote1).ToString().Contains(ConstantsXML.AnoAprobacion) OrElse Row(ConstantsXML.XMLNote1).ToString().Contains(ConstantsXML.PlaceError2)) Then
                                Dim IndexNodeNoAprovacion As String = Row(ConstantsXML.XMLNote1).ToString().IndexOf(ConstantsXML.NoAprobacion)

                                Dim IndexNodeComprobante As String

                                If Row(ConstantsXML.XMLNote1).ToString().Contains(ConstantsXML.AnoAprobacion) Then
                                    IndexNodeComprobante = Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.AnoAprobacion) + 9
                                Else
                                    ' If PlaceError2 is not found, or appears only at index 0, the
                                    ' end falls back to the OriginalString marker. IIf evaluates
                                    ' both branches, so both LastIndexOf calls always run.
                                    IndexNodeComprobante = IIf(Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.PlaceError2) > 0,
                                                       Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.PlaceError2) + 10,
                                                       Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.OriginalString) + 9)
                                End If

                                XMLString1 = Row(ConstantsXML.XMLNote1).ToString().Remove(IndexNodeNoAprovacion, IndexNodeComprobante - IndexNodeNoAprovacion)

                            ElseIf Row(ConstantsXML.XMLNote1).ToString().Contains(ConstantsXML.AnoAprobacion2) Then
                                Dim IndexNode As String = Row(ConstantsXML.XMLNote1).ToString().IndexOf(ConstantsXML.AnoAprobacion2)
                                Dim index As String
                                If Row(ConstantsXML.XMLNote1).ToString().Contains(ConstantsXML.AnoAprobacion3) Then
                                    index = Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.AnoAprobacion3) + 14
                                Else
                                    index = IIf(Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.PlaceError2) > 0,
                                                       Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.PlaceError2) + 10,
                                                       Row(ConstantsXML.XMLNote1).ToString().LastIndexOf(ConstantsXML.OriginalString) + 9)
                                End If
                                XMLString1 = Row(ConstantsXML.XMLNote1).ToString().Remove(IndexNode, index - IndexNode)
                            End If


                            ' When neither cut applied, the full XML text is used unchanged.
                            XMLString1 = IIf(XMLString1 = String.Empty, Row(ConstantsXML.XMLNote1).ToString(), XMLString1)


                            If Not String.IsNullOrEmpty(ErrorMessageEx) AndAlso InStr(ErrorMessageEx, ConstantsXML.ErrorRFCX) <= 0 Then
                                Throw New Exception(ErrorMessageEx)
                            End If

                            ' Only the CFDI types (invoice, credit note, payment) are checked
                            ' against the SAT, and the comparison ignores case. CFD documents skip
                            ' this block, so ExistEnSAT stays False for them.
                            If String.Compare(TipoDeComprobante, ConstantsXML.TipoFactura, True) = 0 OrElse String.Compare(TipoDeComprobante, ConstantsXML.TipoNota, True) = 0 OrElse String.Compare(TipoDeComprobante, ConstantsXML.TipoPago, True) = 0 Then
                                Try
                                    ' A failure in loading or handling the comprobante is only
                                    ' logged to a daily text file. The UUID checks that follow
                                    ' then decide whether stage 1 fails.
                                    HandleComprobante(Row, LoadComprobante(PathName, TipoDeComprobante))
                                Catch ex As Exception
                                    CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("LoadXMLComprobante-{0}.txt", Now.ToString("ddMMyy"))), ex.Message & ConstantsXML.Enter & ex.StackTrace)
                                End Try
                                ' An empty or malformed UUID throws outside the inner Try below,
                                ' so it reaches the outer catch and fails stage 1.
                                If String.IsNullOrEmpty(Row(ConstantsXML.UUIDCol).ToString().Trim()) Then
                                    Throw New Exception(ConstantsXML.ErrorValid5)
                                End If

                                If Not Regex.IsMatch(Row(ConstantsXML.UUIDCol).ToString().Trim(), ConstantsXML.UUIDPattern) Then
                                    Throw New Exception(ConstantsXML.ErrorValid6)
                                End If

                                Try
                                    ' The SAT query uses both RFCs, the row Total formatted with
                                    ' Value_Formato, and the trimmed UUID.
                                    Dim VencRFC As String = CLS_ComprobanteBAL.EstatusAnteSAT(RFCEmisor, RFCReceptor,
                                                                             Convert.ToDecimal(Row(ConstantsXML.Total)).ToString(ConstantsXML.Value_Formato),
                                                                             Row(ConstantsXML.UUIDCol).ToString().Trim())
                                    ' ExistEnSAT is set before the status is examined. Only the
                                    ' unrecognised status resets it; cancelled, in-process and
                                    ' not-found leave it True. Not-found does not throw, so it
                                    ' adds to Error_List without setting ErrorStatus; cancelled
                                    ' sets ErrorStatus without throwing.
                                    ExistEnSAT = True
                                    ' The status column is added to the table on first use. It is
                                    ' set to 1 for each queried row and lowered to 0 only for
                                    ' cancelled or in-process results.
                                    If Not Row.Table.Columns.Contains(ConstantsXML.Campo_RFC_Estatus) Then
                                        Row.Table.Columns.Add(ConstantsXML.Campo_RFC_Estatus, GetType(Integer))
                                    End If
                                    Row.Item(ConstantsXML.Campo_RFC_Estatus) = 1

                                    Select Case (VencRFC.ToUpper())
                                        Case ConstantsXML.Cancelado

                                            Row.Item(ConstantsXML.Error_List) &= ConstantsXML.ComprobanteCan
                                            Row.Item(ConstantsXML.Campo_RFC_Estatus) = 0
                                            ErrorStatus = True

                                        Case ConstantsXML.EnProceso

                                            Row.Item(ConstantsXML.Error_List) &= ConstantsXML.ComprobanteProceso
                                            Row.Item(ConstantsXML.Campo_RFC_Estatus) = 0
                                            Throw New Exception()

                                        Case ConstantsXML.NoEncontrado
                                            Row.Item(ConstantsXML.Error_List) &= ConstantsXML.ComprobanteNoEnc

                                        Case Else
                                            Row.Item(ConstantsXML.Error_List) &= ConstantsXML.ComprobanteDesc
                                            ExistEnSAT = False

                                            Throw New Exception()
                                    End Select

                                Catch ex As Exception
                                    ' The bare exceptions thrown above land here, so ErrorStatus
                                    ' is set. Stage 1 is still marked passed further below,
                                    ' because this catch swallows the exception.
                                    CLS_FileAccess.WriteTextFile(Path.Combine(TempPath, String.Format("LoadXMLComprobante-{0}.txt", Now.ToString("ddMMyy"))), ex.Message & ConstantsXML.Enter & ex.StackTrace)
                                    Row.Item(ConstantsXML.Error_List) = Row.Item(ConstantsXML.Error_List)
                                    ErrorStatus = True
                                End Try

                            End If

                            ' ExistEnSAT can only skip the local stages when ValidarSoloEnSAT is
                            ' True; otherwise every document is checked locally.
                            If Me.ValidarSoloEnSAT = False Then
                                ExistEnSAT = False
                            End If
                            SetVerificationStatus(Row, 1, True, String.Empty)
                        Else
                            Throw New Exception(ConstantsXML.ErrorValid7)
                        End If


                    Catch ex As Exception

                        ErrorStatus = True
                        SetVerificationStatus(Row, 1, False, String.Format(ConstantsXML.ErrorValid11, ex.Message))

                    End Try

                    ' XMLExtraction is set when original-string extraction raises an
                    ' XSLTException. Stage 2 still passes, and stage 5 then passes without
                    ' checking the seal.
                    Dim XMLExtraction As Boolean = False

                    Try

                        If Not ExistEnSAT Then
                            ' GetOriginalString receives the RFC-prefixed UniqueId, and stage 5
                            ' reads OriginalData-{UniqueId}.txt with that same value, so both must
                            ' see it unchanged.
                            GetOriginalString(PathName, UniqueId)
                        End If

                        SetVerificationStatus(Row, 2, True, String.Empty)


                    Catch ex As XSLTException

                        SetVerificationStatus(Row, 2, True, String.Empty)

                        XMLExtraction = True


                    Catch ex As Exception
                        ErrorStatus = True
                        SetVerificationStatus(Row, 2, False, String.Format(ConstantsXML.ErrorExtraer))

                    End Try


                    Try

                        If Not ExistEnSAT Then

                            ' When the document carries no certificate, one is fetched by number.
                            ' If the written certificate fails ValidateCertificate, it is fetched
                            ' and rewritten once, and the cached file named by CertFileFormat is
                            ' deleted so that file is not reused.
                            If String.IsNullOrEmpty(Certificado) Then
                                Certificado = GetSelloDigital(NoCertificado)
                            End If

                            If Not String.IsNullOrEmpty(Certificado) Then

                                CLS_FileAccess.WriteTextFile(XMLFilePath, String.Format("{0}{1}", ConstantsXML.Enter, GetSelloDigitaltrimCR(Certificado)))

                                If Not FacturaHandler.ValidateCertificate(XMLFilePath) Then

                                    Certificado = GetSelloDigital(NoCertificado)

                                    CLS_FileAccess.WriteTextFile(XMLFilePath, String.Format("{0}{1}", ConstantsXML.Enter, GetSelloDigitaltrimCR(Certificado)))

                                    If File.Exists(Path.Combine(TempPath, String.Format(ConstantsXML.CertFileFormat, NoCertificado))) Then

                                        File.Delete(Path.Combine(TempPath, String.Format(ConstantsXML.CertFileFormat, NoCertificado)))
                                    End If
                                End If

                                Dim CLS_CertificadoBAL As New CLS_CertificadoBAL
                                Dim ErrorMessageCert As String = String.Empty

                                If Not String.IsNullOrEmpty(ErrorMessageCert) Then
                                    Throw New Exception(ErrorMessageCert)
                                End If

                            Else
                                ' A certificate that is still empty after the lookup fails stage 3
                                ' with ErrorValid8.
                                Throw New Exception(ConstantsXML.ErrorValid8)
                            End If
                        End If

                        SetVerificationStatus(Row, 3, True, String.Empty)

                    Catch ex As Exception
                        ErrorStatus = True

                        SetVerificationStatus(Row, 3, False, String.Format(ConstantsXML.ErrorValid10))

                    End Try

                    Try

                        If Not ExistEnSAT Then

                            ' Folio ranges are checked only for the two CFD types. CInt(Folio)
                            ' throws on an empty or non-numeric folio, which fails stage 4 with
                            ' that message.
                            If String.Compare(TipoDeComprobante, ConstantsXML.TipoFacturaCFD, True) = 0 OrElse String.Compare(TipoDeComprobante, ConstantsXML.TipoNotaCFD, True) = 0 Then
                                Dim CLS_SerieBAL As New CLS_SerieBAL
                                Dim FoliosError As String = CLS_SerieBAL.FoliosAreValidForSAT(RFCEmisor, NoAprobacion, AnoAprobacion, Serie, CInt(Folio))
                                If Not String.IsNullOrEmpty(FoliosError) Then
                                    Throw New Exception(FoliosError)
                                End If

                            End If

                        End If

                        SetVerificationStatus(Row, 4, True, String.Empty)

                    Catch ex As Exception
                        ErrorStatus = True
                        SetVerificationStatus(Row, 4, False, String.Format(ConstantsXML.ErrorValid12, ex.Message))

                    End Try


                    Dim OriginalString As Object

                    Try

                        If Not ExistEnSAT Then

                            ' When extraction hit an XSLT error, stage 5 is marked passed and Exit
                            ' Try leaves the block, skipping the seal check.
                            If XMLExtraction Then
                                SetVerificationStatus(Row, 5, True, String.Empty)
                                Exit Try
                            End If

                            If Not String.IsNullOrEmpty(SelloDigital) Then
                                ' The original string is read with the encoding named by
                                ' ConstantsXML.Header. Validation is tried up to three times, on
                                ' the raw text and then on two character-replaced variants, and
                                ' each retry runs only while Result is still empty.
                                OriginalString = ReadTextFile(Path.Combine(TempPath, String.Format("OriginalData-{0}.txt", UniqueId)), System.Text.Encoding.GetEncoding(ConstantsXML.Header))

                                Result = FacturaHandler.ValidateData(XMLFilePath, OriginalString, GetSelloDigitaltrimCR(SelloDigital))

                                If String.IsNullOrEmpty(Result) Then

                                    Result += FacturaHandler.ValidateData(XMLFilePath, ReplaceSpecialCharacters(CStr(OriginalString)), GetSelloDigitaltrimCR(SelloDigital))

                                End If

                                If String.IsNullOrEmpty(Result) Then

                                    Result += FacturaHandler.ValidateData(XMLFilePath, ReplaceSpecialCharacters2(CStr(OriginalString)), GetSelloDigitaltrimCR(SelloDigital))

                                End If

                                If String.IsNullOrEmpty(Result) Then
                                    Throw New Exception(ConstantsXML.ErrorValid40)
                                End If

                                ' The trimmed Result must match an expected text, compared without
                                ' regard to case. Payments are compared with ErrorTSMask after one
                                ' cutoff date, and other types with ErrorTSMask2 after an earlier
                                ' cutoff. Documents dated on or before their cutoff pass with any
                                ' non-empty Result.
                                If TipoDeComprobante = ConstantsXML.TipoPago Then
                                    If Fecha > New DateTime(2017, 12, 1) AndAlso String.Compare(Result.Trim(), ConstantsXML.ErrorTSMask, True) <> 0 Then
                                        Throw New Exception(ConstantsXML.ErrorValid41Maskk)
                                    End If
                                Else
                                    If Fecha > New DateTime(2011, 1, 1) AndAlso String.Compare(Result.Trim(), ConstantsXML.ErrorTSMask2, True) <> 0 Then
                                        Throw New Exception(ConstantsXML.ErrorValid41Mask)
                                    End If
                                End If

                            Else
                                Throw New Exception(ConstantsXML.ErrorValid_DigestValue)
                            End If
                        Else
                            ' A document found in the SAT gets the same Result text a passing seal
                            ' check would match, so the final stage-777 message is alike for both
                            ' paths.
                            Result = ConstantsXML.ErrorTSMask2
                        End If

                        SetVerificationStatus(Row, 5, True, String.Empty)


                    Catch ex As Exception
                        ErrorStatus = True
                        SetVerificationStatus(Row, 5, False, String.Format(ConstantsXML.ErrorValid13, ex.Message))

                    End Try

                    Try

                        ' CFD invoices dated on or after 1 Jul 2012 fail stage 6 here, before the SAT
                        ' load and the list checks run.
                        If Fecha >= New DateTime(2012, 7, 1) AndAlso TipoDeComprobante = ConstantsXML.TipoFacturaCFD Then
                            Throw New Exception(ConstantsXML.ErrorValid14)
                        End If

                        If Not ExistEnSAT Then

                            ' The comprobante is loaded from XMLString1, the text with the
                            ' approval section removed, not from the file on disk.
                            HandleComprobante(Row, LoadComprobante2(XMLString1, TipoDeComprobante))

                        End If

                        Dim Folio1 As String = String.Empty
                        Dim Folio2 As String = String.Empty

                        'Articulo 69 -B
                        Dim Articulo69Response As New mx.com.facturak.www.Articulo69response
                        Dim FacturakService As New mx.com.facturak.www.FacturakService
                        Dim Articulo69BResponse As New mx.com.facturak.www.Articulo69Bresponse
                        Dim TipoVenta1 As String = String.Empty
                        ' The emitter RFC is checked against two list services. Each folio string
                        ' starts empty, so the IIf always adds its prefix on the single append.
                        ' When both services flag the RFC, TipoVenta1 ends with the second
                        ' service's Tipo.
                        Articulo69Response = FacturakService.ValidateArticulo69Ex(RFCEmisor)

                        If Articulo69Response IsNot Nothing AndAlso Articulo69Response.IsArticulo69 Then
                            Folio1 += IIf(Folio1.Length = 0, ConstantsXML.ErrorTSMask3, ConstantsXML.Coma2)
                            Folio1 += Articulo69Response.Tipo
                            TipoVenta1 = Articulo69Response.Tipo
                        End If

                        Articulo69BResponse = FacturakService.ValidateArticulo69BEx(RFCEmisor)
                        If Articulo69BResponse IsNot Nothing AndAlso Articulo69BResponse.IsArticulo69 Then
                            Folio2 += IIf(Folio2.Length = 0, ConstantsXML.ErrorTSMask4, ConstantsXML.Coma2)
                            Folio2 += Articulo69BResponse.Tipo
                            TipoVenta1 = Articulo69BResponse.Tipo

                        End If

                        ' The flag and sale-type columns are added to the table on first use.
                        ' Every row that reaches this point has the flag reset to 0, and the flag
                        ' is set to 1 only when either list matched.
                        If Not Row.Table.Columns.Contains(ConstantsXML.ErrorTSMask5) Then
                            Row.Table.Columns.Add(ConstantsXML.ErrorTSMask5, GetType(Integer))
                        End If

                        If Not Row.Table.Columns.Contains(ConstantsXML.TipoVentaCol) Then
                            Row.Table.Columns.Add(ConstantsXML.TipoVentaCol, GetType(String))
                        End If

                        Row(ConstantsXML.TipoVentaCol) = TipoVenta1
                        Row(ConstantsXML.ErrorTSMask5) = 0

                        If Not String.IsNullOrEmpty(Folio1) OrElse Not String.IsNullOrEmpty(Folio2) Then


                            Row(ConstantsXML.ErrorTSMask5) = 1
                            Throw New Exception(ConstantsXML.ErrorValid42 + RFCEmisor + ConstantsXML.ErrorValid43 + Folio1 + ConstantsXML.ErrorValid44 + Folio2)
                        End If


                        SetVerificationStatus(Row, 6, True, String.Empty)

                    Catch ex As Exception

                        ' Errors whose message starts with ErrAuto still mark stage 6 as passed,
                        ' but carry the message. All other errors fail the stage and set
                        ' ErrorStatus.
                        If (ex.Message.StartsWith(ConstantsXML.ErrAuto)) Then
                            SetVerificationStatus(Row, 6, True, String.Format(ConstantsXML.ErrorCrear, ex.Message))
                        Else
                            ErrorStatus = True
                            SetVerificationStatus(Row, 6, False, String.Format(ConstantsXML.ErrorCrear, ex.Message))
                        End If
                    End Try


                    Try

                        ' This second stage-6 check applies only to payments. It reloads the
                        ' comprobante and, for type P, replaces the row Total with the payment
                        ' Monto. A failure here overwrites a stage-6 pass from the block above.
                        If TipoDeComprobante = ConstantsXML.TipoPago Then

                            If CType(LoadComprobante2(XMLString1, TipoDeComprobante), Comprobante).TipoDeComprobante = c_TipoDeComprobante.P Then

                                Dim Pago As CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago

                                Pago = FacturaHandler.GetPago(Row(ConstantsXML.XMLNote1).ToString().Trim())
                                Row.Item(ConstantsXML.Total) = Pago.Monto

                            End If

                            ' A payment without the attribute read here fails stage 6 with
                            ' ErrorValid15.
                            Dim NoCertificado2 As String = FacturaHandler.GetAttributeFromNode(Reader, ConstantsXML.NoCertificado2, ConstantsXML.Serie)

                            If String.IsNullOrEmpty(NoCertificado2) Then

                                Throw New Exception(ConstantsXML.ErrorValid15)
                            End If

                        End If

                    Catch ex As Exception
                        ErrorStatus = True
                        SetVerificationStatus(Row, 6, False, String.Format(ConstantsXML.ErrorCrear, ex.Message))
                    End Try

                    If Not Row.Table.Columns.Contains(ConstantsXML.PathString) Then
                        Row.Table.Columns.Add(ConstantsXML.PathString, GetType(String))
                    End If

                    ' PlaceError is stored on every row, and an empty string if parsing failed
                    ' before it was read.
                    Row(ConstantsXML.PathString) = PlaceError

                    ' All per-row temp files are removed, including the Key-named copy of the XML
                    ' note. Any deletion error is ignored so the row can still get its final
                    ' status.
                    Try
                        If File.Exists(XMLFilePath) Then
                            File.Delete(XMLFilePath)

                        End If

                        If File.Exists(Path.Combine(TempPath, String.Format(ConstantsXML.ImportFileFormat, UniqueId))) Then

                            File.Delete(Path.Combine(TempPath, String.Format(ConstantsXML.ImportFileFormat, UniqueId)))
                        End If

                        If File.Exists(Path.Combine(TempPath, String.Format("{0}", Row(ConstantsXML.Key)))) Then

                            File.Delete(Path.Combine(TempPath, String.Format("{0}", Row(ConstantsXML.Key))))
                        End If

                        If File.Exists(Path.Combine(TempPath, String.Format("OriginalData-{0}.txt", UniqueId))) Then

                            File.Delete(Path.Combine(TempPath, String.Format("OriginalData-{0}.txt", UniqueId)))
                        End If

                    Catch

                    End Try

                    ' Stage 777 carries Result only when no earlier stage set ErrorStatus.
                    If Not ErrorStatus Then
                        SetVerificationStatus(Row, 777, True, String.Format("{0}", Result))
                    Else
                        SetVerificationStatus(Row, 777, False, String.Empty)
                    End If

                    ' The bar is advanced only while it is at or below 100, and only BarOne is
                    ' updated per row.
                    If CurrentCount <= 100 Then
                        CurrentCount = CurrentCount + IndividualCount
                    End If

                    Me.ProgressTable(0).Item(ConstantsXML.BarOne) = CurrentCount

                Next

            End If

            Return True

        Catch ex As Exception

            ' Any exception that escapes the row loop is logged to the console and rethrown as a
            ' new exception formatted with ErrorValid, so callers receive only that message.
            Dim message As String = String.Format(ConstantsXML.ErrorValid, ex.Message)

            Console.WriteLine(message)

            Throw New Exception(message)

        End Try

    End Function

    ''' <summary>
    ''' Replaces every EliminarTab occurrence with eliminarEspaciosComilla2, and returns null or
    ''' empty input unchanged. The validation loop applies it to inline XML before writing that XML
    ''' to a temp file.
    ''' </summary>
    Public Function EliminaCaracteresEspeciales(ByVal XMLString As String) As String
        Dim Result As String = XMLString
        If Not String.IsNullOrEmpty(XMLString) Then
            Result = Result.Replace(ConstantsXML.EliminarTab, ConstantsXML.eliminarEspaciosComilla2)
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Asks the license service proxy for its active state, then returns the proxy's list result
    ''' for the given RFC.
    ''' </summary>
    Public Function ListasRFC(ByVal RFC As String) As List(Of String)

        Dim pr As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Dim EstatusCierre As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService = pr.LicenseServiceActive()
        Dim response As Integer = 0
        Return pr.ListasRFC(RFC)


    End Function


#End Region


End Class
End Namespace
