' Holds one record of document add-on data as plain mutable values. Private backing fields carry
' the defaults, and each public property reads or writes its field directly, with no checks and no
' side effects. The nested Fields class supplies string names that pair each property with an
' outside column or key, so other code can use Fields constants instead of literal text. Instances
' share no state and need no call order: any property may be set or read at any time.
Namespace EntityObjects.Complementos
''' <summary>
''' Partial building-services add-on for one document, keyed by NUM_DOC. Every property, including
''' each address part, has a matching entry in Fields.
''' </summary>
Public Class CLS_ServiciosParcialesInfo
    ''' <summary>
    ''' A new instance reports zero for Id until something assigns it. Fields.ID pairs this value
    ''' with the name NUM_DOC, not with the property's own name, so any lookup by property name
    ''' would miss it.
    ''' </summary>
    Private _Id As Integer = 0
    ''' <summary>
    ''' A new instance reports "1.0" for Version until it is overwritten, so a record that is never
    ''' given a version still carries that text.
    ''' </summary>
    Private _Version As String = "1.0"
    ''' <summary>
    ''' All text fields start as "". A record loaded with no address still returns empty strings
    ''' rather than Nothing.
    ''' </summary>
    Private _NumPerLicoAut As String = String.Empty
    Private _Calle As String = String.Empty
    Private _NoInterior As String = String.Empty
    Private _NoExterior As String = String.Empty
    Private _Referencia As String = String.Empty
    Private _Colonia As String = String.Empty
    Private _Localidad As String = String.Empty
    Private _Municipio As String = String.Empty
    Private _Estado As String = String.Empty
    Private _CodigoPostal As String = String.Empty
    ''' <summary>
    ''' The operation ids default to 0 and map to the OperacionId, OperacionBookId and
    ''' OperacionGenericId columns.
    ''' </summary>
    Private _OperacionId As Integer = 0
    Private _OperacionBookId As Integer = 0
    Private _OperacionGenericId As Integer = 0
    ''' <summary>
    ''' Id is a plain pass-through, and its setter accepts any Integer, including zero and
    ''' negatives, without complaint.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return Me._Version
        End Get
        Set(ByVal value As String)
            Me._Version = value
        End Set
    End Property
    ''' <summary>
    ''' This setter and the text setters below store whatever they receive, Nothing included.
    ''' Assigning Nothing replaces the empty-string default, so after such an assignment a reader
    ''' gets Nothing back instead of "".
    ''' </summary>
    Public Property NumPerLicoAut() As String
        Get
            Return Me._NumPerLicoAut
        End Get
        Set(ByVal value As String)
            Me._NumPerLicoAut = value
        End Set
    End Property
    Public Property Calle() As String
        Get
            Return Me._Calle
        End Get
        Set(ByVal value As String)
            Me._Calle = value
        End Set
    End Property
    Public Property NoExterior() As String
        Get
            Return Me._NoExterior
        End Get
        Set(ByVal value As String)
            Me._NoExterior = value
        End Set
    End Property
    Public Property NoInterior() As String
        Get
            Return Me._NoInterior
        End Get
        Set(ByVal value As String)
            Me._NoInterior = value
        End Set
    End Property
    Public Property Colonia() As String
        Get
            Return Me._Colonia
        End Get
        Set(ByVal value As String)
            Me._Colonia = value
        End Set
    End Property
    Public Property Localidad() As String
        Get
            Return Me._Localidad
        End Get
        Set(ByVal value As String)
            Me._Localidad = value
        End Set
    End Property
    Public Property Referencia() As String
        Get
            Return Me._Referencia
        End Get
        Set(ByVal value As String)
            Me._Referencia = value
        End Set
    End Property
    Public Property Municipio() As String
        Get
            Return Me._Municipio
        End Get
        Set(ByVal value As String)
            Me._Municipio = value
        End Set
    End Property
    Public Property Estado() As String
        Get
            Return Me._Estado
        End Get
        Set(ByVal value As String)
            Me._Estado = value
        End Set
    End Property
    Public Property CodigoPostal() As String
        Get
            Return Me._CodigoPostal
        End Get
        Set(ByVal value As String)
            Me._CodigoPostal = value
        End Set
    End Property
    ''' <summary>
    ''' The three operation id setters accept any Integer, negatives included. Zero stays as the
    ''' value until one is assigned, so a zero can mean either "never set" or an assigned zero.
    ''' </summary>
    Public Property OperacionId() As Integer
        Get
            Return Me._OperacionId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionId = value
        End Set
    End Property
    Public Property OperacionBookId() As Integer
        Get
            Return Me._OperacionBookId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionBookId = value
        End Set
    End Property
    Public Property OperacionGenericId() As Integer
        Get
            Return Me._OperacionGenericId
        End Get
        Set(ByVal value As Integer)
            Me._OperacionGenericId = value
        End Set
    End Property
    ''' <summary>
    ''' Fields lists NoInterior before NoExterior, the reverse of the property order. Each column is
    ''' matched by its constant name.
    ''' </summary>
    Public Class Fields
        ''' <summary>
        ''' Each name is a Const, so it is fixed at compile time and copied into the code that uses
        ''' it. Code in other assemblies keeps the old text until it is rebuilt, so renaming a
        ''' column here needs those users recompiled.
        ''' </summary>
        Public Const ID = "NUM_DOC"
        Public Const Version = "Version"
        Public Const NumPerLicoAut = "NumPerLicoAut"
        Public Const Calle = "Calle"
        Public Const NoInterior = "NoInterior"
        Public Const NoExterior = "NoExterior"
        Public Const Referencia = "Referencia"
        Public Const Colonia = "Colonia"
        Public Const Localidad = "Localidad"
        Public Const Municipio = "Municipio"
        Public Const Estado = "Estado"
        Public Const CodigoPostal = "CodigoPostal"
        ''' <summary>
        ''' These three names match their property names exactly, unlike ID, whose property is Id
        ''' but whose text is NUM_DOC.
        ''' </summary>
        Public Const OperacionId = "OperacionId"
        Public Const OperacionBookId = "OperacionBookId"
        Public Const OperacionGenericId = "OperacionGenericId"
    End Class

End Class
End Namespace
