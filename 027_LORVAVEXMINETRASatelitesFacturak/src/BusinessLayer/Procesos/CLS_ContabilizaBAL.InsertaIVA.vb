' Builds single journal-entry records (CLS_PolizaInfo) from an invoice DataRow: an IVA line, one
' line per invoice concept, a withheld-IVA line and an ISH line. Each builder fills a new record
' with fixed search keys and status, reads the account description through CLS_CuentaContableBAL,
' and builds reference text through StringLimit. When the status argument matches a fixed literal,
' the builder swaps credit to debit, uses other search keys and reference text, and takes another
' invoice date column as the posting date. The process month and year are read from the posting
' date only after that swap, so they follow whichever date won. ObtenProducto is a shared lookup
' that Inserta_Concepto uses to resolve the concept's product row.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessObjects.MinetraEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks


Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL


#Region "Metodos Protegidos"

    Private c As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo

    ''' <summary>
    ''' Builds movement number 2. By default the invoice amount column goes to Credito with Cargo at
    ''' 0. A matching status flips the amount into Cargo and switches the posting date to a second
    ''' invoice date column.
    ''' </summary>
    Protected Function Inserta_IVA(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal CveCtaIVA As String, ByVal FolioPoliza As Long) As CLS_PolizaInfo
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            With PolizaInfo
                .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"
                .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"
                .SerieReferencia = rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟").ToString.Trim()
                .FechaPoliza = CDate(rowFactura("귻뒃욗뫠뚪뗘뗸愿쬱돃읷삲쌡떟"))
                .Estatus = "귻뒃욗뫠뚪斗쬱돃웶욯쵸삲웴掎삔눝슶떟"
                .CveCtaContable = CveCtaIVA
                .CveDepartamento = "귻뒃욗뫠뚪쵺뗠愿쬱돃읷삲쌡떟"
                .EstatusDet = 0

                ' If the account lookup returns Nothing, reading Descripcion throws, and the Catch
                ' below rewraps that exception.
                Dim CtaCxCInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(CveCtaIVA)
                .DescripCuenta = CtaCxCInfo.Descripcion
                .ReferenciaMovto = StringLimit("귻뒃욗뫠뚪듋꾌뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟").ToString.Trim() &
                                rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") &
                                "`9눝슶떟" &
                                "귻뒃욗뫠뚪웶욢瑴뗸愿", 150, Nothing)

                .FechaMovto = Now
                .FolioPoliza = 0
                .NumPoliza = rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟")
                .IdCapturaContable = Me.IdCapturaContable
                .NumMovimiento = 2

                .Cargo = 0
                .Credito = rowFactura("귻뒃욗뫠뚪궨퓌뗸愿쬱돃읷삲쌡떟")
                .NumReferencia = 0
                .ReferPoliza = String.Empty

                ' This comparison uses = and is case-sensitive, unlike Inserta_IVARet, which
                ' compares the same literal while ignoring case.
                If StatusFactura = "귻뒃욗뫠뚪웶욵빔쳡뗸愿쬱돃읷삲쌡떟" Then
                    .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"
                    .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"
                    .ReferenciaMovto = StringLimit("귻뒃욗뫠뚪듋료뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟").ToString.Trim() &
                                                                    rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") &
                                                                    "`9눝슶떟" &
                                                                    "귻뒃욗뫠뚪웶욢瑴뗸愿", 150, Nothing)

                    ' Replacing FechaPoliza here also moves MesProceso and AnioProceso, because
                    ' those are derived from it after this block.
                    .FechaPoliza = CDate(rowFactura("귻뒃욗뫠뚪웶욢횔뗸愿쬱돃읷삲쌡떟"))
                    .Cargo = rowFactura("귻뒃욗뫠뚪궨퓌뗸愿쬱돃읷삲쌡떟")
                    .Credito = 0
                End If

                ' Must stay after the status branch; moving it earlier would stamp the month and
                ' year of the date that the branch discards.
                Dim Fecha As DateTime = .FechaPoliza

                .MesProceso = Fecha.Month
                .AnioProceso = Fecha.Year
            End With
            Return PolizaInfo

        Catch ex As Exception
            ' Only the inner message text is carried into the new exception. The original
            ' exception is not attached as InnerException, so its stack trace is lost.
            Throw New Exception(String.Format("쇫웶뙃쵸殖괶尵嶗偺뼴賻桎뷽轃岵베皕밎울꾜웶뙃뚯씽뜗눭횇칯ꖢ틙뚮깪틙밪븘ꇀ뜗샶", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object holding a CLS_PolizaInfo. Callers must
    ''' cast it. The caller supplies the movement number, so several concept lines can be numbered
    ''' in sequence.
    ''' </summary>
    Protected Function Inserta_Concepto(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal rowConcepto As DataRow, ByVal numMovto As Integer, ByVal FolioPoliza As Long, Optional ByVal CveConceptoServicio As String = "")
        Try
            Dim PolizaInfo As New CLS_PolizaInfo, rowProducto As DataRow, CveProducto As String
            CveProducto = rowConcepto("귻뒃욗뫠뚪텤뛿뗸愿쬱돃읷삲쌡떟")
            ' ObtenProducto returns Nothing when no product row matches. The Throw below is inside
            ' this Try, so its message gets wrapped a second time by this method's own Catch.
            rowProducto = ObtenProducto(CveProducto)

            If rowProducto Is Nothing Then
                Throw New Exception(String.Format("쇫뛶뗓벱벴쎄漆냪쬱돃囒邈뚑뎂ꦹ뒯밪뗸愿", CveProducto))

            Else
                With PolizaInfo
                    .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"
                    .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"
                    .Estatus = "귻뒃욗뫠뚪斗쬱돃웶욯쵸삲웴掎삔눝슶떟"
                    .CveCtaContable = rowProducto("귻뒃욗뫠뚪텼幼뗸愿쬱돃읷삲쌡떟").ToString.Trim()
                    .CveDepartamento = rowProducto("귻뒃욗뫠뚪텼삼뗸愿쬱돃읷삲쌡떟").ToString.Trim()

                    ' A non-blank service-concept key switches the department to a different
                    ' product column. A whitespace-only key counts as absent.
                    If String.IsNullOrWhiteSpace(CveConceptoServicio) = False Then
                        .CveDepartamento = rowProducto("귻뒃욗뫠뚪텼쌥뗸愿쬱돃읷삲쌡떟").ToString.Trim()
                    End If

                    .EstatusDet = 0
                    .SerieReferencia = rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟")

                    Dim CtaCxCInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(.CveCtaContable)
                    .DescripCuenta = CtaCxCInfo.Descripcion
                    ' The reference text combines invoice columns, the product key and a product
                    ' column, and StringLimit is given 150 for it.
                    .ReferenciaMovto = StringLimit(
                                    "귻뒃욗뫠뚪듋꾌뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") & "`9눝슶떟" & CveProducto & "Ը`9눝슶떟" & rowProducto("귻뒃욗뫠뚪텼쵸뗸愿쬱돃읷삲쌡떟").ToString.Trim(), 150, Nothing)

                    .FechaPoliza = CDate(rowFactura("귻뒃욗뫠뚪뗘뗸愿쬱돃읷삲쌡떟"))
                    .FechaMovto = Now
                    .FolioPoliza = 0
                    .NumPoliza = rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟")
                    .IdCapturaContable = Me.IdCapturaContable
                    .NumMovimiento = numMovto
                    ' Normalizes a whitespace-only key to String.Empty, so the stored value is
                    ' either a real key or empty.
                    .CopaConceptoServicio = If(String.IsNullOrWhiteSpace(CveConceptoServicio), String.Empty, CveConceptoServicio)
                    .Cargo = 0
                    ' CDbl throws InvalidCastException if the concept amount is DBNull. The outer
                    ' Catch then wraps that exception.
                    .Credito = CDbl(rowConcepto("귻뒃욗뫠뚪궨퓍뗸愿쬱돃읷삲쌡떟"))

                    If StatusFactura = "귻뒃욗뫠뚪웶욵빔쳡뗸愿쬱돃읷삲쌡떟" Then
                        .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"
                        .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"
                        .ReferenciaMovto = StringLimit(
                                    "귻뒃욗뫠뚪듋료뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") & "`9눝슶떟" & CveProducto & "Ը`9눝슶떟" & rowProducto("귻뒃욗뫠뚪텼쵸뗸愿쬱돃읷삲쌡떟").ToString.Trim(), 150, Nothing)

                        .FechaPoliza = CDate(rowFactura("귻뒃욗뫠뚪웶욢횔뗸愿쬱돃읷삲쌡떟"))
                        .Cargo = CDbl(rowConcepto("귻뒃욗뫠뚪궨퓍뗸愿쬱돃읷삲쌡떟"))
                        .Credito = 0
                    End If

                    ' Unlike the IVA and ISH builders, which store 0 here, this one copies the
                    ' invoice number column into NumReferencia.
                    .NumReferencia = rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟")
                    .ReferPoliza = String.Empty
                    Dim Fecha As DateTime = .FechaPoliza
                    .MesProceso = Fecha.Month
                    .AnioProceso = Fecha.Year
                End With
            End If

            Return PolizaInfo

        Catch ex As Exception
            Throw New Exception(String.Format("쇫뛶뗓벱벴쎄漆냪쬱돃떘뙊뺙뛖뚒뉈꺟錙꾌괺쫁떨딢踵墡풺뗸愿", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row of the query result, or Nothing when the header table is missing or
    ''' empty. A failure is rethrown unchanged in type.
    ''' </summary>
    Public Shared Function ObtenProducto(ByVal cveProducto As String) As DataRow
        Dim row As DataRow = Nothing
        Try
            ' The key is formatted into the SQL text with each single quote doubled, and Nothing
            ' becomes an empty string. For example, AB'1 becomes AB''1, which keeps the quote
            ' inside the literal.
            Dim strSql As String = String.Format(
                    "쇫융래污귎ꮷ犚寿ꓚᙞ偍╍訆鉖ꄦ뢰移笢얙Ẇ嶴篩燞ᩬ뗸愿", If(cveProducto, String.Empty).Replace("'", "''")),
                book As CLS_BookDataset = New CLS_BookDataset("귻뒃욗뫠뚪떟", strSql)

            ' Both checks are needed: a missing table and an empty table each leave row as Nothing
            ' instead of throwing.
            If book.HeaderTable IsNot Nothing Then
                If book.HeaderTable.Rows.Count > 0 Then
                    row = book.HeaderTable.Rows(0)
                End If
            End If
        Catch ex As Exception
            Throw (ex)
        End Try

        Return row
    End Function


    ''' <summary>
    ''' Builds movement number 1. Unlike the other builders it keeps the caller's FolioPoliza and
    ''' falls back to a fixed department when the given one is blank. A Nothing TipoMovimiento
    ''' throws in the Trim call and is wrapped by the Catch.
    ''' </summary>
    Private Function Inserta_IVARet(TipoMovimiento As String, StatusFactura As String, rowFactura As DataRow, cuenta_IVARet As String, FolioPoliza As Long, CveDepartamento As String, CveConceptoServicio As String, Optional ByVal FechaDoc As DateTime = Nothing) As CLS_PolizaInfo
        Try
            Dim PolizaInfo As New CLS_PolizaInfo

            With PolizaInfo
                .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"
                .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"

                .Estatus = "귻뒃욗뫠뚪斗쬱돃웶욯쵸삲웴掎삔눝슶떟"
                .CveCtaContable = cuenta_IVARet

                .CveDepartamento = If(String.IsNullOrWhiteSpace(CveDepartamento) = False, CveDepartamento, "귻뒃욗뫠뚪쵺뗠愿쬱돃읷삲쌡떟")
                .EstatusDet = 0

                Dim CtaCxCInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(cuenta_IVARet)
                .DescripCuenta = CtaCxCInfo.Descripcion

                ' TipoMovimiento is trimmed and uppercased before matching. If neither case
                ' matches, ReferenciaMovto, NumReferencia and TipoMovimiento stay unassigned.
                Select Case TipoMovimiento.Trim().ToUpper()
                    Case "귻뒃욗뫠뚪웶욢瑳뗸愿쬱돃읷삲쌡떟"
                        .ReferenciaMovto = StringLimit(
                                    "귻뒃욗뫠뚪듋꾌뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") & "`9눝슶떟" & rowFactura("귻뒃욗뫠뚪뙹텓뗸愿쬱돃읷삲쌡떟"), 150, Nothing)

                        .NumReferencia = rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟")
                        .TipoMovimiento = "귻뒃욗뫠뚪웶욢瑳뗸愿쬱돃읷삲쌡떟"

                    Case "귻뒃욗뫠뚪웶욤阏븄溉콟뗸愿쬱돃읷삲쌡떟"
                        ' This branch builds its reference without the separator literal and does
                        ' not set NumReferencia or TipoMovimiento.
                        PolizaInfo.ReferenciaMovto = StringLimit(
                                    "귻뒃욗뫠뚪듋끁뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뙹텓뗸愿쬱돃읷삲쌡떟"), 150, Nothing)
                End Select

                .FechaPoliza = CDate(rowFactura("귻뒃욗뫠뚪뗘뗸愿쬱돃읷삲쌡떟"))

                ' Case-insensitive. On a match, the reference built in the Select above is
                ' overwritten regardless of the movement type.
                If String.Compare(StatusFactura, "귻뒃욗뫠뚪웶욵빔쳡뗸愿쬱돃읷삲쌡떟", True) = 0 Then
                    .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"
                    .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"

                    .ReferenciaMovto = StringLimit(
                                    "귻뒃욗뫠뚪듋료뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뙹텓뗸愿쬱돃읷삲쌡떟"), 150, Nothing)
                    .FechaPoliza = CDate(rowFactura("귻뒃욗뫠뚪웶욢횔뗸愿쬱돃읷삲쌡떟"))
                End If

                .FechaMovto = Now
                ' FechaDoc = Nothing tests for DateTime's default value, so passing that exact
                ' date explicitly also falls back to the invoice date column.
                .FechaDocumento = CDate(If(FechaDoc = Nothing, rowFactura("귻뒃욗뫠뚪뗘뗸愿쬱돃읷삲쌡떟"), FechaDoc))
                .FolioPoliza = FolioPoliza

                .NumPoliza = rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟")

                .SerieReferencia = rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟").ToString.Trim()
                .IdCapturaContable = Me.IdCapturaContable
                .NumMovimiento = 1

                .CopaConceptoServicio = If(String.IsNullOrWhiteSpace(CveConceptoServicio) = False, CveConceptoServicio, String.Empty)

                Dim ImporteIVA_Prov As Double = 0
                ' CDbl throws if the column is DBNull. Unlike Moneda and ParidadDolar, this value
                ' has no fallback.
                ImporteIVA_Prov = CDbl(rowFactura("귻뒃욗뫠뚪뙹삼뗸愿쬱돃읷삲쌡떟"))

                Dim Moneda As String = CStr(IIf(IsDBNull(rowFactura("귻뒃욗뫠뚪뙹鍋＼뗸愿쬱돃읷삲쌡떟")), String.Empty, rowFactura("귻뒃욗뫠뚪뙹鍋＼뗸愿쬱돃읷삲쌡떟")))
                ' A null rate counts as 1.
                Dim ParidadDolar As Double = CDbl(IIf(IsDBNull(rowFactura("귻뒃욗뫠뚪웶욵렮뗸愿쬱돃읷삲쌡떟")), 1, rowFactura("귻뒃욗뫠뚪웶욵렮뗸愿쬱돃읷삲쌡떟")))

                ' The configuration flag picks the conversion. In the first mode, the amount is
                ' divided by the rate only for one currency literal. In the other mode, any
                ' currency other than a second literal is rounded through the rate, for example
                ' 116.00 / 17.3 = 6.7052 → 6.71, then × 17.3 = 116.083. A zero rate raises no
                ' exception: dividing gives Infinity, and the round trip gives NaN.
                If ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria = "귻뒃욗뫠뚪웶욢橲뗸愿쬱돃읷삲쌡떟" Then
                    If Moneda = "귻뒃욗뫠뚪듋뾰뗸愿쬱돃읷삲쌡떟" Then
                        ImporteIVA_Prov = ImporteIVA_Prov / ParidadDolar
                    End If
                Else
                    If Moneda <> "귻뒃욗뫠뚪듋쭬뗸愿쬱돃읷삲쌡떟" Then
                        ImporteIVA_Prov = Math.Round(ImporteIVA_Prov / ParidadDolar, 2)
                        ImporteIVA_Prov = ImporteIVA_Prov * ParidadDolar
                    End If
                End If

                .Moneda = Moneda
                .Paridad = ParidadDolar

                ' Cargo and Credito are assigned only on a status match. Otherwise neither is set
                ' here. In the second movement type, Cargo takes a separate invoice column rather
                ' than the converted amount.
                If String.Compare(StatusFactura, "귻뒃욗뫠뚪웶욵빔쳡뗸愿쬱돃읷삲쌡떟", True) = 0 Then
                    PolizaInfo.Credito = 0

                    Select Case TipoMovimiento.Trim().ToUpper
                        Case "귻뒃욗뫠뚪웶욢瑳뗸愿쬱돃읷삲쌡떟"
                            .Cargo = CDbl(ImporteIVA_Prov)

                        Case "귻뒃욗뫠뚪웶욤阏븄溉콟뗸愿쬱돃읷삲쌡떟"
                            .Cargo = CDbl(rowFactura("귻뒃욗뫠뚪뙹횗벴벴侴겧䶀睳髤䶀뗸愿"))
                    End Select

                End If

                .ReferPoliza = String.Empty
                .RFCxml = rowFactura("귻뒃욗뫠뚪뙹븄뗸愿쬱돃읷삲쌡떟").ToString.Trim()
                .UUIDxml = rowFactura("귻뒃욗뫠뚪뙹鍋쭐壗ㄫ왗뙹눝슶떟").ToString.Trim()
                ' MontoXML always gets the converted amount, even when Cargo came from the
                ' separate column above.
                .MontoXML = ImporteIVA_Prov

                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
                ' The one-argument Inserta_IVARet overload is given the same trimmed invoice
                ' column stored in UUIDxml, and its result becomes IdGuardata.
                .IdGuardata = Inserta_IVARet(rowFactura("귻뒃욗뫠뚪뙹鍋쭐壗ㄫ왗뙹눝슶떟").ToString.Trim)
            End With

            Return PolizaInfo

        Catch ex As Exception
            Throw New Exception(String.Format("쇫뛶뗓벱벴쎄漆냪쬱돃떘뙊뺙뛖뚒뉈꺟錙꾌괺쫁떨딢踵墡풻뗸愿", ex.Message.ToString))
        End Try
    End Function
#End Region

#Region "Inserta_ISH"
    ''' <summary>
    ''' Returns Object because no return type is declared. The caller supplies the posting date, but
    ''' a matching status replaces it with the invoice's second date column. By default the tax
    ''' amount goes to Credito; a matching status moves it to Cargo.
    ''' </summary>
    Public Function Inserta_ISH(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ISH As String, ByVal FhaPoliza As DateTime, ByVal FolioPoliza As Long)
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            With PolizaInfo
                .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"
                .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃읷삲쌡떟"

                .Estatus = "귻뒃욗뫠뚪斗쬱돃웶욯쵸삲웴掎삔눝슶떟"
                .CveCtaContable = cuenta_ISH
                .CveDepartamento = "귻뒃욗뫠뚪쵺뗠愿쬱돃읷삲쌡떟"
                .EstatusDet = 0

                Dim CtaCxCInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(cuenta_ISH)
                .DescripCuenta = CtaCxCInfo.Descripcion
                .ReferenciaMovto = StringLimit(
                                    "귻뒃욗뫠뚪듋뚨뗸愿" & rowFactura("귻뒃욗뫠뚪뗘愿쬱돃읷삲쌡떟") & rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟") & "`9눝슶떟" & rowFactura("귻뒃욗뫠뚪뙹텓뗸愿쬱돃읷삲쌡떟"), 150, Nothing)

                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                ' FechaDocumento always comes from the invoice date column, independent of the
                ' caller's posting date.
                .FechaDocumento = CDate(rowFactura("귻뒃욗뫠뚪뗘뗸愿쬱돃읷삲쌡떟"))
                .FolioPoliza = 0
                .NumPoliza = rowFactura("귻뒃욗뫠뚪뗙愿쬱돃읷삲쌡떟")
                .IdCapturaContable = Me.IdCapturaContable
                .NumMovimiento = 1

                .Cargo = 0
                .Credito = CDbl(rowFactura("귻뒃욗뫠뚪웶욢뾘뗸愿쬱돃읷삲쌡떟"))
                If StatusFactura = "귻뒃욗뫠뚪웶욵빔쳡뗸愿쬱돃읷삲쌡떟" Then
                    .CveBusqueda1 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"
                    .CveBusqueda2 = "귻뒃욗뫠뚪斗쬱돃웶욵뫮뚪뗸愿쬱돃읷삲쌡떟"
                    .Cargo = CDbl(rowFactura("귻뒃욗뫠뚪웶욢뾘뗸愿쬱돃읷삲쌡떟"))
                    .Credito = 0
                    .FechaPoliza = CDate(rowFactura("귻뒃욗뫠뚪웶욢횔뗸愿쬱돃읷삲쌡떟"))
                End If

                .NumReferencia = 0

                .ReferPoliza = String.Empty
                Dim Fecha As DateTime = .FechaPoliza
                .MesProceso = Fecha.Month
                .AnioProceso = Fecha.Year
            End With

            Return PolizaInfo

        Catch ex As Exception
            ' The text and the inner message are both passed as format arguments, so neither is
            ' read as a format.
            Throw New Exception(String.Format("{0}{1}", "쇫뛶뗓벱벴쎄漆냪쬱돃떘뙊뺙뛖뚒뉈꺟錙꾌쵺괺뢝쌡", ex.Message))
        End Try
    End Function
#End Region

End Class
End Namespace
