' Holds a recipient address as ten text parts, Calle through CodigoPostal. Each part starts as an
' empty string, so no part of a new object reads as Nothing. Every column name carries the
' Destinatario prefix, the same prefix CLS_Destinatario uses but with different suffixes, so the
' two classes' column names never coincide. FieldNames and Fields repeat the same ten strings, one
' set as overridable properties and one as constants. CLS_Destinatario's own Domicilio property is
' a Complementos CLS_Domicilio, not this type.
Namespace Entity
Public Class CLS_DomicilioDestinatario
    Private _Calle As String = String.Empty
    Private _NumeroExterior As String = String.Empty
    ''' <summary>
    ''' An empty string is both the default and the value for an absent interior number, so the two
    ''' cases cannot be told apart.
    ''' </summary>
    Private _NumeroInterior As String = String.Empty
    Private _Colonia As String = String.Empty
    Private _Localidad As String = String.Empty
    Private _Referencia As String = String.Empty
    Private _Municipio As String = String.Empty
    Private _Estado As String = String.Empty
    Private _Pais As String = String.Empty
    Private _CodigoPostal As String = String.Empty

    Public Property Calle() As String
        Get
            Return _Calle
        End Get
        Set(ByVal value As String)
            _Calle = value
        End Set
    End Property

    Public Property NumeroExterior() As String
        Get
            Return _NumeroExterior
        End Get
        Set(ByVal value As String)
            _NumeroExterior = value
        End Set
    End Property

    Public Property NumeroInterior() As String
        Get
            Return _NumeroInterior
        End Get
        Set(ByVal value As String)
            _NumeroInterior = value
        End Set
    End Property

    Public Property Colonia() As String
        Get
            Return _Colonia
        End Get
        Set(ByVal value As String)
            _Colonia = value
        End Set
    End Property

    ''' <summary>
    ''' Localidad, Municipio and Estado are separate, unvalidated strings, and nothing here checks
    ''' that they agree with each other or with CodigoPostal.
    ''' </summary>
    Public Property Localidad() As String
        Get
            Return _Localidad
        End Get
        Set(ByVal value As String)
            _Localidad = value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return _Referencia
        End Get
        Set(ByVal value As String)
            _Referencia = value
        End Set
    End Property

    Public Property Municipio() As String
        Get
            Return _Municipio
        End Get
        Set(ByVal value As String)
            _Municipio = value
        End Set
    End Property

    Public Property Estado() As String
        Get
            Return _Estado
        End Get
        Set(ByVal value As String)
            _Estado = value
        End Set
    End Property

    Public Property Pais() As String
        Get
            Return _Pais
        End Get
        Set(ByVal value As String)
            _Pais = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, so a code such as 01000 keeps its leading zero. Stored as an Integer, it would
    ''' become 1000.
    ''' </summary>
    Public Property CodigoPostal() As String
        Get
            Return _CodigoPostal
        End Get
        Set(ByVal value As String)
            _CodigoPostal = value
        End Set
    End Property

    ''' <summary>
    ''' A subclass can override any of these to read another column name. The base strings must stay
    ''' equal to the constants in Fields.
    ''' </summary>
    Public Class FieldNames
        Public Overridable ReadOnly Property Calle() As String
            Get
                Return "DestinatarioCalle"
            End Get
        End Property

        Public Overridable ReadOnly Property NumeroExterior() As String
            Get
                Return "DestinatarioNumeroExterior"
            End Get
        End Property

        Public Overridable ReadOnly Property NumeroInterior() As String
            Get
                Return "DestinatarioNumeroInterior"
            End Get
        End Property

        Public Overridable ReadOnly Property Colonia() As String
            Get
                Return "DestinatarioColonia"
            End Get
        End Property

        Public Overridable ReadOnly Property Localidad() As String
            Get
                Return "DestinatarioLocalidad"
            End Get
        End Property

        Public Overridable ReadOnly Property Referencia() As String
            Get
                Return "DestinatarioReferencia"
            End Get
        End Property

        Public Overridable ReadOnly Property Municipio() As String
            Get
                Return "DestinatarioMunicipio"
            End Get
        End Property

        Public Overridable ReadOnly Property Estado() As String
            Get
                Return "DestinatarioEstado"
            End Get
        End Property

        Public Overridable ReadOnly Property Pais() As String
            Get
                Return "DestinatarioPais"
            End Get
        End Property

        Public Overridable ReadOnly Property CodigoPostal() As String
            Get
                Return "DestinatarioCodigoPostal"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Compile-time copies of the ten FieldNames strings. A column renamed in one set has to be
    ''' renamed in the other, or the two lookups will read different columns.
    ''' </summary>
    Public Class Fields
        Public Const Calle As String = "DestinatarioCalle"
        Public Const NumeroExterior As String = "DestinatarioNumeroExterior"
        Public Const NumeroInterior As String = "DestinatarioNumeroInterior"
        Public Const Colonia As String = "DestinatarioColonia"
        Public Const Localidad As String = "DestinatarioLocalidad"
        Public Const Referencia As String = "DestinatarioReferencia"
        Public Const Municipio As String = "DestinatarioMunicipio"
        Public Const Estado As String = "DestinatarioEstado"
        Public Const Pais As String = "DestinatarioPais"
        Public Const CodigoPostal As String = "DestinatarioCodigoPostal"
    End Class

End Class
End Namespace
