' Holds one payment record as a set of read-write properties, mostly text, plus two integer
' identifiers and two lists of related objects, one of CLS_DoctoRelacionado and one of
' CLS_Impuestos. Each property simply reads or writes its backing field, with no checks or
' conversion, so any value, including Nothing, is accepted and returned unchanged. Callers fill an
' instance through its setters and read it back through its getters, with no required order. Two
' nested classes supply names for the properties: FieldNames returns results of p.a calls, while
' Fields holds literal string constants.
Namespace Entity
Public Class CLS_Pago

    ''' <summary>
    ''' Id is an Integer that starts at 0, so this class cannot tell an Id that was never set from
    ''' one set to 0.
    ''' </summary>
    Dim _id As Integer = 0
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' Every String backing field here starts as String.Empty rather than Nothing, so a new object
    ''' reads empty text until assigned. The setters still accept Nothing.
    ''' </summary>
    Dim _fechaPago As String = String.Empty
    Public Property FechaPago() As String
        Get
            Return _fechaPago
        End Get
        Set(ByVal value As String)
            _fechaPago = value
        End Set
    End Property

    Dim _formaDePagoP As String = String.Empty
    Public Property FormaDePagoP() As String
        Get
            Return _formaDePagoP
        End Get
        Set(ByVal value As String)
            _formaDePagoP = value
        End Set
    End Property

    Dim _monedaP As String = String.Empty
    Public Property MonedaP() As String
        Get
            Return _monedaP
        End Get
        Set(ByVal value As String)
            _monedaP = value
        End Set
    End Property

    ''' <summary>
    ''' The exchange rate is kept as text, so whatever formatting the caller supplies, such as the
    ''' decimal separator or the number of digits, is stored unchanged. Nothing here parses or
    ''' checks it.
    ''' </summary>
    Dim _tipoCambioP As String = String.Empty
    Public Property TipoCambioP() As String
        Get
            Return _tipoCambioP
        End Get
        Set(ByVal value As String)
            _tipoCambioP = value
        End Set
    End Property

    ''' <summary>
    ''' The amount is also stored as text with no numeric parsing or range check. A value like
    ''' "1,500.00" is kept exactly as given.
    ''' </summary>
    Dim _monto As String = String.Empty
    Public Property Monto() As String
        Get
            Return _monto
        End Get
        Set(ByVal value As String)
            _monto = value
        End Set
    End Property

    Dim _numOperacion As String = String.Empty
    Public Property NumOperacion() As String
        Get
            Return _numOperacion
        End Get
        Set(ByVal value As String)
            _numOperacion = value
        End Set
    End Property

    Dim _rfcEmisorCtaOrd As String = String.Empty
    Public Property RfcEmisorCtaOrd() As String
        Get
            Return _rfcEmisorCtaOrd
        End Get
        Set(ByVal value As String)
            _rfcEmisorCtaOrd = value
        End Set
    End Property

    Dim _nomBancoOrdExt As String = String.Empty
    Public Property NomBancoOrdExt() As String
        Get
            Return _nomBancoOrdExt
        End Get
        Set(ByVal value As String)
            _nomBancoOrdExt = value
        End Set
    End Property

    Dim _ctaOrdenante As String = String.Empty
    Public Property CtaOrdenante() As String
        Get
            Return _ctaOrdenante
        End Get
        Set(ByVal value As String)
            _ctaOrdenante = value
        End Set
    End Property

    Dim _rfcEmisorCtaBen As String = String.Empty
    Public Property RfcEmisorCtaBen() As String
        Get
            Return _rfcEmisorCtaBen
        End Get
        Set(ByVal value As String)
            _rfcEmisorCtaBen = value
        End Set
    End Property

    Dim _ctaBeneficiario As String = String.Empty
    Public Property CtaBeneficiario() As String
        Get
            Return _ctaBeneficiario
        End Get
        Set(ByVal value As String)
            _ctaBeneficiario = value
        End Set
    End Property

    Dim _tipoCadPago As String = String.Empty
    Public Property TipoCadPago() As String
        Get
            Return _tipoCadPago
        End Get
        Set(ByVal value As String)
            _tipoCadPago = value
        End Set
    End Property

    Dim _certPago As String = String.Empty
    Public Property CertPago() As String
        Get
            Return _certPago
        End Get
        Set(ByVal value As String)
            _certPago = value
        End Set
    End Property

    Dim _cadPago As String = String.Empty
    Public Property CadPago() As String
        Get
            Return _cadPago
        End Get
        Set(ByVal value As String)
            _cadPago = value
        End Set
    End Property

    Dim _selloPago As String = String.Empty
    Public Property SelloPago() As String
        Get
            Return _selloPago
        End Get
        Set(ByVal value As String)
            _selloPago = value
        End Set
    End Property

    ''' <summary>
    ''' Each new CLS_Pago creates its own empty list, so callers can Add items without creating one
    ''' first. The setter stores the reference it is given, so later changes to that list show
    ''' through this property. Assigning Nothing replaces the default list.
    ''' </summary>
    Dim _documentos As New List(Of CLS_DoctoRelacionado)
    Public Property Documentos() As List(Of CLS_DoctoRelacionado)
        Get
            Return _documentos
        End Get
        Set(ByVal value As List(Of CLS_DoctoRelacionado))
            _documentos = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same pattern as Documentos: a new empty list for each instance, replaced by
    ''' reference when the setter is used.
    ''' </summary>
    Dim _impuestos As New List(Of CLS_Impuestos)
    Public Property Impuestos() As List(Of CLS_Impuestos)

        Get
            Return _impuestos
        End Get
        Set(ByVal value As List(Of CLS_Impuestos))
            _impuestos = value
        End Set
    End Property

    ''' <summary>
    ''' OperacionId, like Id, is an Integer that defaults to 0. ComprobanteId and ComprobanteBookId
    ''' below are strings.
    ''' </summary>
    Dim _operacionId As Integer = 0
    Public Property OperacionId() As Integer
        Get
            Return _operacionId
        End Get
        Set(ByVal value As Integer)
            _operacionId = value
        End Set
    End Property
    Dim _rfc As String = String.Empty
    Public Property RFC() As String
        Get
            Return _rfc
        End Get
        Set(ByVal value As String)
            _rfc = value
        End Set
    End Property

    ''' <summary>
    ''' IsGenerated holds text, not a Boolean, and the class does not limit which values it can
    ''' take. Its backing field is spelled _isGeneted, so code inside the class must use that
    ''' spelling.
    ''' </summary>
    Dim _isGeneted As String = String.Empty
    Public Property IsGenerated() As String
        Get
            Return _isGeneted
        End Get
        Set(ByVal value As String)
            _isGeneted = value
        End Set
    End Property
    Dim _comprobanteId As String = String.Empty
    Public Property ComprobanteId() As String
        Get
            Return _comprobanteId
        End Get
        Set(ByVal value As String)
            _comprobanteId = value
        End Set
    End Property
    Dim _comprobanteBookId As String = String.Empty
    Public Property ComprobanteBookId() As String
        Get
            Return _comprobanteBookId
        End Get
        Set(ByVal value As String)
            _comprobanteBookId = value
        End Set
    End Property

    ''' <summary>
    ''' Each member is an Overridable instance property, so an instance is needed to read it and a
    ''' derived class can return different names. Nothing is cached, so every read calls p.a again
    ''' with the fixed integer shown.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property ID As String
            Get
                Return p.a(917077602)
            End Get
        End Property

        Public Overridable ReadOnly Property FechaPago As String
            Get
                Return p.a(917062241)
            End Get
        End Property

        Public Overridable ReadOnly Property FormaDePagoP As String
            Get
                Return p.a(917062257)
            End Get
        End Property

        Public Overridable ReadOnly Property MonedaP As String
            Get
                Return p.a(917062210)
            End Get
        End Property

        Public Overridable ReadOnly Property TipoCambioP As String
            Get
                Return p.a(917063221)
            End Get
        End Property

        Public Overridable ReadOnly Property Monto As String
            Get
                Return p.a(917062224)
            End Get
        End Property

        Public Overridable ReadOnly Property NumOperacion As String
            Get
                Return p.a(917062188)
            End Get
        End Property

        Public Overridable ReadOnly Property RfcEmisorCtaOrd As String
            Get
                Return p.a(917062193)
            End Get
        End Property

        Public Overridable ReadOnly Property NomBancoOrdExt As String
            Get
                Return p.a(917062151)
            End Get
        End Property

        Public Overridable ReadOnly Property CtaOrdenante As String
            Get
                Return p.a(917063146)
            End Get
        End Property

        Public Overridable ReadOnly Property RfcEmisorCtaBen As String
            Get
                Return p.a(917063167)
            End Get
        End Property

        Public Overridable ReadOnly Property CtaBeneficiario As String
            Get
                Return p.a(917063109)
            End Get
        End Property

        Public Overridable ReadOnly Property TipoCadPago As String
            Get
                Return p.a(917063083)
            End Get
        End Property

        Public Overridable ReadOnly Property CertPago As String
            Get
                Return p.a(917063101)
            End Get
        End Property

        Public Overridable ReadOnly Property CadPago As String
            Get
                Return p.a(917063050)
            End Get
        End Property

        Public Overridable ReadOnly Property SelloPago As String
            Get
                Return p.a(917063064)
            End Get
        End Property

        Public Overridable ReadOnly Property OperacionId As String
            Get
                Return p.a(917096615)
            End Get
        End Property

        Public Overridable ReadOnly Property RFC As String
            Get
                Return p.a(917074375)
            End Get
        End Property

        Public Overridable ReadOnly Property IsGenerated As String
            Get
                Return p.a(917064165)
            End Get
        End Property

        Public Overridable ReadOnly Property ComprobanteId As String
            Get
                Return p.a(917064183)
            End Get
        End Property

        Public Overridable ReadOnly Property ComprobanteBookId As String
            Get
                Return p.a(917064155)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' These are Const values, so they can be read without an instance. The compiler embeds them
    ''' into the code that uses them, so changing one means rebuilding that code.
    ''' </summary>
    Public Class Fields

        ''' <summary>
        ''' ID maps to "NUM_DOC". It is the only constant in this class whose value is not its own
        ''' member name; the others, such as FechaPago, equal their names.
        ''' </summary>
        Public Const ID As String = "NUM_DOC"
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
        ''' <summary>
        ''' OperacionId, RFC, IsGenerated, ComprobanteId and ComprobanteBookId also have constants
        ''' here, matching the extra properties declared after the lists.
        ''' </summary>
        Public Const OperacionId As String = "OperacionId"
        Public Const RFC As String = "RFC"
        Public Const IsGenerated As String = "IsGenerated"
        Public Const ComprobanteId As String = "ComprobanteId"
        Public Const ComprobanteBookId As String = "ComprobanteBookId"

    End Class


    ''' <summary>The version of the payment complement (Pagos 1.0 or 2.0).</summary>
    Public Property Version As String
End Class
End Namespace
