' Turns one invoice or payment row into accounting policy lines.
' ContabilizaPFCxC_ALDEVIAPOLIZA_AUX reads the series, folio, total and concept from the row. It
' resolves the department and service, then walks the invoice's detail rows and adds two entries
' per row: a receivable entry built by SetPolizaInfo and an income entry built by SetPolizaInfo2.
' The catalog lookups return an empty string when nothing matches, and the series-keyed
' ObtenXVacio methods then supply fallback values from resources. The posting date in fc and the
' invoice header values in the public properties are shared instance state, set before any line is
' built.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace BusinessLayer.Procesos.Aldevia
    Public Class CLS_ContabilizaBAL
        Inherits Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL

        ''' <summary>
        ''' Posting date stamped into FechaPoliza by both builders. One instance holds one date at a
        ''' time, so overlapping runs on the same instance would share it.
        ''' </summary>
        Private fc As DateTime
#Region "Atributos Publicos"
        ''' <summary>
        ''' These three properties hold the first header row of the last document read by the
        ''' CLS_Book_Document overload of ObtenInfoFACTURA. That overload resets them to empty and
        ''' zero before reading, so a document with no header rows leaves them cleared rather than
        ''' holding the previous invoice's values.
        ''' </summary>
        Public Property DepartamentoFactura As String = String.Empty
        Public Property ServicioFactura As String = String.Empty
        ''' <summary>
        ''' Divisor of the proportional factor in the posting method. For example, a payment of 500
        ''' against a total of 1000 scales every detail amount by 0.5.
        ''' </summary>
        Public Property TotalAPagar As Double = 0
#End Region

#Region "Metodos Publicos"

        ''' <summary>
        ''' Queries book 217 with a filter built from a resource format and the operating department
        ''' key. It returns the trimmed accounting department from the first matching row. It
        ''' returns an empty string when the header table is missing or empty, which is the signal
        ''' callers test to apply ObtenDeptoVacio.
        ''' </summary>
        Public Function ObtenDeptoContable(ByVal ClaveDeptoOperacion As String) As String
            Dim msg As String = String.Empty

            Try
                Dim Bookd As New CLS_BookDataset(217, String.Format(My.Resources.LNRes.FiltroDeptoContable, ClaveDeptoOperacion))

                If Bookd.HeaderTable Is Nothing Then Return msg

                If Bookd.HeaderTable.Rows.Count > 0 Then
                    ' Only the first row is used, so any further matches for the same key are
                    ' ignored.
                    Return Bookd.HeaderTable.Rows(0)(eDepartamentosInfo.CveDeptoContable).ToString.Trim
                End If
                Return msg
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Clears the three header properties, fills them from the first header row when one
        ''' exists, and then returns the detail table. Callers must read the properties after this
        ''' call returns.
        ''' </summary>
        Public Overloads Function ObtenInfoFACTURA(ByVal FacturaBookDocument As CLS_Book_Document) As DataTable
            Me.DepartamentoFactura = String.Empty
            Me.ServicioFactura = String.Empty
            Me.TotalAPagar = 0

            Try
                If FacturaBookDocument.dtEnc IsNot Nothing AndAlso FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                    Me.DepartamentoFactura = FacturaBookDocument.dtEnc.Rows(0)(eProductosInfo.DepartamentoFact).ToString.Trim
                    Me.ServicioFactura = FacturaBookDocument.dtEnc.Rows(0)(eFac_DocumentosInfo.ServicioFact).ToString.Trim
                    ' CDbl on the header total throws when the column is DBNull or not numeric,
                    ' and the exception reaches the caller unchanged.
                    Me.TotalAPagar = CDbl(FacturaBookDocument.dtEnc.Rows(0)(eFac_DocumentosInfo.Total))
                End If
                Return FacturaBookDocument.dtDet
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps a series code to a fallback department held in resources. GTO and INT share one
        ''' value, and CC and IM share another. A blank or unrecognised series yields an empty
        ''' string.
        ''' </summary>
        Public Function ObtenDeptoVacio(ByVal SerieReferencia As String) As String
            Dim msg As String = String.Empty
            Try
                ' The trim only guards the emptiness test. The Select compares the untrimmed
                ' value, so a series with surrounding spaces matches no case and returns empty. A
                ' Nothing argument throws at ToString, so callers pass a string.
                If SerieReferencia.ToString.Trim <> String.Empty Then
                    Select Case SerieReferencia
                        Case My.Resources.LNRes._7888_OV
                            Return My.Resources.LNRes.DeptoVacio_OV
                        Case My.Resources.LNRes._7889_GTO
                            Return My.Resources.LNRes.DeptoVacio_GTO_INT
                        Case My.Resources.LNRes._7890_INT
                            Return My.Resources.LNRes.DeptoVacio_GTO_INT
                        Case My.Resources.LNRes._7891_VAR
                            Return My.Resources.LNRes.DeptoVacio_VAR
                        Case My.Resources.LNRes._7892_CC
                            Return My.Resources.LNRes.DeptoVacio_CC_IM
                        Case My.Resources.LNRes._7893_IM
                            Return My.Resources.LNRes.DeptoVacio_CC_IM
                    End Select
                End If
                Return msg
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same series mapping as ObtenDeptoVacio, but for the fallback service. Here GTO and IM
        ''' share a value and INT has its own. Blank or unknown series return an empty string.
        ''' </summary>
        Public Function ObtenServicioVacio(ByVal SerieReferencia As String) As String
            Dim msg As String = String.Empty
            Try
                If SerieReferencia.ToString.Trim <> String.Empty Then
                    Select Case SerieReferencia
                        Case My.Resources.LNRes._7888_OV
                            Return My.Resources.LNRes.ServicioVacio_OV
                        Case My.Resources.LNRes._7889_GTO
                            Return My.Resources.LNRes.ServicioVacio_GTO_IM
                        Case My.Resources.LNRes._7890_INT
                            Return My.Resources.LNRes.ServicioVacio_INT
                        Case My.Resources.LNRes._7891_VAR
                            Return My.Resources.LNRes.ServicioVacio_VAR
                        Case My.Resources.LNRes._7892_CC
                            Return My.Resources.LNRes.ServicioVacio_CC
                        Case My.Resources.LNRes._7893_IM
                            Return My.Resources.LNRes.ServicioVacio_GTO_IM
                    End Select
                End If
                Return msg
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the policy lines for one document row. The list holds two entries per invoice
        ''' detail row, in order: the receivable entry, then the income entry. It throws when the
        ''' invoice has no detail rows. fc, the process month and year, and IdCapturaContable are
        ''' set here first because both builders read them from the instance.
        ''' </summary>
        Public Overloads Function ContabilizaPFCxC_ALDEVIAPOLIZA_AUX(ePoliza_DatasetPxP As CLS_BookDataset, FechaPoliza As Date, nextFolioPxP As Integer, rowFactura As DataRow, Estatus As String, EsCancelacion As Boolean, Optional frmGenPoliza As Boolean = False) As List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo)
            Dim Depto As String
            Dim numFactura As Integer
            Dim monto As Double
            Dim CveConceptoServicio As String
            Try
                Dim Contabilidad As New List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo)
                ' The general receivables configuration is loaded only when absent or when its Id
                ' is not positive, so later calls on the same instance reuse it.
                If ConfigGralCxCInfo Is Nothing OrElse ConfigGralCxCInfo.Id <= 0 Then Call CargaConfiguracionGeneralCxC()

                Call CargaMesAñoProceso()

                Me.IdCapturaContable = ObtenIdCapturaDePoliza()

                Dim SerieReferencia As String = String.Empty
                Dim TotalPagoPUE As Double = 0
                Dim CvConceptoServicio As String = String.Empty
                ' Must precede every SetPolizaInfo and SetPolizaInfo2 call, since both copy fc
                ' into FechaPoliza.
                Me.fc = FechaPoliza
                If rowFactura IsNot Nothing Then
                    ' The series is taken in priority order: ReferenciaAA, then the invoice
                    ' series, then the payment-receipt series, else empty. A column counts only if
                    ' the table has it and the value is not DBNull, which lets the same method
                    ' accept invoice rows and payment rows.
                    SerieReferencia = If(rowFactura.Table.Columns.Contains(eFac_DocumentosInfo.ReferenciaAA) AndAlso Not IsDBNull(rowFactura.Item(eFac_DocumentosInfo.ReferenciaAA)), rowFactura.Item(eFac_DocumentosInfo.ReferenciaAA),
                        If(rowFactura.Table.Columns.Contains(eFac_DocumentosInfo.SerieDocumento) AndAlso Not IsDBNull(rowFactura.Item(eFac_DocumentosInfo.SerieDocumento)), rowFactura.Item(eFac_DocumentosInfo.SerieDocumento),
                        If(rowFactura.Table.Columns.Contains(EntityObjects.ePayRecDocumentosInfo.SerieDocumento) AndAlso Not IsDBNull(rowFactura.Item(ePayRecDocumentosInfo.SerieDocumento)), rowFactura.Item(ePayRecDocumentosInfo.SerieDocumento), String.Empty)))
                    ' The folio comes from FolioReferencia, else the payment folio, else 0.
                    ' Assigning it to an Integer converts the cell value implicitly.
                    numFactura = If(rowFactura.Table.Columns.Contains(eFac_DocumentosInfo.FolioReferencia) AndAlso Not IsDBNull(rowFactura.Item(eFac_DocumentosInfo.FolioReferencia)), rowFactura.Item(eFac_DocumentosInfo.FolioReferencia),
                                If(rowFactura.Table.Columns.Contains(ePayRecDocumentosInfo.Folio) AndAlso Not IsDBNull(rowFactura.Item(ePayRecDocumentosInfo.Folio)), rowFactura.Item(ePayRecDocumentosInfo.Folio), 0))
                    ' The amount to post is the invoice Total, else the related document's paid
                    ' amount, else the payment-receipt Total from either namespace, else 0. For
                    ' example, a payment row with ImportePagado 300 and no Total column gives 300.
                    TotalPagoPUE = If(rowFactura.Table.Columns.Contains(eFac_DocumentosInfo.Total) AndAlso Not IsDBNull(rowFactura.Item(eFac_DocumentosInfo.Total)), rowFactura.Item(eFac_DocumentosInfo.Total), If(rowFactura.Table.Columns.Contains(ePay_PagosDocRelacionadosInfo.ImportePagado) AndAlso Not IsDBNull(rowFactura.Item(ePay_PagosDocRelacionadosInfo.ImportePagado)), rowFactura.Item(ePay_PagosDocRelacionadosInfo.ImportePagado), If(rowFactura.Table.Columns.Contains(ePayRecDocumentosInfo.Total) AndAlso Not IsDBNull(rowFactura.Item(ePayRecDocumentosInfo.Total)), rowFactura.Item(ePayRecDocumentosInfo.Total), If(rowFactura.Table.Columns.Contains(Facturak.BusinessLayer.EntityObjects.ePayRecDocumentosInfo.Total) AndAlso Not IsDBNull(rowFactura.Item(Facturak.BusinessLayer.EntityObjects.ePayRecDocumentosInfo.Total)), rowFactura.Item(Facturak.BusinessLayer.EntityObjects.ePayRecDocumentosInfo.Total), 0))))
                    CvConceptoServicio = If(rowFactura.Table.Columns.Contains(eProductosInfo.CveAux) AndAlso Not IsDBNull(rowFactura.Item(eProductosInfo.CveAux)), rowFactura.Item(eProductosInfo.CveAux),
                                If(rowFactura.Table.Columns.Contains(ePayRecDocumentosInfo.CveProducto) AndAlso Not IsDBNull(rowFactura.Item(ePayRecDocumentosInfo.CveProducto)), rowFactura.Item(ePayRecDocumentosInfo.CveProducto), String.Empty))
                End If

                Call ObtenInfoFACTURA(SerieReferencia, numFactura)
                ' The department is resolved from DepartamentoFactura as it stands after the
                ' lookup just above. An empty result falls back to the series default.
                Depto = ObtenDeptoContable(Me.DepartamentoFactura)

                If Depto.ToString.Trim = String.Empty Then Depto = ObtenDeptoVacio(SerieReferencia)

                CveConceptoServicio = Me.ServicioFactura
                ' A service equal to the N/A resource is treated the same as an empty one and
                ' replaced by the series fallback.
                If (CveConceptoServicio.ToString.Trim = String.Empty Or CveConceptoServicio.ToString.Trim = My.Resources.LNRes._7695_N_A) Then
                    CveConceptoServicio = ObtenServicioVacio(SerieReferencia)
                End If

                ' monto is the amount spread over the detail rows through the proportional factor
                ' below.
                monto = TotalPagoPUE
                Call ObtenInfoFACTURA(SerieReferencia, numFactura)
                Depto = ObtenDeptoContable(Me.DepartamentoFactura)

                If Depto.ToString.Trim = String.Empty Then Depto = ObtenDeptoVacio(SerieReferencia)

                CveConceptoServicio = Me.ServicioFactura
                If (CveConceptoServicio.ToString.Trim = String.Empty Or CveConceptoServicio.ToString.Trim = My.Resources.LNRes._7695_N_A) Then
                    CveConceptoServicio = ObtenServicioVacio(SerieReferencia)
                End If

                ' The receivable account is read once and used for every receivable entry in the
                ' loop.
                Dim CveCtaCobrar As String = ObtenCtaFctPendCobro()
                Dim dtDet As DataTable = ObtenInfoFACTURA(SerieReferencia, numFactura).dtDet
                Dim CtaContable As String
                Dim importe As Decimal
                Dim row As DataRow

                'Facturación por Servicios y Departamentos
                If dtDet IsNot Nothing AndAlso dtDet.Rows.Count > 0 Then
                    ' Example: monto 300 and TotalAPagar 1200 give a factor of 0.25, so a detail
                    ' row of 400 posts 100.
                    Dim FactorProporcional As Double = monto / Me.TotalAPagar

                    For Each row In dtDet.Rows
                        ' A DBNull row amount becomes 0, but both entries are still added for that
                        ' row.
                        importe = If(IsDBNull(row.Item(ePayRecDetInfo.ImporteMovto)), 0, row.Item(ePayRecDetInfo.ImporteMovto) * FactorProporcional)
                        ' From here on, the concept and department come from each detail row's
                        ' product, replacing the header-level values resolved before the loop.
                        CveConceptoServicio = row.Item(ePayRecDetInfo.CveProducto).ToString.Trim
                        Call ObtenProducto(CveConceptoServicio)
                        'tabla eproductos
                        CtaContable = CveConceptoServicio
                        Depto = ObtenDepartamento_eProduct(CveConceptoServicio)

                        ' Uses the same catalog filter as ObtenDepartamento_eProduct. Row 0 is
                        ' read without a count check, so every detail product must exist in the
                        ' catalog or the call throws.
                        Dim Bookds As New CLS_BookDataset(Book.Catalogos_Generales.Conceptos_de_Facturacion, String.Format(CLS_Properties.LeerTextosApp.MostrarTexto(7350), CveConceptoServicio))
                        Dim CveCtaIngresos As String = Bookds.HeaderTable.Rows(0)(eProductosInfo.CveCtaIng).ToString
                        Dim DeptoServicio As String = Bookds.HeaderTable.Rows(0)(eProductosInfo.CveAux).ToString

                        CveCtaIngresos = CveCtaIngresos.ToString.Trim
                        ' Per-row fallbacks use the same series rules as the header-level ones:
                        ' empty department, then empty or N/A service, then empty income account.
                        If Depto.ToString.Trim = String.Empty Then Depto = ObtenDeptoVacio(SerieReferencia)

                        If (CveConceptoServicio.ToString.Trim = String.Empty) Or (CveConceptoServicio.ToString.Trim = My.Resources.LNRes._7695_N_A) Then
                            CveConceptoServicio = ObtenServicioVacio(SerieReferencia)
                        End If

                        If CveCtaIngresos.ToString.Trim = String.Empty Then CveCtaIngresos = ObtenCtaIngresosVacio(SerieReferencia)

                        ' Me.TotalAPagar goes into a String parameter, so its text form, such as
                        ' 1200, is what the builder appends to the movement reference.
                        Contabilidad.Add(SetPolizaInfo(CveCtaCobrar, numFactura, importe, numFactura, SerieReferencia, Depto, CveConceptoServicio, EsCancelacion, Estatus, Me.TotalAPagar, frmGenPoliza))

                        If CveCtaIngresos.ToString.Trim = String.Empty Then CveCtaIngresos = ObtenCtaIngresosVacio(SerieReferencia)
                        ' The income entry uses the same importe, department and concept as the
                        ' receivable entry just added. Only the account and the side rules differ.
                        Contabilidad.Add(SetPolizaInfo2(CveCtaIngresos, numFactura, importe, numFactura, SerieReferencia, Depto, CveConceptoServicio, EsCancelacion, Estatus, Me.TotalAPagar, frmGenPoliza))
                    Next
                Else
                    ' An invoice with no detail rows stops the whole run, and no partial list is
                    ' returned.
                    Throw New Exception(My.Resources.LNRes._2979_ElDocumentoXNoTieneConceptosDeFac)
                End If
                Return Contabilidad

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Loads the billing interface book and selects document 1. It returns the receivable
        ''' account from the first header row. Unlike the department lookups, missing configuration
        ''' raises an exception rather than returning empty, with separate messages for a missing
        ''' table and an empty one.
        ''' </summary>
        Public Overloads Function ObtenCtaFctPendCobro() As String
            Dim msg As String = String.Empty
            Try
                Dim Bookd As New CLS_Book_Document(New CLS_Book().GetBook(Book.Interfaz_Facturacion))
                Dim bookDoc As CLS_Book_Document = Bookd
                bookDoc.SetNumDocto(1)

                If bookDoc.dtEnc Is Nothing Then Throw New Exception(My.Resources.LNRes._4812_NoSeObtuvieronLasCatalogacionesD)
                If bookDoc.dtEnc.Rows.Count > 0 Then
                    Return bookDoc.dtEnc.Rows(0)(econcfinInfo.CveCtaXCobFacturki).ToString.Trim
                Else
                    Throw New Exception(My.Resources.LNRes._5468_No_Hay_conceptos_financieros_confi)
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up a billing concept in the general catalog and returns its billing department,
        ''' trimmed. It returns an empty string when the table is missing or has no rows, letting
        ''' the caller fall back to ObtenDeptoVacio.
        ''' </summary>
        Public Function ObtenDepartamento_eProduct(ByVal CveConceptoServicio As String) As String
            Dim msg As String = String.Empty

            Try
                Dim Bookd As New CLS_BookDataset(Book.Catalogos_Generales.Conceptos_de_Facturacion, String.Format(CLS_Properties.LeerTextosApp.MostrarTexto(7350), CveConceptoServicio))

                If Bookd.HeaderTable Is Nothing Then Return msg

                If Bookd.HeaderTable.Rows.Count > 0 Then
                    Return Bookd.HeaderTable.Rows(0)(eProductosInfo.DepartamentoFact).ToString.Trim
                End If
                Return msg
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Shared because it reads no instance state. It maps a series to a fallback income account
        ''' from resources, and INT and IM map to the same account. A blank or unknown series
        ''' returns an empty string.
        ''' </summary>
        Public Shared Function ObtenCtaIngresosVacio(ByVal SerieReferencia As String) As String
            Dim msg As String = String.Empty
            Try
                If SerieReferencia.ToString.Trim <> String.Empty Then
                    Select Case SerieReferencia
                        Case My.Resources.LNRes._7888_OV
                            Return My.Resources.LNRes._7680_N_400303002000
                        Case My.Resources.LNRes._7889_GTO
                            Return My.Resources.LNRes._7679_N_400303002002
                        Case My.Resources.LNRes._7890_INT
                            Return My.Resources.LNRes._7670_N_400303002005
                        Case My.Resources.LNRes._7891_VAR
                            Return My.Resources.LNRes._7682_N_400303002004
                        Case My.Resources.LNRes._7892_CC
                            Return My.Resources.LNRes.CtaIngresosVacio_CC
                        Case My.Resources.LNRes._7893_IM
                            Return My.Resources.LNRes._7670_N_400303002005
                    End Select
                End If
                Return msg
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "Metodos Privados"

        ''' <summary>
        ''' Builds the receivable-side entry. It sets the search keys from the status and the
        ''' cancellation flag, the reference text from the status, and the account description from
        ''' the account catalog. It places the amount as Cargo or Credito according to status,
        ''' cancellation and sign.
        ''' </summary>
        Private Overloads Function SetPolizaInfo(ByVal CtaContable As String, ByVal Referenciafin As Integer, ByVal Importe As Double, ByVal FolioPoliza As Integer,
                                                 ByVal SerieReferencia As String, ByVal Departamento As String, ByVal CveConceptoServicio As String, ByVal EsCancelacion As Boolean, Estatus As String, TotalAPagar As String,
                                                 ByVal frmGenPoliza As Boolean) As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo

            Try
                Dim polizainfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
                Dim polizinfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo = polizainfo, ctainfo As EntityObjects.DefaultBooks.CLS_CuentaContableInfo

                Dim Letra As String = String.Empty

                ' Cancelado gives the CA key and Plazo the AC key. Any other non-blank status
                ' leaves both keys empty, and a blank status gives NA.
                If Not String.IsNullOrWhiteSpace(Estatus) Then
                    Select Case Estatus
                        Case eEstatusDocto.Cancelado
                            Letra = My.Resources.LNRes._7845_CA
                        Case eEstatusDocto.Plazo
                            Letra = My.Resources.LNRes._7805_AC
                    End Select
                    polizainfo.CveBusqueda1 = Letra
                    polizainfo.CveBusqueda2 = Letra
                Else
                    Letra = My.Resources.LNRes._2940_NA
                    polizainfo.CveBusqueda1 = Letra
                    polizainfo.CveBusqueda2 = Letra
                End If

                ' Cancellation overrides both search keys: FCCP when a status is given, FCP when
                ' it is blank.
                If EsCancelacion Then
                    polizainfo.CveBusqueda1 = If(Not String.IsNullOrWhiteSpace(Estatus), My.Resources.LNRes._7920_FCCP, My.Resources.LNRes._7877_FCP)
                    polizainfo.CveBusqueda2 = If(Not String.IsNullOrWhiteSpace(Estatus), My.Resources.LNRes._7920_FCCP, My.Resources.LNRes._7877_FCP)

                End If

                ' A blank status is stored as Plazo, both here and in TipoMovimiento.
                polizainfo.Estatus = If(String.IsNullOrWhiteSpace(Estatus), eEstatusDocto.Plazo, Estatus)
                polizainfo.CveCtaContable = CtaContable

                polizainfo.EstatusDet = 0

                ' Net reference text by status: Cancelado keeps the cancellation text, CCP gets
                ' the invoice-payment text, Plazo gets the advance text, and other statuses get
                ' the invoice-payment text. Parts are joined without separators, e.g. series X,
                ' folio 15 and total 1200 end in X151200.
                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = eEstatusDocto.Cancelado Then
                    polizainfo.ReferenciaMovto = My.Resources.LNRes._7885_Cta_Docto_X & SerieReferencia & Referenciafin & My.Resources.LNRes._1207_ & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty)
                Else
                    polizainfo.ReferenciaMovto = My.Resources.LNRes._7844_CtaPagarPM & SerieReferencia & Referenciafin & My.Resources.LNRes._7836_inversinporcto & CtaContable
                End If

                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = eEstatusDocto.CCP Then
                    polizainfo.ReferenciaMovto = My.Resources.LNRes._7924_Pago_Facturas & SerieReferencia & Referenciafin & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty)
                ElseIf Estatus <> eEstatusDocto.Cancelado Then
                    polizainfo.ReferenciaMovto = If(Estatus = eEstatusDocto.Plazo, My.Resources.LNRes._7790_Anticipo_FPUE_FOLIO & SerieReferencia & Referenciafin & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty), My.Resources.LNRes._7924_Pago_Facturas & SerieReferencia & Referenciafin & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty))
                End If

                ' The description is read directly from whatever GetCuentaInfo returns for this
                ' account key.
                ctainfo = New DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(polizinfo.CveCtaContable)
                polizainfo.DescripCuenta = ctainfo.Descripcion

                polizainfo.SerieReferencia = SerieReferencia
                ' Only an exactly empty department is replaced by the resource default. A
                ' whitespace-only value is kept as is.
                polizainfo.CveDepartamento = IIf(Departamento = String.Empty, My.Resources.LNRes._4749_1, Departamento)
                polizainfo.CopaConceptoServicio = CveConceptoServicio
                ' fc is set by ContabilizaPFCxC_ALDEVIAPOLIZA_AUX before any line is built.
                ' Calling this method without that step leaves the DateTime default.
                polizainfo.FechaPoliza = fc
                polizainfo.FechaMovto = Now
                polizainfo.FolioPoliza = 0
                ' When the call comes from the policy form, the number is left at 0. Otherwise the
                ' folio passed by the caller is used, which the posting method sets to the invoice
                ' folio.
                polizainfo.NumPoliza = If(frmGenPoliza, 0, FolioPoliza)
                polizainfo.IdCapturaContable = Me.IdCapturaContable
                polizainfo.NumMovimiento = 1
                ' Receivable side rules. On cancellation, Plazo posts to Cargo and any other
                ' status to Credito. Otherwise, a negative amount goes to Cargo for Plazo and
                ' Credito for others, using its absolute value. A non-negative amount goes to
                ' Credito only for Pagado and to Cargo otherwise. Example: -50 with Pagado gives
                ' Credito 50.
                If EsCancelacion Then
                    If Estatus = eEstatusDocto.Plazo Then
                        polizainfo.Credito = 0.0
                        polizainfo.Cargo = Importe
                    Else
                        polizainfo.Cargo = 0.0
                        polizainfo.Credito = Importe
                    End If
                Else
                    If Importe < 0 Then
                        If Estatus = eEstatusDocto.Plazo Then
                            polizainfo.Credito = 0.0
                            polizainfo.Cargo = Importe * -1
                        Else
                            polizainfo.Cargo = 0.0
                            polizainfo.Credito = Importe * -1
                        End If
                    Else
                        If Estatus = eEstatusDocto.Pagado Then
                            polizainfo.Credito = Importe
                            polizainfo.Cargo = 0.0
                        Else
                            polizainfo.Cargo = Importe
                            polizainfo.Credito = 0.0
                        End If
                    End If
                End If

                polizainfo.NumReferencia = Referenciafin
                polizainfo.TipoMovimiento = If(String.IsNullOrWhiteSpace(Estatus), eEstatusDocto.Plazo, Estatus)
                polizainfo.ReferPoliza = String.Empty
                polizainfo.MesProceso = Me.MesProceso
                polizainfo.AnioProceso = Me.AnioProceso

                ' Clearing this alias does not affect polizainfo, which is the object returned.
                polizinfo = Nothing

                Return polizainfo

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the income-side entry with the same search keys, status, department and date
        ''' handling as SetPolizaInfo. It differs in the non-cancelled reference text set first and
        ''' in its Cargo and Credito rules.
        ''' </summary>
        Private Overloads Function SetPolizaInfo2(ByVal CtaContable As String, ByVal Referenciafin As Integer, ByVal Importe As Double, ByVal FolioPoliza As Integer,
                                                 ByVal SerieReferencia As String, ByVal Departamento As String, ByVal CveConceptoServicio As String, ByVal EsCancelacion As Boolean,
                                                  Estatus As String, TotalAPagar As String, ByVal frmGenPoliza As Boolean) As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo

            Try
                Dim polizainfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
                Dim polizinfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo = polizainfo, ctainfo As EntityObjects.DefaultBooks.CLS_CuentaContableInfo

                Dim Letra As String = String.Empty

                If Not String.IsNullOrWhiteSpace(Estatus) Then
                    Select Case Estatus
                        Case eEstatusDocto.Cancelado
                            Letra = My.Resources.LNRes._7845_CA
                        Case eEstatusDocto.Plazo
                            Letra = My.Resources.LNRes._7805_AC
                    End Select
                    polizainfo.CveBusqueda1 = Letra
                    polizainfo.CveBusqueda2 = Letra
                Else
                    Letra = My.Resources.LNRes._2940_NA
                    polizainfo.CveBusqueda1 = Letra
                    polizainfo.CveBusqueda2 = Letra
                End If

                If EsCancelacion Then
                    polizainfo.CveBusqueda1 = If(Not String.IsNullOrWhiteSpace(Estatus), My.Resources.LNRes._7920_FCCP, My.Resources.LNRes._7877_FCP)
                    polizainfo.CveBusqueda2 = If(Not String.IsNullOrWhiteSpace(Estatus), My.Resources.LNRes._7920_FCCP, My.Resources.LNRes._7877_FCP)
                End If

                polizainfo.Estatus = If(String.IsNullOrWhiteSpace(Estatus), eEstatusDocto.Plazo, Estatus)
                polizainfo.CveCtaContable = CtaContable

                polizainfo.EstatusDet = 0

                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = eEstatusDocto.Cancelado Then
                    polizainfo.ReferenciaMovto = My.Resources.LNRes._7885_Cta_Docto_X & SerieReferencia & Referenciafin & My.Resources.LNRes._1207_ & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty)
                Else
                    polizainfo.ReferenciaMovto = My.Resources.LNRes._7824_Cta_Docto_X & SerieReferencia & Referenciafin
                End If

                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = eEstatusDocto.CCP Then
                    polizainfo.ReferenciaMovto = My.Resources.LNRes._7924_Pago_Facturas & SerieReferencia & Referenciafin & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty)
                ElseIf Estatus <> eEstatusDocto.Cancelado Then
                    polizainfo.ReferenciaMovto = If(Estatus = eEstatusDocto.Plazo, My.Resources.LNRes._7790_Anticipo_FPUE_FOLIO & SerieReferencia & Referenciafin & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty), My.Resources.LNRes._7924_Pago_Facturas & SerieReferencia & Referenciafin & If(Not String.IsNullOrWhiteSpace(TotalAPagar), TotalAPagar, String.Empty))
                End If

                ctainfo = New DefaultBooks.CLS_CuentaContableBAL().GetCuentaInfo(polizinfo.CveCtaContable)
                polizainfo.DescripCuenta = ctainfo.Descripcion

                polizainfo.SerieReferencia = SerieReferencia
                polizainfo.CveDepartamento = IIf(Departamento = String.Empty, My.Resources.LNRes._4749_1, Departamento)
                polizainfo.CopaConceptoServicio = CveConceptoServicio
                polizainfo.FechaPoliza = fc
                polizainfo.FechaMovto = Now
                polizainfo.FolioPoliza = 0
                polizainfo.NumPoliza = If(frmGenPoliza, 0, FolioPoliza)
                polizainfo.IdCapturaContable = Me.IdCapturaContable
                polizainfo.NumMovimiento = 1

                ' Income side rules. On cancellation, Plazo posts to Credito and others to Cargo.
                ' Otherwise, a negative amount goes to Credito for Plazo and Cargo for others, as
                ' its absolute value. A non-negative amount goes to Cargo for Plazo and Credito
                ' otherwise. Example: 80 with CCP gives Credito 80.
                If EsCancelacion Then
                    If Estatus = eEstatusDocto.Plazo Then
                        polizainfo.Credito = Importe
                        polizainfo.Cargo = 0.0
                    Else
                        polizainfo.Cargo = Importe
                        polizainfo.Credito = 0.0
                    End If
                Else
                    If Importe < 0 Then
                        If Estatus = eEstatusDocto.Plazo Then
                            polizainfo.Credito = Importe * -1
                            polizainfo.Cargo = 0.0
                        Else
                            polizainfo.Cargo = Importe * -1
                            polizainfo.Credito = 0.0
                        End If
                    Else
                        If Estatus = eEstatusDocto.Plazo Then
                            polizainfo.Credito = 0.0
                            polizainfo.Cargo = Importe
                        Else
                            polizainfo.Cargo = 0.0
                            polizainfo.Credito = Importe
                        End If
                    End If
                End If

                polizainfo.NumReferencia = Referenciafin
                polizainfo.TipoMovimiento = If(String.IsNullOrWhiteSpace(Estatus), eEstatusDocto.Plazo, Estatus)
                polizainfo.ReferPoliza = String.Empty
                polizainfo.MesProceso = Me.MesProceso
                polizainfo.AnioProceso = Me.AnioProceso

                polizinfo = Nothing

                Return polizainfo

            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

    End Class
End Namespace
