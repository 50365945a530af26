' Holds the issuer's postal address as ten string parts behind get/set properties that store and
' return exactly what they are given. Two nested classes name those parts for outside code. Fields
' gives fixed constants prefixed with "Emisor". FieldNames returns names built at read time
' through MinetraLogic.Common.CodificaEnigma. Neither naming class reads or writes the stored
' values. CLS_Emisor creates one instance of this class for its Domicilio property, so a new
' issuer starts with an empty address object rather than none.
Namespace Entity
    Public Class CLS_DomicilioEmisor

        ''' <summary>
        ''' All ten backing fields start as String.Empty, so reading any part of a new address gives
        ''' an empty string rather than Nothing. A setter can still store Nothing, because no
        ''' property checks the value it receives.
        ''' </summary>
        Private m_Calle As String = String.Empty
        Private m_NumeroExterior As String = String.Empty
        Private m_NumeroInterior As String = String.Empty
        Private m_Colonia As String = String.Empty
        Private m_Localidad As String = String.Empty
        Private m_Referencia As String = String.Empty
        Private m_Municipio As String = String.Empty
        Private m_Estado As String = String.Empty
        Private m_Pais As String = String.Empty
        Private m_CodigoPostal As String = String.Empty

        ''' <summary>
        ''' Each property below is a plain pass-through with no trimming, length check or format
        ''' rule, so any validation of an address part has to happen in the caller.
        ''' </summary>
        Public Property Calle() As String
            Get
                Return Me.m_Calle
            End Get
            Set(ByVal Value As String)
                Me.m_Calle = Value
            End Set
        End Property

        Public Property NumeroExterior() As String
            Get
                Return Me.m_NumeroExterior
            End Get
            Set(ByVal Value As String)
                Me.m_NumeroExterior = Value
            End Set
        End Property

        Public Property NumeroInterior() As String
            Get
                Return Me.m_NumeroInterior
            End Get
            Set(ByVal Value As String)
                Me.m_NumeroInterior = Value
            End Set
        End Property

        Public Property Colonia() As String
            Get
                Return Me.m_Colonia
            End Get
            Set(ByVal Value As String)
                Me.m_Colonia = Value
            End Set
        End Property

        Public Property Localidad() As String
            Get
                Return Me.m_Localidad
            End Get
            Set(ByVal Value As String)
                Me.m_Localidad = Value
            End Set
        End Property

        Public Property Referencia() As String
            Get
                Return Me.m_Referencia
            End Get
            Set(ByVal Value As String)
                Me.m_Referencia = Value
            End Set
        End Property

        Public Property Municipio() As String
            Get
                Return Me.m_Municipio
            End Get
            Set(ByVal Value As String)
                Me.m_Municipio = Value
            End Set
        End Property

        Public Property Estado() As String
            Get
                Return Me.m_Estado
            End Get
            Set(ByVal Value As String)
                Me.m_Estado = Value
            End Set
        End Property

        Public Property Pais() As String
            Get
                Return Me.m_Pais
            End Get
            Set(ByVal Value As String)
                Me.m_Pais = Value
            End Set
        End Property

        ''' <summary>
        ''' The postal code is kept as text, so a code such as 01000 keeps its leading zero and no
        ''' numeric range is enforced.
        ''' </summary>
        Public Property CodigoPostal() As String
            Get
                Return Me.m_CodigoPostal
            End Get
            Set(ByVal Value As String)
                Me.m_CodigoPostal = Value
            End Set
        End Property

        ''' <summary>
        ''' Each constant is the prefix "Emisor" joined to the property name, so Calle gives
        ''' "EmisorCalle" and CodigoPostal gives "EmisorCodigoPostal". The prefix keeps these apart
        ''' from CLS_DomicilioReceptor.Fields, where the same parts read "ReceptorCalle" and so on.
        ''' Being Const, the values are compiled into any code that uses them, so changing one means
        ''' rebuilding those callers as well.
        ''' </summary>
        Public Class Fields

            Public Const Calle As String = "EmisorCalle"
            Public Const NumeroExterior As String = "EmisorNumeroExterior"
            Public Const NumeroInterior As String = "EmisorNumeroInterior"
            Public Const Colonia As String = "EmisorColonia"
            Public Const Localidad As String = "EmisorLocalidad"
            Public Const Referencia As String = "EmisorReferencia"
            Public Const Municipio As String = "EmisorMunicipio"
            Public Const Estado As String = "EmisorEstado"
            Public Const Pais As String = "EmisorPais"
            Public Const CodigoPostal As String = "EmisorCodigoPostal"

        End Class


        ''' <summary>
        ''' These names are produced at read time. Every getter calls
        ''' MinetraLogic.Common.CodificaEnigma with the plain property name and the fixed argument
        ''' -12, so nothing is cached and each read repeats the call. The members are Overridable,
        ''' so a derived class can return a different name for any part.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' The argument is the literal text "Calle", not the Fields value "EmisorCalle", so
            ''' these calls carry no issuer prefix. They pass exactly the same arguments as
            ''' CLS_DomicilioReceptor.FieldNames.
            ''' </summary>
            Public Overridable ReadOnly Property Calle() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Calle", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property NumeroExterior() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("NumeroExterior", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property NumeroInterior() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("NumeroInterior", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property Colonia() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Colonia", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property Localidad() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Localidad", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property Referencia() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Referencia", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property Municipio() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Municipio", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property Estado() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Estado", -12)
                End Get
            End Property
            Public Overridable ReadOnly Property Pais() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("Pais", -12)
                End Get
            End Property
            ''' <summary>
            ''' FieldNames holds no fields of its own, so one instance can serve any number of
            ''' addresses, and overriding a member changes only the name that member returns.
            ''' </summary>
            Public Overridable ReadOnly Property CodigoPostal() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("CodigoPostal", -12)
                End Get
            End Property
        End Class

    End Class
End Namespace
