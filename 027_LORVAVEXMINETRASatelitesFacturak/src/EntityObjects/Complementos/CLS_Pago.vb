' Carries one payment record as a plain data object: payment date, form, currency, exchange rate
' and amount, ordering and beneficiary account data, the payment chain and seal, plus lists of
' related documents and taxes. Dates, amounts and rates are kept as strings, so any parsing or
' formatting happens outside this class. The nested Fields class maps the scalar properties to
' string keys, with ID keyed as NUM_DOC.
Imports System.Collections.Generic
Namespace EntityObjects.Complementos
Public Class CLS_Pago

    ''' <summary>
    ''' Defaults to 0 until assigned; its Fields key is NUM_DOC, not Id.
    ''' </summary>
    Public Property Id As Integer = 0

    Public Property CuentaPago As String = String.Empty

    Public Property FechaPago As String = String.Empty

    Public Property FormaDePagoP As String = String.Empty

    Public Property MonedaP As String = String.Empty

    ''' <summary>
    ''' The exchange rate is a string, like the amount, so an empty value means unset rather than
    ''' zero, and callers must convert it before doing arithmetic.
    ''' </summary>
    Public Property TipoCambioP As String = String.Empty

    Public Property Monto As String = String.Empty

    Public Property NumOperacion As String = String.Empty

    Public Property RfcEmisorCtaOrd As String = String.Empty

    Public Property NomBancoOrdExt As String = String.Empty

    Public Property CtaOrdenante As String = String.Empty

    Public Property RfcEmisorCtaBen As String = String.Empty

    Public Property CtaBeneficiario As String = String.Empty

    Public Property TipoCadPago As String = String.Empty

    Public Property CertPago As String = String.Empty

    Public Property CadPago As String = String.Empty

    Public Property SelloPago As String = String.Empty

    ''' <summary>
    ''' Both lists start empty with every new instance, so an unpopulated payment has zero related
    ''' documents and zero taxes instead of Nothing; neither list has a Fields key.
    ''' </summary>
    Public Property Documentos As New List(Of CLS_DoctoRelacionado)

    Public Property Impuestos As New List(Of CLS_Impuestos)

    Public Property OperacionId As Integer = 0


    Public Property RFC As String = String.Empty

    ''' <summary>
    ''' This is a string rather than a Boolean and is empty by default, so its meaning depends on
    ''' the values callers write into it.
    ''' </summary>
    Public Property IsGenerated As String = String.Empty

    Public Property ComprobanteId As String = String.Empty

    Public Property ComprobanteBookId As String = String.Empty

    Public Property TotalPropina As String = String.Empty

    ''' <summary>
    ''' Like the other scalar strings, these default to String.Empty, so an unset total reads as an
    ''' empty string, never Nothing.
    ''' </summary>
    Public Property GranTotalPago As String = String.Empty

    Public Property NoDeControl As String = String.Empty

    '' OBSERVACIONES NUEVAS PARA LAS NOTAS
    Public Property Observaciones As String
    ''' <summary>
    ''' These note fields, like Observaciones above, have no initializer and so start as Nothing
    ''' rather than String.Empty; guard against Nothing before calling string operations on them.
    ''' </summary>
    Public Property Observaciones2 As String
    Public Property Observaciones3 As String
    Public Property Observaciones4 As String
    Public Property Observaciones5 As String
    Public Property Observaciones6 As String
    Public Property Observaciones7 As String
    Public Property Observaciones8 As String
    Public Property Observaciones9 As String
    Public Property Observaciones10 As String

    '' EXTRANUMERICOS
    Public Property Extranumerico As Decimal
    ''' <summary>
    ''' The Extranumerico fields are Decimal with no initializer, so each starts at 0, which cannot
    ''' be told apart from an explicit zero.
    ''' </summary>
    Public Property Extranumerico2 As Decimal
    Public Property Extranumerico3 As Decimal
    Public Property Extranumerico4 As Decimal
    Public Property Extranumerico5 As Decimal
    Public Property Extranumerico6 As Decimal
    Public Property Extranumerico7 As Decimal
    Public Property Extranumerico8 As Decimal
    Public Property Extranumerico9 As Decimal
    Public Property Extranumerico10 As Decimal

    '' Relacion de CFDI Pago
    Public Property TipoRelacionCFDIRelacionado As String
    ''' <summary>
    ''' Both related-CFDI properties start as Nothing, not String.Empty.
    ''' </summary>
    Public Property UUIDCFDIRelacionado As String

    Public Property IDCliente As Integer = 0

    ''' <summary>
    ''' String keys for the scalar properties; each value equals its property name except ID, which
    ''' is NUM_DOC. The Documentos and Impuestos lists have no entry.
    ''' </summary>
    Class Fields
        Public Const ID As String = "NUM_DOC"
        Public Const CuentaPago As String = "CuentaPago"
        Public Const FechaPago As String = "FechaPago"
        Public Const FormaDePagoP As String = "FormaDePagoP"
        Public Const MonedaP As String = "MonedaP"
        Public Const TipoCambioP As String = "TipoCambioP"
        Public Const Monto As String = "Monto"
        Public Const NumOperacion As String = "NumOperacion"
        Public Const RfcEmisorCtaOrd As String = "RfcEmisorCtaOrd"
        Public Const NomBancoOrdExt As String = "NomBancoOrdExt"
        Public Const CtaOrdenante As String = "CtaOrdenante"
        Public Const RfcEmisorCtaBen As String = "RfcEmisorCtaBen"
        Public Const CtaBeneficiario As String = "CtaBeneficiario"
        Public Const TipoCadPago As String = "TipoCadPago"
        Public Const CertPago As String = "CertPago"
        Public Const CadPago As String = "CadPago"
        Public Const SelloPago As String = "SelloPago"
        Public Const OperacionId As String = "OperacionId"
        Public Const RFC As String = "RFC"
        Public Const IsGenerated As String = "IsGenerated"

        Public Const ComprobanteId As String = "ComprobanteId"
        Public Const ComprobanteBookId As String = "ComprobanteBookId"
        Public Const TotalPropina As String = "TotalPropina"
        Public Const GranTotalPago As String = "GranTotalPago"
        Public Const NoDeControl As String = "NoDeControl"
        '' OBSERVACIONES NUEVAS PARA LAS NOTAS
        Public Const Observaciones As String = "Observaciones"
        Public Const Observaciones2 As String = "Observaciones2"
        Public Const Observaciones3 As String = "Observaciones3"
        Public Const Observaciones4 As String = "Observaciones4"
        Public Const Observaciones5 As String = "Observaciones5"
        Public Const Observaciones6 As String = "Observaciones6"
        Public Const Observaciones7 As String = "Observaciones7"
        Public Const Observaciones8 As String = "Observaciones8"
        Public Const Observaciones9 As String = "Observaciones9"
        Public Const Observaciones10 As String = "Observaciones10"

        '' EXTRANUMERICOS
        Public Const Extranumerico As String = "Extranumerico"
        Public Const Extranumerico2 As String = "Extranumerico2"
        Public Const Extranumerico3 As String = "Extranumerico3"
        Public Const Extranumerico4 As String = "Extranumerico4"
        Public Const Extranumerico5 As String = "Extranumerico5"
        Public Const Extranumerico6 As String = "Extranumerico6"
        Public Const Extranumerico7 As String = "Extranumerico7"
        Public Const Extranumerico8 As String = "Extranumerico8"
        Public Const Extranumerico9 As String = "Extranumerico9"
        Public Const Extranumerico10 As String = "Extranumerico10"

        '' CAMPOS PARA PAGOS 2.0
        Public Const TipoRelacionCFDIRelacionado As String = "TipoRelacionCFDIRelacionado"
        Public Const UUIDCFDIRelacionado As String = "UUIDCFDIRelacionado"
        Public Const IDCliente As String = "IDCliente"

    End Class

End Class
End Namespace
