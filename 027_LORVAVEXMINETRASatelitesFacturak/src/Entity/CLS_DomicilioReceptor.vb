' Holds the receiver's postal address in ten string parts, shaped like CLS_DomicilioEmisor. Each
' part starts as String.Empty, and its property stores and returns the value unchanged. Fields
' offers fixed constant names prefixed "Receptor", while FieldNames derives names at read time
' from MinetraLogic.Common.CodificaEnigma. The two nested classes only supply names; neither
' touches the stored address values.
Namespace Entity
    Public Class CLS_DomicilioReceptor

        ''' <summary>
        ''' Starting every part at String.Empty means an address whose parts were never set reads as
        ''' empty strings, so calling string methods on them does not fail on Nothing. A setter may
        ''' still put Nothing back.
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
        ''' Setters accept any text, including empty strings and Nothing, and getters return it as
        ''' stored; no length or format check is made here.
        ''' </summary>
        Public Property Calle() As String
            Get
                Return Me.m_Calle
            End Get
            Set(ByVal Value As String)
                Me.m_Calle = Value
            End Set
        End Property

        ''' <summary>
        ''' NumeroExterior and NumeroInterior are strings, so values that mix letters and digits are
        ''' kept exactly as given.
        ''' </summary>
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
        ''' Stored as text, so a code such as 01000 keeps its leading zero and no numeric range
        ''' applies.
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
        ''' Each constant is "Receptor" followed by the property name, so CodigoPostal gives
        ''' "ReceptorCodigoPostal". The same ten parts in CLS_DomicilioEmisor.Fields start with
        ''' "Emisor" instead, so no constant here equals one there. Because these are Const, callers
        ''' compile the text in and must be rebuilt after a change.
        ''' </summary>
        Public Class Fields

            Public Const Calle As String = "ReceptorCalle"
            Public Const NumeroExterior As String = "ReceptorNumeroExterior"
            Public Const NumeroInterior As String = "ReceptorNumeroInterior"
            Public Const Colonia As String = "ReceptorColonia"
            Public Const Localidad As String = "ReceptorLocalidad"
            Public Const Referencia As String = "ReceptorReferencia"
            Public Const Municipio As String = "ReceptorMunicipio"
            Public Const Estado As String = "ReceptorEstado"
            Public Const Pais As String = "ReceptorPais"
            Public Const CodigoPostal As String = "ReceptorCodigoPostal"

        End Class

        ''' <summary>
        ''' Every getter calls MinetraLogic.Common.CodificaEnigma afresh with the property name and
        ''' -12; nothing is kept between reads. The members are Overridable, so a subclass can
        ''' supply its own name for any single part.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' The argument is the bare property name, so these calls are identical to those in
            ''' CLS_DomicilioEmisor.FieldNames; among the naming classes, only the Fields constants
            ''' carry a side prefix.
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
            ''' FieldNames keeps no state, so any instance can be shared between receiver addresses.
            ''' </summary>
            Public Overridable ReadOnly Property CodigoPostal() As String
                Get
                    Return MinetraLogic.Common.CodificaEnigma("CodigoPostal", -12)
                End Get
            End Property
        End Class

    End Class
End Namespace
