' Holds tax-transfer and vehicle data as plain mutable objects, each pairing private backing
' fields with get/set properties and a nested class of string constants that name each property's
' key. Constructors start every string at String.Empty, every number at zero and every customs
' date at the current clock time, so a fresh object returns no Nothing from its text properties
' until a caller assigns one. No property validates or converts what it receives, so a value is
' read back exactly as it was set. The sale-vehicle class holds a subset of the used-vehicle
' fields under the same key names.
Namespace EntityObjects.Complementos
    ''' <summary>
    ''' One tax-transfer entry whose tax, factor type, rate and amount are all kept as text, so an
    ''' amount such as "16.00" keeps the exact characters it was given and nothing checks that it is
    ''' numeric.
    ''' </summary>
    Public Class CLS_Traslado

        ''' <summary>
        ''' Starts each text field at String.Empty rather than Nothing, so callers can compare or
        ''' concatenate them without first testing for Nothing; Id and OperacionId start at zero.
        ''' </summary>
        Sub New()
            m_ID = 0
            m_Impuesto = String.Empty
            m_TipoFactor = String.Empty
            m_TasaOCuota = String.Empty
            m_Importe = String.Empty
            m_OperacionId = 0
        End Sub

        ''' <summary>
        ''' Text names paired with each property; only ID differs from its property name, mapping to
        ''' "NUM_DOC" rather than "Id".
        ''' </summary>
        Public Class Fields

            Public Const ID As String = "NUM_DOC"

            Public Const Impuesto As String = "Impuesto"
            Public Const TipoFactor As String = "TipoFactor"
            Public Const TasaOCuota As String = "TasaOCuota"
            Public Const Importe As String = "Importe"
            Public Const OperacionId As String = "OperacionId"

        End Class

        Private m_ID As Integer
        Public Property Id() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal Value As Integer)
                m_ID = Value
            End Set
        End Property

        Private m_Impuesto As String

        Public Property Impuesto() As String
            Get
                Return m_Impuesto
            End Get
            Set(ByVal Value As String)
                m_Impuesto = Value
            End Set
        End Property

        Private m_TipoFactor As String
        Public Property TipoFactor() As String
            Get
                Return m_TipoFactor
            End Get
            Set(ByVal Value As String)
                m_TipoFactor = Value
            End Set
        End Property

        Private m_TasaOCuota As String
        Public Property TasaOCuota() As String
            Get
                Return m_TasaOCuota
            End Get
            Set(ByVal Value As String)
                m_TasaOCuota = Value
            End Set
        End Property

        ''' <summary>
        ''' Held as String, while CLS_TrasladoTerceros keeps Importe as Decimal, so copying an
        ''' amount between the two classes means converting between text and number.
        ''' </summary>
        Private m_Importe As String
        Public Property Importe() As String
            Get
                Return m_Importe
            End Get
            Set(ByVal Value As String)
                m_Importe = Value
            End Set
        End Property

        ''' <summary>
        ''' Integer link to an operation; it stays zero until a caller sets it.
        ''' </summary>
        Private m_OperacionId As Integer
        Public Property OperacionId() As Integer
            Get
                Return m_OperacionId
            End Get
            Set(ByVal Value As Integer)
                m_OperacionId = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Para Complemento 1.0
    ''' </summary>
    Public Class CLS_TrasladoTerceros

        ''' <summary>
        ''' Sets Importe and Tasa to 0D and Impuesto to String.Empty; Id and IDPagoTercero are not
        ''' assigned here and keep the Integer default of zero.
        ''' </summary>
        Sub New()
            m_Importe = 0D
            m_Impuesto = String.Empty
            m_Tasa = 0D
        End Sub

        ''' <summary>
        ''' Named FieldNames here but Fields in the other classes of this file, so code reaching
        ''' these constants must use the class-specific name; only ID differs from its property,
        ''' mapping to "NUM_DOC".
        ''' </summary>
        Public Class FieldNames

            Public Const ID As String = "NUM_DOC"

            Public Const Importe As String = "Importe"
            Public Const Impuesto As String = "Impuesto"
            Public Const Tasa As String = "Tasa"

            Public Const IDPagoTercero As String = "IDPagoTercero"

        End Class

        Private m_ID As Integer
        Public Property Id() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal Value As Integer)
                m_ID = Value
            End Set
        End Property

        ''' <summary>
        ''' Importe and Tasa are Decimal, so values such as 160.00 and 0.16 keep their exact base-10
        ''' digits with no binary floating-point rounding.
        ''' </summary>
        Private m_Importe As Decimal
        Public Property Importe() As Decimal
            Get
                Return m_Importe
            End Get
            Set(ByVal Value As Decimal)
                m_Importe = Value
            End Set
        End Property

        Private m_Impuesto As String
        Public Property Impuesto() As String
            Get
                Return m_Impuesto
            End Get
            Set(ByVal Value As String)
                m_Impuesto = Value
            End Set
        End Property

        Private m_Tasa As Decimal
        Public Property Tasa() As Decimal
            Get
                Return m_Tasa
            End Get
            Set(ByVal Value As Decimal)
                m_Tasa = Value
            End Set
        End Property

        ''' <summary>
        ''' Integer whose property name and constant text match exactly; the constructor leaves it
        ''' at zero.
        ''' </summary>
        Private m_IDPagoTercero As Integer
        Public Property IDPagoTercero() As Integer
            Get
                Return m_IDPagoTercero
            End Get
            Set(ByVal Value As Integer)
                m_IDPagoTercero = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Para Complemento 1.0
    ''' </summary>
    Public Class CLS_VehiculoUsadoInfo

        ''' <summary>
        ''' Gives every field a value: text to String.Empty, amounts to 0D, ids to zero, Version to
        ''' a fixed default string and AduanaFecha to Now, so an unset customs date reads as the
        ''' moment of construction rather than Date.MinValue.
        ''' </summary>
        Sub New()
            m_ID = 0
            m_Version = "VERSION_PLACEHOLDER"
            m_MontoAdquisicion = 0D
            m_MontoEnajenacion = 0D
            m_ClaveVehicular = String.Empty
            m_Marca = String.Empty
            m_Tipo = String.Empty
            m_Modelo = String.Empty
            m_NumeroMotor = String.Empty
            m_NumeroSerie = String.Empty
            m_NIV = String.Empty
            m_Valor = 0D
            m_OperacionId = 0
            m_OperacionBookId = 0
            m_OperacionGenericId = 0
            m_AduanaNumero = String.Empty
            m_AduanaFecha = Now
            m_Aduana = String.Empty
        End Sub

        ''' <summary>
        ''' Unlike CLS_Traslado, most of these names are camelCase; only Version, NIV and the three
        ''' Operacion ids match their property names, and ID maps to "NUM_DOC", so a case-sensitive
        ''' match on property names would miss the rest.
        ''' </summary>
        Public Class Fields

            Public Const ID As String = "NUM_DOC"

            Public Const Version As String = "Version"

            Public Const MontoAdquisicion As String = "montoAdquisicion"
            Public Const MontoEnajenacion As String = "montoEnajenacion"
            Public Const ClaveVehicular As String = "claveVehicular"
            Public Const Marca As String = "marca"
            Public Const Tipo As String = "tipo"
            Public Const Modelo As String = "modelo"
            Public Const NoMotor As String = "numeroMotor"
            Public Const NoSerie As String = "numeroSerie"
            Public Const NIV As String = "NIV"
            Public Const Valor As String = "valor"

            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionGenericId As String = "OperacionGenericId"

            Public Const AduanaNumero As String = "aduanaNumero"
            Public Const AduanaFecha As String = "aduanaFecha"
            Public Const Aduana As String = "aduana"
        End Class

        Private m_ID As Integer
        Public Property Id() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal Value As Integer)
                m_ID = Value
            End Set
        End Property

        Private m_Version As String
        Public Property Version() As String
            Get
                Return m_Version
            End Get
            Set(ByVal Value As String)
                m_Version = Value
            End Set
        End Property

        ''' <summary>
        ''' MontoAdquisicion, MontoEnajenacion and Valor are independent Decimals starting at 0D;
        ''' the class never derives one from another.
        ''' </summary>
        Private m_MontoAdquisicion As Decimal
        Public Property MontoAdquisicion() As Decimal
            Get
                Return m_MontoAdquisicion
            End Get
            Set(ByVal Value As Decimal)
                m_MontoAdquisicion = Value
            End Set
        End Property

        Private m_MontoEnajenacion As Decimal
        Public Property MontoEnajenacion() As Decimal
            Get
                Return m_MontoEnajenacion
            End Get
            Set(ByVal Value As Decimal)
                m_MontoEnajenacion = Value
            End Set
        End Property

        Private m_ClaveVehicular As String
        Public Property ClaveVehicular() As String
            Get
                Return m_ClaveVehicular
            End Get
            Set(ByVal Value As String)
                m_ClaveVehicular = Value
            End Set
        End Property

        Private m_Marca As String
        Public Property Marca() As String
            Get
                Return m_Marca
            End Get
            Set(ByVal Value As String)
                m_Marca = Value
            End Set
        End Property

        Private m_Tipo As String
        Public Property Tipo() As String
            Get
                Return m_Tipo
            End Get
            Set(ByVal Value As String)
                m_Tipo = Value
            End Set
        End Property

        Private m_Modelo As String
        Public Property Modelo() As String
            Get
                Return m_Modelo
            End Get
            Set(ByVal Value As String)
                m_Modelo = Value
            End Set
        End Property

        ''' <summary>
        ''' Paired with the constant Fields.NoMotor, whose text is "numeroMotor"; NumeroSerie
        ''' likewise pairs with Fields.NoSerie.
        ''' </summary>
        Private m_NumeroMotor As String
        Public Property NumeroMotor() As String
            Get
                Return m_NumeroMotor
            End Get
            Set(ByVal Value As String)
                m_NumeroMotor = Value
            End Set
        End Property

        Private m_NumeroSerie As String
        Public Property NumeroSerie() As String
            Get
                Return m_NumeroSerie
            End Get
            Set(ByVal Value As String)
                m_NumeroSerie = Value
            End Set
        End Property

        Private m_NIV As String
        Public Property NIV() As String
            Get
                Return m_NIV
            End Get
            Set(ByVal Value As String)
                m_NIV = Value
            End Set
        End Property

        Private m_Valor As Decimal
        Public Property Valor() As Decimal
            Get
                Return m_Valor
            End Get
            Set(ByVal Value As Decimal)
                m_Valor = Value
            End Set
        End Property

        Private m_OperacionId As Integer
        Public Property OperacionId() As Integer
            Get
                Return m_OperacionId
            End Get
            Set(ByVal Value As Integer)
                m_OperacionId = Value
            End Set
        End Property

        ''' <summary>
        ''' OperacionId, OperacionBookId and OperacionGenericId sit side by side, and nothing here
        ''' limits how many of them are non-zero at once.
        ''' </summary>
        Private m_OperacionBookId As Integer
        Public Property OperacionBookId() As Integer
            Get
                Return m_OperacionBookId
            End Get
            Set(ByVal Value As Integer)
                m_OperacionBookId = Value
            End Set
        End Property

        Private m_OperacionGenericId As Integer
        Public Property OperacionGenericId() As Integer
            Get
                Return m_OperacionGenericId
            End Get
            Set(ByVal Value As Integer)
                m_OperacionGenericId = Value
            End Set
        End Property


        Private m_AduanaNumero As String
        Public Property AduanaNumero() As String
            Get
                Return m_AduanaNumero
            End Get
            Set(ByVal Value As String)
                m_AduanaNumero = Value
            End Set
        End Property

        ''' <summary>
        ''' Date is a value type, so this is never Nothing; until assigned it holds the construction
        ''' time set by the constructor.
        ''' </summary>
        Private m_AduanaFecha As Date
        Public Property AduanaFecha() As Date
            Get
                Return m_AduanaFecha
            End Get
            Set(ByVal Value As Date)
                m_AduanaFecha = Value
            End Set
        End Property

        Private m_Aduana As String
        Public Property Aduana() As String
            Get
                Return m_Aduana
            End Get
            Set(ByVal Value As String)
                m_Aduana = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Para Complemento 1.0
    ''' </summary>
    Public Class CLS_VentaVehiculosInfo

        ''' <summary>
        ''' Uses the same defaults as CLS_VehiculoUsadoInfo for the fields the two classes share,
        ''' including the fixed Version string and AduanaFecha set to Now.
        ''' </summary>
        Sub New()
            m_ID = 0
            m_Version = "VERSION_PLACEHOLDER"
            m_ClaveVehicular = String.Empty
            m_NIV = String.Empty
            m_OperacionId = 0
            m_OperacionBookId = 0
            m_OperacionGenericId = 0
            m_AduanaNumero = String.Empty
            m_AduanaFecha = Now
            m_Aduana = String.Empty
        End Sub

        ''' <summary>
        ''' Each constant has the same text as the like-named constant in
        ''' CLS_VehiculoUsadoInfo.Fields, so the fields the two classes share also share their key
        ''' names.
        ''' </summary>
        Public Class Fields

            Public Const ID As String = "NUM_DOC"

            Public Const Version As String = "Version"

            Public Const ClaveVehicular As String = "claveVehicular"
            Public Const NIV As String = "NIV"

            Public Const OperacionId As String = "OperacionId"
            Public Const OperacionBookId As String = "OperacionBookId"
            Public Const OperacionGenericId As String = "OperacionGenericId"

            Public Const AduanaNumero As String = "aduanaNumero"
            Public Const AduanaFecha As String = "aduanaFecha"
            Public Const Aduana As String = "aduana"
        End Class

        Private m_ID As Integer
        Public Property Id() As Integer
            Get
                Return m_ID
            End Get
            Set(ByVal Value As Integer)
                m_ID = Value
            End Set
        End Property

        Private m_Version As String
        Public Property Version() As String
            Get
                Return m_Version
            End Get
            Set(ByVal Value As String)
                m_Version = Value
            End Set
        End Property

        Private m_ClaveVehicular As String
        Public Property ClaveVehicular() As String
            Get
                Return m_ClaveVehicular
            End Get
            Set(ByVal Value As String)
                m_ClaveVehicular = Value
            End Set
        End Property

        ''' <summary>
        ''' Free text, like ClaveVehicular; the class applies no length or format rule to it.
        ''' </summary>
        Private m_NIV As String
        Public Property NIV() As String
            Get
                Return m_NIV
            End Get
            Set(ByVal Value As String)
                m_NIV = Value
            End Set
        End Property

        Private m_OperacionId As Integer
        Public Property OperacionId() As Integer
            Get
                Return m_OperacionId
            End Get
            Set(ByVal Value As Integer)
                m_OperacionId = Value
            End Set
        End Property

        Private m_OperacionBookId As Integer
        Public Property OperacionBookId() As Integer
            Get
                Return m_OperacionBookId
            End Get
            Set(ByVal Value As Integer)
                m_OperacionBookId = Value
            End Set
        End Property

        Private m_OperacionGenericId As Integer
        Public Property OperacionGenericId() As Integer
            Get
                Return m_OperacionGenericId
            End Get
            Set(ByVal Value As Integer)
                m_OperacionGenericId = Value
            End Set
        End Property

        Private m_AduanaNumero As String
        Public Property AduanaNumero() As String
            Get
                Return m_AduanaNumero
            End Get
            Set(ByVal Value As String)
                m_AduanaNumero = Value
            End Set
        End Property

        ''' <summary>
        ''' Value type set to Now by the constructor, so it reads as the creation time until a
        ''' caller assigns a customs date.
        ''' </summary>
        Private m_AduanaFecha As Date
        Public Property AduanaFecha() As Date
            Get
                Return m_AduanaFecha
            End Get
            Set(ByVal Value As Date)
                m_AduanaFecha = Value
            End Set
        End Property

        Private m_Aduana As String
        Public Property Aduana() As String
            Get
                Return m_Aduana
            End Get
            Set(ByVal Value As String)
                m_Aduana = Value
            End Set
        End Property
    End Class
End Namespace
