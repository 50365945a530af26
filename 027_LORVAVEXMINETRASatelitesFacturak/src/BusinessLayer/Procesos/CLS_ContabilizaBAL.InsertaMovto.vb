' Builds journal-entry lines (CLS_PolizaInfo) for invoices and records customer payments as one
' saved policy. The two row-based builders each turn an invoice DataRow into one line; for a
' concept line they also use the concept row and the product it names. A BusqAuxiliar equal to
' CtesBooks.BusqAuxiliarProv switches the search keys, the reference prefix, the policy date and
' the debit/credit side. ContabilizaPagoCxC checks the policy date against the loaded process
' period and takes the next folio for that date's year and month. It then gathers lines from
' InsertaMovto overloads with other argument lists and saves them in one call.
Imports LORVAVEX.MINETRA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.Tools
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.SAT.CFDI
Imports LORVAVEX.EVRERA.Enumeraciones
Imports LORVAVEX.CFD
Imports LORVAVEX.MINETRA.eFacturas.EntityObjects
Imports LORVAVEX.MINETRA.eFacturas.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL

    ''' <summary>
    ''' Returns one line for the invoice total against CveCtaContable. For a customer the total goes
    ''' to Cargo and FechaPoliza is FechaFactura. For a provider the total goes to Credito and
    ''' FechaPoliza is FechaCaptura. NumMovimiento is always 2, and IdCapturaContable comes from
    ''' class state, so it must be set before this runs.
    ''' </summary>
    Private Function InsertaMovto(ByVal BusqAuxiliar As String, ByVal Dt As DataRow, ByVal CveCtaContable As String, ByVal NextFolio_Poliza As Integer) As CLS_PolizaInfo
        Try
            Dim v As CLS_PolizaInfo = New CLS_PolizaInfo
            With v
                .CveBusqueda1 = CtesFacturas.FacturaCta
                .CveBusqueda2 = CtesFacturas.FacturaCta
                ' Any BusqAuxiliar other than the provider constant keeps the customer search keys
                ' set above.
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .CveBusqueda1 = CtesFacturas.FacturaCtaProv
                    .CveBusqueda2 = CtesFacturas.FacturaCtaProv
                End If
                .Estatus = CtesBooks.NoPolizado
                .CveCtaContable = CveCtaContable
                .CveDepartamento = CtesBooks.SinDep
                .EstatusDet = 0

                ' The line's DescripCuenta is copied from the account record fetched with the same
                ' key the line carries.
                Dim _CuentaContable As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(CveCtaContable)

                .DescripCuenta = _CuentaContable.Descripcion
                ' The reference is the prefix, then Serie and Folio run together, a tab, and the
                ' invoice number, passed to StringLimit with 150. Serie "A", Folio 15 and
                ' NumFactura 15 give the prefix followed by "A15", a tab and "15".
                .ReferenciaMovto = StringLimit(CtesBooks.DesdeCliente & Dt(CtesFacturas.Serie) & Dt(CtesFacturas.Folio) & vbTab & Dt(CtesFacturas.NumFactura), 150)
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .ReferenciaMovto = StringLimit(CtesBooks.DesdeProveedores & Dt(CtesFacturas.Serie) & Dt(CtesFacturas.Folio) & vbTab & Dt(CtesFacturas.NumFactura), 150)
                End If
                .FechaPoliza = Dt(CtesFacturas.FechaFactura)
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .FechaPoliza = Dt(CtesFacturas.FechaCaptura)
                End If
                .FechaMovto = Now
                .FolioPoliza = NextFolio_Poliza
                .NumPoliza = Dt(CtesFacturas.Folio)
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 2
                .Cargo = Dt(CtesFacturas.Total)
                .Credito = 0
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .Cargo = 0
                    .Credito = Dt(CtesFacturas.Total)
                End If
                .NumReferencia = 0
                .ReferPoliza = String.Empty
                ' Month and year come from FechaFactura in both cases, even when FechaPoliza was
                ' taken from FechaCaptura.
                .MesProceso = Month(Dt(CtesFacturas.FechaFactura))
                .AnioProceso = Year(Dt(CtesFacturas.FechaFactura))
            End With
            Return v
        Catch ex As Exception
            ' Only the message is carried into the new exception; the original type, stack and
            ' inner exception are not attached.
            Throw New Exception(String.Format("{0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Builds one line for a single invoice concept. The account and department come from the
    ''' product the concept's NoIdentificacion names, the amount is the concept's Importe, and
    ''' NumMovimiento is the caller's TipoMovto, so several concepts can share one folio with
    ''' distinct movement numbers.
    ''' </summary>
    Private Function InsertaMovtoConcepto(ByVal BusqAuxiliar As String, ByVal Dt As DataRow, ByVal DtConcepto As DataRow, ByVal NextFolio_Poliza As Integer, ByVal TipoMovto As Integer) As CLS_PolizaInfo
        Try
            Dim _TipoProd As String = DtConcepto(CtesFacturas.NoIdentificacion)
            ' The product row supplies CveCtaContable, CveDepartamento and CveCtaNumber for the
            ' fields below.
            Dim _DtProd As DataRow = ObtenProducto(_TipoProd)
            Dim V As CLS_PolizaInfo = New CLS_PolizaInfo
            With V
                .CveBusqueda1 = CtesFacturas.FacturaCta
                .CveBusqueda2 = CtesFacturas.FacturaCta
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .CveBusqueda1 = CtesFacturas.FacturaCtaProv
                    .CveBusqueda2 = CtesFacturas.FacturaCtaProv
                End If
                .Estatus = CtesBooks.NoPolizado
                .CveCtaContable = _DtProd(BusCtes.CveCtaContable).ToString.Trim
                ' IIf evaluates both branches, but both read the same column, so a blank or
                ' whitespace-only department falls back to SinDep.
                .CveDepartamento = IIf(String.IsNullOrEmpty(_DtProd(BusCtes.CveDepartamento).ToString.Trim), CtesBooks.SinDep,
                                                                      _DtProd(BusCtes.CveDepartamento).ToString.Trim)
                .EstatusDet = 0

                Dim _CuentaContable As CLS_CuentaContableInfo = New CLS_CuentaContableBAL().GetCuentaInfo(.CveCtaContable)

                .DescripCuenta = _CuentaContable.Descripcion
                ' Unlike the total line, this reference ends with the product identifier and its
                ' CveCtaNumber instead of the invoice number.
                .ReferenciaMovto = StringLimit(CtesBooks.DesdeCliente & Dt(CtesFacturas.Serie) & Dt(CtesFacturas.Folio) & vbTab & _TipoProd & " " & _DtProd(BusCtes.CveCtaNumber).ToString.Trim, 150)
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .ReferenciaMovto = StringLimit(CtesBooks.DesdeProveedores & Dt(CtesFacturas.Serie) & Dt(CtesFacturas.Folio) & vbTab & _TipoProd & " " & _DtProd(BusCtes.CveCtaNumber).ToString.Trim, 150)
                End If
                .FechaPoliza = Dt(CtesFacturas.FechaFactura)
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .FechaPoliza = Dt(CtesFacturas.FechaCaptura)
                End If
                .FechaMovto = Now
                .FolioPoliza = NextFolio_Poliza
                .NumPoliza = Dt(CtesFacturas.Folio)
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = TipoMovto
                .Cargo = DtConcepto(CtesFacturas.Importe)
                .Credito = 0
                If BusqAuxiliar = CtesBooks.BusqAuxiliarProv Then
                    .Cargo = 0
                    .Credito = DtConcepto(CtesFacturas.Importe)
                End If
                .NumReferencia = 0
                .ReferPoliza = String.Empty
                .MesProceso = Month(Dt(CtesFacturas.FechaFactura))
                .AnioProceso = Year(Dt(CtesFacturas.FechaFactura))
            End With
            Return V
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar obtener la informacion DT {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Records a payment received against a customer invoice and returns the folio the saved policy
    ''' lines were given.
    ''' </summary>
    Public Function ContabilizaPagoCxC(ByVal UUID As String,
                                       ByVal CveCtaCliente As String, ByVal NumFactura As Integer,
                                       ByVal CveCtaBanco As String, ByVal CantidadAbonar As Double,
                                       ByVal CantidadIvaTrasladado As Double, ByVal FechaPoliza As Date) As Integer
        Try
            Dim ListaMovtosPoliza As New List(Of CLS_PolizaInfo)
            Dim IdCaptura As Integer = ObtenIdCapturaDePoliza()
            ' This loads MesProceso and AnioProceso, which the date check below reads, so it must
            ' run first.
            Call CargaMesAñoProceso()
            ' A date outside the process period passes only if its year is later, or it is in the
            ' process year and its month is not earlier than the process month. With period
            ' 5/2024, 3/2024 and 8/2023 throw and 7/2024 passes.
            If Month(FechaPoliza) <> MesProceso OrElse Year(FechaPoliza) <> AnioProceso Then
                If Year(FechaPoliza) > AnioProceso OrElse (Year(FechaPoliza) = AnioProceso AndAlso Month(FechaPoliza) >= MesProceso) Then
                Else
                    Throw New Exception("La fecha de Poliza es diferente al Mes Proceso " & MesProceso & " o al Año Proceso " & AnioProceso & ". Verifique esto por favor.")
                End If
            End If
            ' The customer book must have a header row for document 1, or the payment is rejected
            ' with ProdServNoDisponible.
            Dim _CoreBAL As New CLS_Book_Document(New CLS_Book().GetBook(CtesBooks.BookCliente))
            _CoreBAL.SetNumDocto(1)
            If _CoreBAL.dtEnc Is Nothing OrElse _CoreBAL.dtEnc.Rows.Count <= 0 Then
                Throw New Exception(CtesFacturas.ProdServNoDisponible)
            End If
            ' The folio sequence is chosen by the policy date's year and month, which the check
            ' above allows to be later than the process period.
            Dim Folio = (New CLS_PolicyBAL With {.ConnectionString = ConnectionString}).GetNextFolio_Serie_AnioMesProceso(Year(FechaPoliza), Month(FechaPoliza), IdCaptura)
            ' The invoice number doubles as the deposit number on every line.
            Dim NumeroDeposito As Integer = NumFactura
            Dim CoreBAL As New CLS_Book_Document(New CLS_Book().GetBook(CtesBooks.BookCliente))
            CoreBAL.SetNumDocto(1)
            If CoreBAL.dtEnc Is Nothing OrElse CoreBAL.dtEnc.Rows.Count <= 0 Then
                Throw New Exception(CtesFacturas.ProdServNoDisponible)
            End If
            ' Both IVA accounts are read from the first header row of the customer book.
            Dim CtaContable_CadenasNuevas As String = CoreBAL.dtEnc.Rows(0)(CtesFacturas.CtaContableFacturList).ToString.Trim
            Dim CtaContable_IvaTrasladado As String = CoreBAL.dtEnc.Rows(0)(CtesFacturas.CtaContableFacturIva).ToString.Trim
            ' The first two lines both carry CantidadAbonar: one on the bank account and one on
            ' the customer account tagged with the trimmed UUID.
            ListaMovtosPoliza.Add(InsertaMovto(CveCtaBanco, CantidadAbonar, NumeroDeposito, FechaPoliza, IdCaptura, Folio, False, String.Empty, String.Empty, 0))
            ListaMovtosPoliza.Add(InsertaMovto(UUID.ToString.Trim, CveCtaCliente, NumFactura, CantidadAbonar, NumeroDeposito, String.Empty, String.Empty, 0, FechaPoliza, Folio, IdCaptura, False, String.Empty, String.Empty, 0))
            ' The True argument makes the comparison case-insensitive. The two IVA lines, both for
            ' CantidadIvaTrasladado, are added only when the header's IvaTrasladadoFacturList
            ' equals SinIva; otherwise the policy has two lines.
            If String.Compare(CoreBAL.dtEnc.Rows(0)(CtesFacturas.IvaTrasladadoFacturList), SinIva, True) = 0 Then
                ListaMovtosPoliza.Add(InsertaMovto(CveCtaCliente, NumFactura, CantidadIvaTrasladado, CtaContable_CadenasNuevas, NumeroDeposito, FechaPoliza, Folio, IdCaptura, False, CtesBooks.SinDep))
                ListaMovtosPoliza.Add(InsertaMovto(CveCtaCliente, NumFactura, CantidadIvaTrasladado, CtaContable_IvaTrasladado, NumeroDeposito, FechaPoliza, Folio, IdCaptura, String.Empty, False))
            End If
            Dim polizabal As New CLS_PolizaBAL(CtesBooks.PolizasPolizaNombre)
            ' All lines are passed to Save together, with Nothing as the second argument.
            polizabal.Save(ListaMovtosPoliza, Nothing)
            Return Folio
        Catch ex As Exception
            ' Throw ex rethrows the same exception object, and .NET restarts its stack trace at
            ' this line.
            Throw ex
        End Try
    End Function
End Class
End Namespace
