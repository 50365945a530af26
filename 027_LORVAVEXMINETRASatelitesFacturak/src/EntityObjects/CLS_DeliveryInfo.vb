' Holds one delivery-address record (RFC, key, branch name and a street address), with FieldName
' naming the columns. The constructor sets every string property to String.Empty through its
' setter, so a new instance returns empty strings rather than Nothing until a caller assigns
' something else. Id is left at 0, and every property stores and returns its value without
' validation.
Namespace EntityObjects

    Public Class CLS_DeliveryInfo

        ''' <summary>
        ''' Id maps to the lower-case num_doc column. Each of the other constants has the same
        ''' spelling as its property.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const RFC As String = "RFC"
            Public Const Clave As String = "Clave"
            Public Const NombreSucursal As String = "NombreSucursal"
            Public Const Calle As String = "Calle"
            Public Const NumeroExterior As String = "NumeroExterior"
            Public Const NumeroInterior As String = "NumeroInterior"
            Public Const Colonia As String = "Colonia"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Ciudad As String = "Ciudad"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
        End Class

#Region "Attributes"
        'Identifier
        Private _id As Int32
        ''' <summary>
        ''' The backing fields carry no initializers, so their empty starting values come only from
        ''' the constructor.
        ''' </summary>
        Private _RFC As String
        'Unique code identifier 
        Private _clave As String
        'Branch name
        Private _nombreSucursal As String
        Private _calle As String
        ''' <summary>
        ''' House numbers are strings, so they keep whatever text they are given and are never
        ''' parsed as numbers.
        ''' </summary>
        Private _numeroExterior As String
        Private _numeroInterior As String
        Private _colonia As String
        ''' <summary>
        ''' Postal code is a string, so leading zeros are preserved.
        ''' </summary>
        Private _codigoPostal As String
        Private _ciudad As String
        Private _estado As String
        Private _pais As String
#End Region

        ''' <summary>
        ''' Assigns through the properties rather than the fields, so any logic later added to a
        ''' setter also runs here. All eleven string properties are set. Id is not set and stays at
        ''' 0.
        ''' </summary>
        Public Sub New()
            Calle = String.Empty
            Ciudad = String.Empty
            Clave = String.Empty
            CodigoPostal = String.Empty
            Colonia = String.Empty
            Estado = String.Empty
            NombreSucursal = String.Empty
            NumeroExterior = String.Empty
            NumeroInterior = String.Empty
            Pais = String.Empty
            RFC = String.Empty
        End Sub

#Region "Properties"

        ''' <summary>
        ''' The setter accepts any Int32, including 0 and negative values.
        ''' </summary>
        Public Property Id() As Int32
            Get
                Return _id
            End Get
            Set(ByVal value As Int32)
                _id = value
            End Set
        End Property

        ''' <summary>
        ''' A setter given Nothing stores Nothing, which replaces the constructor's empty default.
        ''' From then on, callers can no longer count on a non-Nothing value.
        ''' </summary>
        Public Property RFC() As String
            Get
                Return _RFC
            End Get
            Set(ByVal value As String)
                _RFC = value
            End Set
        End Property

        Public Property Clave() As String
            Get
                Return _clave
            End Get
            Set(ByVal value As String)
                _clave = value
            End Set
        End Property

        Public Property NombreSucursal() As String
            Get
                Return _nombreSucursal
            End Get
            Set(ByVal value As String)
                _nombreSucursal = value
            End Set
        End Property

        Public Property Calle() As String
            Get
                Return _calle
            End Get
            Set(ByVal value As String)
                _calle = value
            End Set
        End Property

        Public Property NumeroExterior() As String
            Get
                Return _numeroExterior
            End Get
            Set(ByVal value As String)
                _numeroExterior = value
            End Set
        End Property

        Public Property NumeroInterior() As String
            Get
                Return _numeroInterior
            End Get
            Set(ByVal value As String)
                _numeroInterior = value
            End Set
        End Property

        Public Property Colonia() As String
            Get
                Return _colonia
            End Get
            Set(ByVal value As String)
                _colonia = value
            End Set
        End Property

        Public Property CodigoPostal() As String
            Get
                Return _codigoPostal
            End Get
            Set(ByVal value As String)
                _codigoPostal = value
            End Set
        End Property

        Public Property Ciudad() As String
            Get
                Return _ciudad
            End Get
            Set(ByVal value As String)
                _ciudad = value
            End Set
        End Property

        Public Property Estado() As String
            Get
                Return _estado
            End Get
            Set(ByVal value As String)
                _estado = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other string properties, Pais starts as String.Empty from the constructor and
        ''' returns Nothing only if a caller assigns Nothing.
        ''' </summary>
        Public Property Pais() As String
            Get
                Return _pais
            End Get
            Set(ByVal value As String)
                _pais = value
            End Set
        End Property


#End Region

    End Class

End Namespace
