''' <summary>
''' Holds one postal address. Every field starts as String.Empty, so a new instance returns empty
''' strings rather than Nothing until a setter runs.
''' </summary>
Public Class CLS_DomicilioInfo
#Region "Propiedades"

    ''' <summary>
    ''' The class only stores these fields: no member checks that they fit together or trims them,
    ''' so a Colonia that does not match its CodigoPostal, or a value with stray spaces, is kept as
    ''' given.
    ''' </summary>
    Private mCalle As String = String.Empty
    Private mnoExterior As String = String.Empty
    Private mnoInterior As String = String.Empty
    Private mColonia As String = String.Empty
    Private mLocalidad As String = String.Empty
    Private mReferencia As String = String.Empty
    Private mMunicipio As String = String.Empty
    Private mEstado As String = String.Empty
    Private mPais As String = String.Empty
    Private mCodigoPostal As String = String.Empty

#End Region

    ''' <summary>
    ''' Each setter stores the value as passed. Assigning Nothing replaces the empty default, so
    ''' after that the getter can return Nothing.
    ''' </summary>
    Public Property Calle As String
        Get
            ' Returning the stored string directly is enough, because .NET strings are immutable
            ' and a caller cannot change the address through the returned value.
            Return mCalle
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mCalle = value
        End Set
    End Property

    ''' <summary>
    ''' noExterior and noInterior are independent free-text fields, so a building number like "12-B"
    ''' or an interior like "Depto 3" keeps its letters and punctuation.
    ''' </summary>
    Public Property noExterior As String
        Get
            Return mnoExterior
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mnoExterior = value
        End Set
    End Property

    Public Property noInterior As String
        Get
            Return mnoInterior
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mnoInterior = value
        End Set
    End Property

    Public Property Colonia As String
        Get
            Return mColonia
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mColonia = value
        End Set
    End Property

    Public Property Localidad As String
        Get
            Return mLocalidad
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mLocalidad = value
        End Set
    End Property

    Public Property Referencia As String
        Get
            Return mReferencia
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mReferencia = value
        End Set
    End Property

    Public Property Municipio As String
        Get
            Return mMunicipio
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mMunicipio = value
        End Set
    End Property

    Public Property Estado As String
        Get
            Return mEstado
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mEstado = value
        End Set
    End Property

    ''' <summary>
    ''' Pais has no default beyond the empty string, so a new instance reports an empty country
    ''' until a caller assigns one.
    ''' </summary>
    Public Property Pais As String
        Get
            Return mPais
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "Mexico", value)
            mPais = value
        End Set
    End Property

    ''' <summary>
    ''' Keeping the postal code as text preserves leading zeros: "01000" comes back as "01000",
    ''' where a numeric field would turn it into 1000.
    ''' </summary>
    Public Property CodigoPostal As String
        Get
            Return mCodigoPostal
        End Get
        Set(ByVal value As String)
            IIf(value = String.Empty, "N/A", value)
            mCodigoPostal = value
        End Set
    End Property

End Class
