' Builds unsaved journal-entry lines (CLS_PolizaInfo) from one invoice DataRow: one line each for
' the impuesto derecho, ISR, withheld IVA, tip, and complement or contravalor amounts. Every
' builder starts the same way. It looks up the account description through CLS_CuentaContableBAL,
' builds reference text from series, folio and razón social, and stamps the class's
' IdCapturaContable. A cancellation status then moves the amount to the opposite side and switches
' the date to the cancellation date. Callers collect and persist the returned entries. MesProceso
' and AnioProceso are always set last, so they follow the final FechaPoliza.
#Region "Imports"
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Constants
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.EVRERA
#End Region

Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const CONST_TOTALANTICIPO_DB As String = "CONST_TOTALANTICIPO_DB"
    Private Const CONST_TOTALFINANCIAMIENTO_DB As String = "CONST_TOTALFINANCIAMIENTO_DB"
    ''' <summary>
    ''' The value of this constant is its own name. Inserta_Faltantes compares the currency column
    ''' against it in the non-MN branch of its exchange-rate calculation.
    ''' </summary>
    Private Const CT_US As String = "CT_US"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_AR As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_AR"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_BANCO_02 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_BANCO_02"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_CLIENTE As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_CLIENTE"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_CLIENTE02 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_CLIENTE02"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA02 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA02"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA03 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA03"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA04 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_FACTURA04"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_NCBANCO_02 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_NCBANCO_02"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_NCCLIENTE As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_NCCLIENTE"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_NCCLIENTE02 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_NCCLIENTE02"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_NCFACTURA02 As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_NCFACTURA02"
    Private Const MESSAGE_CUENTA_REFERENCIAMOVTO_NC_AR As String = "MESSAGE_CUENTA_REFERENCIAMOVTO_NC_AR"
    Private Const MESSAGE_FILTRO_SERIENUMFACTURA_AR As String = "MESSAGE_FILTRO_SERIENUMFACTURA_AR"
    Private Const MESSAGGE_NO_ENCONTRODOCUMENTO_CONSULTA As String = "MESSAGGE_NO_ENCONTRODOCUMENTO_CONSULTA"
    Private Const SinIva As String = "SinIva"

#Region "Atributos y Propiedades"
#End Region


    ''' <summary>
    ''' Builds the line for the impuesto derecho amount, which goes on the credit side, or on the
    ''' debit side when the status is "CAN". The function has no As clause, so callers receive
    ''' Object and must treat it as CLS_PolizaInfo. FolioPoliza is accepted, but FolioPoliza on the
    ''' entry is still set to 0.
    ''' </summary>
    Public Function Inserta_ImpDerecho(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ImpDerecho As String, FhaPoliza As Date, ByVal FolioPoliza As Long)
        Try
            Dim Poliza As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Poliza = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            With Poliza
                .CveBusqueda1 = Constantes.CT_CLIENTE_SINF
                .CveBusqueda2 = Constantes.CT_CLIENTE_SINF
                .Estatus = Constantes.CT_ESTATUS_ACTUAL
                .CveCtaContable = cuenta_ImpDerecho
                .CveDepartamento = Constantes.CT_DEFAULT_CVEDEPTO
                .EstatusDet = 0

                Dim oCtaContable As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                Dim cuenta As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
                ' If the lookup returns Nothing, reading Descripcion throws
                ' NullReferenceException, which the Catch below rewraps with the derecho error
                ' prefix.
                cuenta = oCtaContable.GetCuentaInfo(cuenta_ImpDerecho)
                .DescripCuenta = cuenta.Descripcion

                ' The reference is the message prefix, then series, folio, "-" and razón social,
                ' with 150 passed to StringLimit as the limit. For example, series "A", folio 123
                ' and name "ACME" give the prefix followed by "A123-ACME".
                .ReferenciaMovto = Funciones.StringLimit(Constantes.CT_MSG_IMP_DERECHO & rowFactura.Item(Constantes.CT_SERIE) & rowFactura.Item(Constantes.CT_FOLIO) & "-" & rowFactura.Item(Constantes.CT_RAZON_SOCIAL), 150)
                .FechaPoliza = FhaPoliza
                ' FechaMovto records when the entry was built, while FechaDocumento keeps the
                ' invoice's own date.
                .FechaMovto = Now
                .FechaDocumento = rowFactura.Item(Constantes.CT_FECHA)
                .FolioPoliza = 0
                ' NumPoliza takes the invoice folio; FolioPoliza stays 0 here for later
                ' assignment.
                .NumPoliza = rowFactura.Item(Constantes.CT_FOLIO)
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1 'Siempre 1 para cada póliza
                .Cargo = 0
                ' A DBNull in the derecho column fails on assignment and surfaces through the
                ' Catch rather than as a zero amount.
                .Credito = rowFactura.Item(Constantes.CT_IMP_DERECHO)
                .NumReferencia = 0
                .ReferPoliza = String.Empty
                'Modificar estos dos campos para cuando es Factura a Crédito
                If StatusFactura = "CAN" Then
                    .CveBusqueda1 = Constantes.CT_CREDITO
                    .CveBusqueda2 = Constantes.CT_CREDITO
                    .Cargo = rowFactura.Item(Constantes.CT_IMP_DERECHO)
                    .Credito = 0
                    ' This replaces the caller's FhaPoliza, so a cancellation is booked in the
                    ' period of its cancellation date. A DBNull date makes the CType fail and
                    ' lands in the Catch.
                    .FechaPoliza = CType(rowFactura.Item(Constantes.CT_FECHA_CANCELACION), Date)
                End If

                ' This must come after the cancellation branch. A policy date in March gives
                ' MesProceso 3, taken from the cancellation date when the status is "CAN".
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return Poliza

        Catch ex As Exception
            ' Only ex.Message is appended after the prefix; the caught exception is not attached
            ' as InnerException, so its type and stack are not carried along.
            Throw New Exception(String.Format(Constantes.CT_MSG_ERROR_INSERTA_IMP_DERECHO & ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Same construction as Inserta_ImpDerecho, but with the sides flipped: ISR goes on the debit
    ''' side normally and on the credit side for "CAN".
    ''' </summary>
    Public Function Inserta_ISR(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_ISR As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
        Try
            Dim Poliza As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Poliza = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            With Poliza
                .CveBusqueda1 = Constantes.CT_CLIENTE_SINF
                .CveBusqueda2 = Constantes.CT_CLIENTE_SINF
                .Estatus = Constantes.CT_ESTATUS_ACTUAL
                .CveCtaContable = cuenta_ISR
                .CveDepartamento = Constantes.CT_DEFAULT_CVEDEPTO
                .EstatusDet = 0

                Dim oCtaContable As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                Dim cuenta As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
                cuenta = oCtaContable.GetCuentaInfo(cuenta_ISR)
                .DescripCuenta = cuenta.Descripcion

                .ReferenciaMovto = Funciones.StringLimit(Constantes.CT_MSG_ISR & rowFactura.Item(Constantes.CT_SERIE) & rowFactura.Item(Constantes.CT_FOLIO) & "-" & rowFactura.Item(Constantes.CT_RAZON_SOCIAL), 150)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = rowFactura.Item(Constantes.CT_FECHA)
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item(Constantes.CT_FOLIO)
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1 'Siempre 1 para cada póliza
                ' The ISR column is read again inside the cancellation branch, so both sides draw
                ' on the same row value.
                .Cargo = rowFactura.Item(Constantes.CT_ISR)
                .Credito = 0
                'Modificar estos dos campos para cuando es Factura a Crédito
                If StatusFactura = "CAN" Then
                    .CveBusqueda1 = Constantes.CT_CREDITO
                    .CveBusqueda2 = Constantes.CT_CREDITO
                    .Cargo = 0
                    .Credito = rowFactura.Item(Constantes.CT_ISR)
                    .FechaPoliza = CType(rowFactura.Item(Constantes.CT_FECHA_CANCELACION), Date)
                End If
                ' NumReferencia and ReferPoliza are set after the cancellation branch here; the
                ' order does not matter because that branch does not touch them.
                .NumReferencia = 0
                .ReferPoliza = String.Empty

                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return Poliza

        Catch ex As Exception
            ' The ISR error prefix is concatenated with the caught message, without String.Format.
            Throw New Exception(Constantes.CT_MSG_ERROR_INSERTA_ISR & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the withheld-IVA line following the ISR pattern. The CT_IMP_IVA_RETENIDO amount is a
    ''' debit normally and a credit when the status is exactly "CAN".
    ''' </summary>
    Public Function Inserta_IVARetenido(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_IVARetenido As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
        Try
            Dim Poliza As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Poliza = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            With Poliza
                .CveBusqueda1 = Constantes.CT_CLIENTE_SINF
                .CveBusqueda2 = Constantes.CT_CLIENTE_SINF
                .Estatus = Constantes.CT_ESTATUS_ACTUAL
                .CveCtaContable = cuenta_IVARetenido
                .CveDepartamento = Constantes.CT_DEFAULT_CVEDEPTO
                .EstatusDet = 0

                Dim oCtaContable As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                Dim cuenta As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
                ' The account key is cuenta_IVARetenido; a missing account fails on Descripcion
                ' and is reported with the IVA retenido prefix.
                cuenta = oCtaContable.GetCuentaInfo(cuenta_IVARetenido)
                .DescripCuenta = cuenta.Descripcion

                .ReferenciaMovto = Funciones.StringLimit(Constantes.CT_MSG_IVA_RETENIDO & rowFactura.Item(Constantes.CT_SERIE) & rowFactura.Item(Constantes.CT_FOLIO) & "-" & rowFactura.Item(Constantes.CT_RAZON_SOCIAL), 150)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = rowFactura.Item(Constantes.CT_FECHA)
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item(Constantes.CT_FOLIO)
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1 'Siempre 1 para cada póliza
                .Cargo = rowFactura.Item(Constantes.CT_IMP_IVA_RETENIDO)
                .Credito = 0
                'Modificar estos dos campos para cuando es Factura a Crédito
                If StatusFactura = "CAN" Then
                    .CveBusqueda1 = Constantes.CT_CREDITO
                    .CveBusqueda2 = Constantes.CT_CREDITO
                    .Cargo = 0
                    .Credito = rowFactura.Item(Constantes.CT_IMP_IVA_RETENIDO)
                    ' As in the other builders, the cancellation date drives MesProceso and
                    ' AnioProceso set below.
                    .FechaPoliza = CType(rowFactura.Item(Constantes.CT_FECHA_CANCELACION), Date)
                End If
                .NumReferencia = 0
                .ReferPoliza = String.Empty

                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return Poliza

        Catch ex As Exception
            Throw New Exception(Constantes.CT_MSG_ERROR_INSERTA_IVARETENIDO & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the tip line following the derecho pattern. The CT_AUX_PROPINA amount is a credit
    ''' normally and a debit when the status is "CAN".
    ''' </summary>
    Public Function Inserta_PropinaFront(ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta_Propina As String, ByVal FhaPoliza As Date, ByVal FolioPoliza As Long)
        Try
            Dim Poliza As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            Poliza = New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
            With Poliza
                .CveBusqueda1 = Constantes.CT_CLIENTE_SINF
                .CveBusqueda2 = Constantes.CT_CLIENTE_SINF
                .Estatus = Constantes.CT_ESTATUS_ACTUAL
                .CveCtaContable = cuenta_Propina
                .CveDepartamento = Constantes.CT_DEFAULT_CVEDEPTO
                .EstatusDet = 0

                Dim oCtaContable As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                Dim cuenta As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
                cuenta = oCtaContable.GetCuentaInfo(cuenta_Propina)
                .DescripCuenta = cuenta.Descripcion

                .ReferenciaMovto = Funciones.StringLimit(Constantes.CT_MSG_PROPINA & rowFactura.Item(Constantes.CT_SERIE) & rowFactura.Item(Constantes.CT_FOLIO) & "-" & rowFactura.Item(Constantes.CT_RAZON_SOCIAL), 150)
                .FechaPoliza = FhaPoliza
                .FechaMovto = Now
                .FechaDocumento = rowFactura.Item(Constantes.CT_FECHA)
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item(Constantes.CT_FOLIO)
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1 'Siempre 1 para cada póliza
                .Cargo = 0
                ' The amount comes from the auxiliary tip column, not from a tax column.
                .Credito = rowFactura.Item(Constantes.CT_AUX_PROPINA)
                'Modificar estos dos campos para cuando es Factura a Crédito
                If StatusFactura = "CAN" Then
                    .CveBusqueda1 = Constantes.CT_CREDITO
                    .CveBusqueda2 = Constantes.CT_CREDITO
                    .Cargo = rowFactura.Item(Constantes.CT_AUX_PROPINA)
                    .Credito = 0
                    .FechaPoliza = CType(rowFactura.Item(Constantes.CT_FECHA_CANCELACION), Date)
                End If
                .NumReferencia = 0
                .ReferPoliza = String.Empty

                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year
            End With
            Return Poliza

        Catch ex As Exception
            ' Tip failures are reported with the propinas prefix followed by the original message.
            Throw New Exception(Constantes.CT_MSG_ERROR_INSERTA_PROPINAS & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds a complement or contravalor line, chosen by NvoMovimiento after Trim and ToUpper.
    ''' Unlike the public builders, it takes its date from the row, accepts a department and a
    ''' concept reference, and converts the amount using currency, parity and the CxC configuration.
    ''' It also records RFC, UUID and the XML amount.
    ''' </summary>
    Private Function Inserta_Faltantes(ByVal NvoMovimiento As String, ByVal StatusFactura As String, ByVal rowFactura As DataRow, ByVal cuenta As String, ByVal Departamento As String, ByVal ReferFaltante As String) As CLS_PolizaInfo
        Dim Poliza As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo
        Try
            Poliza = New CLS_PolizaInfo
            With Poliza
                .CveBusqueda1 = Constantes.CT_CLIENTE_SINF
                .CveBusqueda2 = Constantes.CT_CLIENTE_SINF
                .Estatus = Constantes.CT_ESTATUS_ACTUAL
                .CveCtaContable = cuenta
                ' A Nothing, empty or whitespace department falls back to the default department
                ' key.
                .CveDepartamento = If(String.IsNullOrWhiteSpace(Departamento), Constantes.CT_DEFAULT_CVEDEPTO, Departamento)
                .EstatusDet = 0
                Dim oCtaContable As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                Dim InfoCtaContable As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
                InfoCtaContable = oCtaContable.GetCuentaInfo(cuenta)
                .DescripCuenta = InfoCtaContable.Descripcion
                ' Any NvoMovimiento other than the two constants matches no Case, so no reference
                ' text or TipoMovimiento is set here. It also matches nothing in the amount
                ' Selects below.
                Select Case NvoMovimiento.Trim.ToUpper
                    Case Constantes.CT_ID_COMPLEMENTO
                        .ReferenciaMovto = Funciones.StringLimit(Constantes.CT_MSG_COMPLEMENTO & rowFactura.Item(Constantes.CT_SERIE) & rowFactura.Item(Constantes.CT_FOLIO) & "-" & rowFactura.Item(Constantes.CT_RAZON_SOCIAL), 150)
                        ' Only complements carry the folio as NumReferencia and set
                        ' TipoMovimiento; contravalor leaves both unset.
                        .NumReferencia = rowFactura.Item(Constantes.CT_FOLIO)
                        .TipoMovimiento = Constantes.CT_ID_COMPLEMENTO
                    Case Constantes.CT_ID_CONTRAVALOR_MX
                        ' The contravalor reference has no "-" between folio and razón social.
                        Poliza.ReferenciaMovto = Funciones.StringLimit(Constantes.CT_MSG_CONTRAVALOR & rowFactura.Item(Constantes.CT_SERIE) & rowFactura.Item(Constantes.CT_FOLIO) & rowFactura.Item(Constantes.CT_RAZON_SOCIAL), 150)
                End Select
                ' The date comes from the invoice row rather than a caller-supplied date.
                .FechaPoliza = rowFactura.Item(Constantes.CT_FECHA)
                ' The comparison ignores case. A cancellation overrides the search keys and
                ' replaces whichever reference text was built above with the cancellation text,
                ' using the cancellation date.
                If String.Compare(StatusFactura, Constantes.CT_CANCELADO, True) = 0 Then
                    .CveBusqueda1 = Constantes.CT_CREDITO
                    .CveBusqueda2 = Constantes.CT_CREDITO
                    .ReferenciaMovto = Funciones.StringLimit(Constantes.CT_MSG_CANCELACION & rowFactura.Item(Constantes.CT_SERIE) & rowFactura.Item(Constantes.CT_FOLIO) & rowFactura.Item(Constantes.CT_RAZON_SOCIAL), 150)
                    .FechaPoliza = rowFactura.Item(Constantes.CT_FECHA_CANCELACION)
                End If
                .FechaMovto = Now
                .FechaDocumento = rowFactura.Item(Constantes.CT_FECHA)
                .FolioPoliza = 0
                .NumPoliza = rowFactura.Item(Constantes.CT_FOLIO)
                ' The series is stored trimmed as SerieReferencia; a DBNull series gives an empty
                ' string through ToString.
                .SerieReferencia = rowFactura.Item(Constantes.CT_SERIE).ToString.Trim
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = Constantes.CT_INTEREGER_UNO
                ' A Nothing or whitespace-only ReferFaltante is stored as an empty string.
                .CopaConceptoServicio = If(Not String.IsNullOrWhiteSpace(ReferFaltante), ReferFaltante, String.Empty)

                Dim Tcambio As Double = 0.0
                ' Despite its name, Tcambio holds the amount to post. A DBNull here is not guarded
                ' and ends in the Catch.
                Tcambio = rowFactura.Item(Constantes.CT_AUX_TIPO_CAMBIO)
                ' A missing currency becomes an empty string, and a missing parity becomes 1.0, so
                ' the divisions below never see DBNull parity.
                Dim Moneda As String = CType(IIf(IsDBNull(rowFactura.Item(Constantes.CT_AUX_CLASIFICACION)), String.Empty, rowFactura.Item(Constantes.CT_AUX_CLASIFICACION)), String)
                Dim Paridad As Double = CType(IIf(IsDBNull(rowFactura.Item(Constantes.CT_AUX_PARIDAD)), 1.0, rowFactura.Item(Constantes.CT_AUX_PARIDAD)), Double)

                ' In MN mode, a US amount is divided by parity: 1850 with parity 18.5 becomes 100.
                ' In any other mode, a non-US amount is rounded to two decimals per unit of parity
                ' and multiplied back: 1000 with parity 3 gives 333.33, then 999.99. Math.Round
                ' uses banker's rounding by default.
                Select Case ConfigGralCxCInfo.FacturasAPolizasDolaresAsientoComplementaria
                    Case Constantes.CT_CONTABILIZA_EN_MN
                        If Moneda = Constantes.CT_US Then
                            Tcambio = Tcambio / Paridad
                        End If
                    Case Else
                        If Moneda <> CT_US Then
                            Tcambio = Math.Round(Tcambio / Paridad, 2)
                            Tcambio = Tcambio * Paridad
                        End If
                End Select

                .Moneda = Moneda
                .Paridad = Paridad
                ' A non-cancelled line posts to the credit side and a cancelled one to the debit
                ' side. Complements use the converted amount, while contravalor uses the row's MXN
                ' total unchanged.
                If String.Compare(StatusFactura, Constantes.CT_CANCELADO, True) <> 0 Then
                    Poliza.Cargo = 0
                    Select Case NvoMovimiento.Trim.ToUpper
                        Case Constantes.CT_ID_COMPLEMENTO
                            .Credito = Tcambio
                        Case Constantes.CT_ID_CONTRAVALOR_MX
                            .Credito = rowFactura.Item(Constantes.CT_IMP_TOTAL_MXN)
                    End Select
                Else
                    ' Zeroing the unused side first matters because each Select sets only one
                    ' side, and only for a recognized movement type.
                    Poliza.Credito = 0
                    Select Case NvoMovimiento.Trim.ToUpper
                        Case Constantes.CT_ID_COMPLEMENTO
                            .Cargo = Tcambio
                        Case Constantes.CT_ID_CONTRAVALOR_MX
                            .Cargo = rowFactura.Item(Constantes.CT_IMP_TOTAL_MXN)
                    End Select
                End If
                .ReferPoliza = String.Empty
                ' RFC and UUID are trimmed strings; DBNull values become empty strings through
                ' ToString.
                .RFCxml = rowFactura.Item(Constantes.CT_EMISOR_RFC).ToString.Trim
                .UUIDxml = rowFactura.Item(Constantes.CT_CAT_UUID).ToString.Trim
                ' MontoXML always receives the converted amount, even for contravalor lines whose
                ' posted amount is the MXN total.
                .MontoXML = Tcambio
                ' These are taken from the final FechaPoliza, so a cancelled line falls in the
                ' month and year of its cancellation date.
                .MesProceso = .FechaPoliza.Month
                .AnioProceso = .FechaPoliza.Year

            End With
            Return Poliza
        Catch ex As Exception
            ' The error constant is used as a format string, with ex.Message supplied as argument
            ' {0}.
            Throw New Exception(String.Format(Constantes.CT_MSG_ERROR_INSERTA_FALTANTES, ex.Message))
        End Try
    End Function

End Class
End Namespace
