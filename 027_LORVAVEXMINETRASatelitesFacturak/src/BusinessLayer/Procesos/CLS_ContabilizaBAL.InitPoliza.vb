' Builds the individual CLS_PolizaInfo journal lines that record an invoice, its bank side, its
' income and customer sides and each concept amount. It also finds an invoice document by series
' and number, reads an advance or financing total from its header, and checks the configured
' license. Every Init builder fills a fresh CLS_PolizaInfo and looks up the account description
' through CLS_CuentaContableBAL. Each builder applies the same cancellation rule: search keys
' become PolizaCancela, the reference text switches to its cancellation prefix, the posting date
' becomes today and the debit and credit sides swap. MesProceso and AnioProceso always come from
' the FechaPoliza argument, so a cancelled line keeps the original period while its date is today.
Imports MinetraLogic
Imports CFDI
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Utilities

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL
    Dim infGeneral As CLS_GeneralConfigInfo

#Region "Procedimientos Privados"
    ''' <summary>
    ''' Builds the bank-side charge line with NumMovimiento 0. The stored account key is the
    ''' CveDepartamento argument, while the description is read for Cuenta. The department falls
    ''' back to GEN when DepartamentoContabiliza is blank or whitespace. Example: Cargo 500 gives
    ''' Cargo 500 and Credito 0; with CancelaFactura it gives Cargo 0 and Credito 500.
    ''' </summary>
    Private Function InitPolizaCargoBancoNoConsecutivo(ByVal Cuenta As String, ByVal NumReferencia As String, ByVal Cargo As Double, ByVal CveDepartamento As String, ByVal NumPoliza As String, ByVal FechaPoliza As Date,
                                                       ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer,
                                                       ByVal CancelaFactura As Boolean, ByVal DepartamentoContabiliza As String) As CLS_PolizaInfo
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            With PolizaInfo

                'Tipo Póliza

                .CveBusqueda1 = enumTipoPoliza.PolizaNormal
                .CveBusqueda2 = enumTipoPoliza.PolizaNormal

                If CancelaFactura Then
                    .CveBusqueda1 = enumTipoPoliza.PolizaCancela
                    .CveBusqueda2 = enumTipoPoliza.PolizaCancela
                End If


                .Estatus = enumStatusPoliza.Capturado
                .CveCtaContable = CveDepartamento
                .CveDepartamento = If(Not String.IsNullOrWhiteSpace(DepartamentoContabiliza), DepartamentoContabiliza, enumDepartamento.GEN)
                .EstatusDet = 0
                ' The lookup result is used without a Nothing check, so Cuenta must name an
                ' account the lookup can return; any exception from it propagates to the caller.
                Dim CuentaInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(Cuenta)
                .DescripCuenta = CuentaInfo.Descripcion

                ' The reference text is prefix, reference number, middle text, account and suffix;
                ' the cancellation branch below replaces only the prefix.
                .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA02 & NumReferencia & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA03 & Cuenta & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA04

                If CancelaFactura Then
                    .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_NCFACTURA02 & NumReferencia & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA03 & Cuenta & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA04
                End If

                .FechaPoliza = FechaPoliza
                ' Cancellation posts on today's date, but MesProceso and AnioProceso below still
                ' use the FechaPoliza argument, so the period stays that of the original document.
                If CancelaFactura Then .FechaPoliza = Now.Date
                ' FechaMovto keeps the full current timestamp, while FechaPoliza is date-only when
                ' cancelling.
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumPoliza
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 0
                .Cargo = Cargo
                .Credito = 0
                ' A cancellation reverses the normal charge by moving the same amount to the
                ' credit side.
                If CancelaFactura Then
                    .Cargo = 0
                    .Credito = Cargo
                End If
                .NumReferencia = NumReferencia

                .ReferPoliza = String.Empty
                .MesProceso = Month(FechaPoliza)
                .AnioProceso = Year(FechaPoliza)
            End With
            Return PolizaInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Builds the bank line for the opposite side: normal lines credit the bank and cancellations
    ''' charge it. Unlike the charge builder, the department is always GEN and SerieReferencia is
    ''' stored. Example: Credito 300 gives Cargo 0 and Credito 300; cancelled, it gives Cargo 300
    ''' and Credito 0, dated today.
    ''' </summary>
    Private Function InitPolizaCreditoBancoNoConsecutivo(ByVal Cuenta As String, ByVal NumReferencia As String, ByVal Credito As Double, ByVal CveDepartamento As String, ByVal NumPoliza As String, ByVal FechaPoliza As Date,
                                                         ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer,
                                                         ByVal SerieReferencia As String, ByVal CancelaFactura As Boolean) As CLS_PolizaInfo
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            With PolizaInfo
                'Tipo Póliza

                .CveBusqueda1 = enumTipoPoliza.PolizaNormal
                .CveBusqueda2 = enumTipoPoliza.PolizaNormal

                If CancelaFactura Then
                    .CveBusqueda1 = enumTipoPoliza.PolizaCancela
                    .CveBusqueda2 = enumTipoPoliza.PolizaCancela
                End If


                .Estatus = enumStatusPoliza.Capturado
                ' As in the charge builder, the account key comes from the CveDepartamento
                ' argument while the description is looked up for Cuenta.
                .CveCtaContable = CveDepartamento
                .CveDepartamento = enumDepartamento.GEN
                .EstatusDet = 0
                Dim CuentaInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(Cuenta)
                .DescripCuenta = CuentaInfo.Descripcion

                .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_BANCO_02 & NumReferencia & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA03 & Cuenta & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA04

                If CancelaFactura Then
                    .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_NCBANCO_02 & NumReferencia & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA03 & Cuenta & MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA04
                End If

                .FechaPoliza = FechaPoliza
                If CancelaFactura Then .FechaPoliza = Now.Date
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumPoliza
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 0
                .Cargo = 0
                .Credito = Credito
                If CancelaFactura Then
                    .Cargo = Credito
                    .Credito = 0
                End If
                .NumReferencia = NumReferencia
                .SerieReferencia = SerieReferencia
                .ReferPoliza = String.Empty
                .MesProceso = Month(FechaPoliza)
                .AnioProceso = Year(FechaPoliza)
            End With
            Return PolizaInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns True when the configured serial equals a fixed text or the project code converts to
    ''' a fixed number; otherwise, or on any exception, it returns False.
    ''' </summary>
    Private Function ValidaLicencia() As Boolean
        Try
            Dim sLicense As String = CONFIG.LicenseCode 'licencia a validar
            ' Or evaluates both operands, so a ProjectCode that CDbl cannot convert throws and the
            ' function returns False even when the serial matches.
            If CONFIG.LicenseSerial = "<SERIAL_LICENCIA>" Or CDbl(CONFIG.ProjectCode) = 94646 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "Procesos Facturas"
    ''' <summary>
    ''' Crea un objeto de Factura basado en la serie y numero de factura
    ''' </summary>
    ''' <param name="SerieFactura">Número de serie a buscar</param>
    ''' <param name="NumFactura">Número de factura a buscar</param>
    ''' <returns>CLS_Book_Document Si encontro factura</returns>
    ''' <remarks></remarks>
    Public Function ObtenInfoFACTURA(SerieFactura As String, NumFactura As String) As CLS_Book_Document
        ' Resolves the series to its book, then finds the document number inside that book with a
        ' filter built from number and series. A series whose BookId is not positive falls through
        ' and returns Nothing, while a missing document raises an exception instead.
        Try
            Dim infOSerieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(SerieFactura)
            If infOSerieInfo.BookId > 0 Then
                Dim BOokBAL As New CLS_Book()
                Dim numDoc As Integer = BOokBAL.GetNumDocFromFilter(infOSerieInfo.BookId, String.Format(MESSAGE_FILTRO_SERIENUMFACTURA_AR, NumFactura, SerieFactura))
                ' A non-positive number from the filter means no match, reported with both series
                ' and number in the message.
                If numDoc <= 0 Then Throw New Exception(String.Format(MESSAGGE_NO_ENCONTRODOCUMENTO_CONSULTA, SerieFactura, NumFactura))
                Dim bokdoc As New CLS_Book_Document(BOokBAL.GetBook(infOSerieInfo.BookId))
                bokdoc.SetNumDocto(numDoc)
                ' The header table is checked after SetNumDocto, so a selected number with no
                ' header rows is treated as not found.
                If bokdoc.dtEnc Is Nothing OrElse bokdoc.dtEnc.Rows.Count <= 0 Then Throw New Exception(String.Format("Documento {0}{1} no encontrado.", SerieFactura, NumFactura))
                Return bokdoc
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Reads the header's advance total, falling back to the financing total. It returns 0 for a
    ''' missing document, an empty header table, or when neither column holds a value, because
    ''' returning Nothing from a Double function yields 0.
    ''' </summary>
    Private Function GetTotalAnticipoFinanciamiento(book_doc As CLS_Book_Document) As Double
        If Not book_doc Is Nothing AndAlso book_doc.dtEnc IsNot Nothing AndAlso book_doc.dtEnc.Rows.Count > 0 Then
            Dim encRow As DataRow = book_doc.dtEnc.Rows(0)
            If encRow IsNot Nothing Then
                Dim Totaltotal As Double = 0
                ' The advance column wins only when it exists and is non-null; if it exists but
                ' holds DBNull, the ElseIf still tries the financing column.
                If encRow.Table.Columns.Contains(CONST_TOTALANTICIPO_DB) AndAlso Not IsDBNull(encRow(CONST_TOTALANTICIPO_DB)) Then
                    Totaltotal = encRow(CONST_TOTALANTICIPO_DB)
                ElseIf encRow.Table.Columns.Contains(CONST_TOTALFINANCIAMIENTO_DB) Then
                    If Not IsDBNull(encRow(CONST_TOTALFINANCIAMIENTO_DB)) Then
                        Totaltotal = encRow(CONST_TOTALFINANCIAMIENTO_DB)
                    End If
                End If
                Return Totaltotal
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Builds the income-account credit line with NumMovimiento 1. Its reference is prefix, series
    ''' and number, and both the account key and the description come from Cuenta. Example: Credito
    ''' 1000 gives Credito 1000; cancelled, it gives Cargo 1000 dated today.
    ''' </summary>
    Private Function InitPolizaCreditoIngreso(ByVal Cuenta As String, ByVal NumReferencia As String, ByVal Credito As Double, ByVal NumPoliza As String, ByVal SerieReferencia As String, ByVal FechaPoliza As Date,
                                                           ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer,
                                                            ByVal CancelaFactura As Boolean) As CLS_PolizaInfo
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            With PolizaInfo
                'Tipo Póliza

                .CveBusqueda1 = enumTipoPoliza.PolizaNormal
                .CveBusqueda2 = enumTipoPoliza.PolizaNormal
                If CancelaFactura Then
                    .CveBusqueda1 = enumTipoPoliza.PolizaCancela
                    .CveBusqueda2 = enumTipoPoliza.PolizaCancela
                End If


                .Estatus = enumStatusPoliza.Capturado
                .CveCtaContable = Cuenta
                .CveDepartamento = enumDepartamento.GEN
                .EstatusDet = 0
                Dim CuentaInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(Cuenta)
                .DescripCuenta = CuentaInfo.Descripcion

                .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_AR & SerieReferencia & NumReferencia

                If CancelaFactura Then
                    .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_NC_AR & SerieReferencia & NumReferencia
                End If
                .FechaPoliza = FechaPoliza
                If CancelaFactura Then .FechaPoliza = Now.Date
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                .NumPoliza = NumPoliza
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .Cargo = 0
                .Credito = Credito
                If CancelaFactura Then
                    .Cargo = Credito
                    .Credito = 0
                End If
                .NumReferencia = NumReferencia
                .SerieReferencia = SerieReferencia
                ' TipoMovimiento is filled with the Capturado value of the status enum, the same
                ' value as Estatus.
                .TipoMovimiento = enumStatusPoliza.Capturado
                .ReferPoliza = String.Empty
                .MesProceso = Month(FechaPoliza)
                .AnioProceso = Year(FechaPoliza)
            End With
            Return PolizaInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Builds the customer line, where the sign of Credito picks both the account and the side, and
    ''' amounts are stored as absolute values.
    ''' </summary>
    Private Function InitPolizaCreditoClienteSType(ByVal Cuenta As String, ByVal CveCuentaType As String, ByVal NumReferencia As String, ByVal Credito As Double, ByVal NumPoliza As String, ByVal SerieReferencia As String,
                                                   ByVal MonedaReferenciaInfo As String, ByVal ParidadReferencia As Decimal, ByVal UUIDxmlInfo As String, ByVal FechaPoliza As Date,
                                                   ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer,
                           ByVal CancelaFactura As Boolean) As CLS_PolizaInfo
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            With PolizaInfo

                .CveBusqueda1 = enumTipoPoliza.PolizaNormal
                .CveBusqueda2 = enumTipoPoliza.PolizaNormal

                If CancelaFactura Then
                    .CveBusqueda1 = enumTipoPoliza.PolizaCancela
                    .CveBusqueda2 = enumTipoPoliza.PolizaCancela
                End If


                .Estatus = enumStatusPoliza.Capturado
                .CveDepartamento = enumDepartamento.GEN
                .EstatusDet = 0

                .FechaPoliza = FechaPoliza
                If CancelaFactura Then .FechaPoliza = Now.Date
                .FechaMovto = Now


                ' Positive amounts credit Cuenta; zero or negative amounts are charged to
                ' CveCuentaType. Example: -150 goes to CveCuentaType as Cargo 150, and as Credito
                ' 150 when cancelled. Zero takes the CveCuentaType branch with both sides 0.
                If Credito > 0 Then
                    .CveCtaContable = Cuenta
                    Dim CuentaInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(Cuenta)
                    .DescripCuenta = CuentaInfo.Descripcion

                    .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_CLIENTE & SerieReferencia & NumReferencia
                    If CancelaFactura Then
                        .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_NCCLIENTE & SerieReferencia & NumReferencia
                    End If

                    .Cargo = 0
                    .Credito = Math.Abs(Credito)
                    If CancelaFactura Then
                        .Cargo = Math.Abs(Credito)
                        .Credito = 0
                    End If
                Else
                    ' This branch uses its own reference prefixes, so the two sides of the
                    ' customer line can be told apart by their reference text.
                    .CveCtaContable = CveCuentaType
                    Dim CuentaTypeInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(CveCuentaType)
                    .DescripCuenta = CuentaTypeInfo.Descripcion

                    .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_CLIENTE02 & SerieReferencia & NumReferencia
                    If CancelaFactura Then
                        .ReferenciaMovto = MESSAGE_CUENTA_REFERENCIAMOVTO_NCCLIENTE02 & SerieReferencia & NumReferencia
                    End If

                    .Cargo = Math.Abs(Credito)
                    .Credito = 0
                    If CancelaFactura Then
                        .Cargo = 0
                        .Credito = Math.Abs(Credito)
                    End If
                End If

                .FolioPoliza = FolioPoliza
                .NumPoliza = NumPoliza
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                .NumReferencia = NumReferencia
                .SerieReferencia = SerieReferencia
                .TipoMovimiento = enumStatusPoliza.Capturado
                .ReferPoliza = String.Empty
                ' Among the builders here, only this customer line carries currency, exchange rate
                ' and UUID.
                .Moneda = MonedaReferenciaInfo
                .Paridad = ParidadReferencia
                .UUIDxml = UUIDxmlInfo
                ' The period comes from the argument date, not from the today's date set above for
                ' cancellations.
                .MesProceso = Month(FechaPoliza)
                .AnioProceso = Year(FechaPoliza)
            End With
            Return PolizaInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a concept line. The sign of Importe decides the side, and cancellation reverses it.
    ''' </summary>
    Private Function InitPolizaMovimientoConcepto(ByVal Cuenta As String, ByVal Importe As Double, ByVal NumReferencia As String, ByVal SerieReferencia As String, ByVal FechaPoliza As Date,
                                                  ByVal FolioPoliza As Long, ByVal IdCapturaContable As Integer, ByVal CancelaFactura As Boolean,
                                                  ByVal ConceptoServicio As String, ByVal NumMovimiento As Integer) As CLS_PolizaInfo
        Try
            Dim PolizaInfo As New CLS_PolizaInfo
            With PolizaInfo
                'Tipo Póliza

                .CveBusqueda1 = enumTipoPoliza.PolizaNormal
                .CveBusqueda2 = enumTipoPoliza.PolizaNormal

                If CancelaFactura Then
                    .CveBusqueda1 = enumTipoPoliza.PolizaCancela
                    .CveBusqueda2 = enumTipoPoliza.PolizaCancela
                End If


                ' Both the account key and the description come from Cuenta, and the reference is
                ' a fixed prefix followed by the account.
                .Estatus = enumStatusPoliza.Capturado
                .CveCtaContable = Cuenta
                .CveDepartamento = enumDepartamento.GEN
                .EstatusDet = 0
                Dim CuentaInfo As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(Cuenta)
                .DescripCuenta = CuentaInfo.Descripcion

                .ReferenciaMovto = "<REFERENCIA_MOVTO>" & Cuenta

                If CancelaFactura Then
                    .ReferenciaMovto = "<REFERENCIA_MOVTO_CANCELA>" & Cuenta
                End If

                .FechaPoliza = FechaPoliza
                If CancelaFactura Then .FechaPoliza = Now.Date
                .FechaMovto = Now
                .FolioPoliza = FolioPoliza
                ' The policy number is filled from NumReferencia, since this builder receives no
                ' separate policy-number argument.
                .NumPoliza = NumReferencia
                .IdCapturaContable = IdCapturaContable
                ' A NumMovimiento of zero or less falls back to 1, so callers may pass 0 when only
                ' one concept line is built.
                .NumMovimiento = If(NumMovimiento > 0, NumMovimiento, 1)
                ' CopaConceptoServicio keeps its default when ConceptoServicio is blank or
                ' whitespace.
                If Not String.IsNullOrWhiteSpace(ConceptoServicio) Then
                    .CopaConceptoServicio = ConceptoServicio
                End If
                ' On cancellation the sides swap. For example, -80 is stored as Cargo 80.
                If CancelaFactura Then
                    If Importe < 0 Then
                        .Cargo = Importe * -1
                        .Credito = 0
                    Else
                        .Cargo = 0
                        .Credito = Importe
                    End If
                ElseIf Importe < 0 Then
                    .Cargo = 0
                    .Credito = Importe * -1
                Else
                    .Cargo = Importe
                    .Credito = 0
                End If
                .NumReferencia = NumReferencia
                .SerieReferencia = SerieReferencia
                .ReferPoliza = String.Empty
                .MesProceso = Month(FechaPoliza)
                .AnioProceso = Year(FechaPoliza)
            End With
            Return PolizaInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
End Namespace
