' Holds one end-user supplier contact record, with FieldName naming the column for each property.
' The record has two Integer keys, two flags, contact and address strings, a numeric extension and
' state id, and login fields. The properties carry no access modifier, which makes them Public in
' a Visual Basic class, and each one simply reads or writes its backing field. Most strings are
' initialized to String.Empty at declaration, but UserName is not and starts as Nothing.
Namespace EntityObjects
    Public Class CLS_EndUserSuppliersInfo

        ''' <summary>
        ''' Id maps to lower-case num_doc, and every other constant has the same spelling as its
        ''' property.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const ClientId As String = "ClientId"
            Public Const IsActive As String = "IsActive"
            Public Const IsWhoDecides As String = "IsWhoDecides"
            Public Const City As String = "City"
            Public Const District As String = "District"
            Public Const Email As String = "Email"
            Public Const Extension As String = "Extension"
            Public Const Fax As String = "Fax"
            Public Const FaxExtension As String = "FaxExtension"
            Public Const Name As String = "Name"
            Public Const Password As String = "Password"
            Public Const Position As String = "Position"
            Public Const PostCode As String = "PostCode"
            Public Const StateId As String = "StateId"
            Public Const Street As String = "Street"
            Public Const Telephone As String = "Telephone"
            Public Const Telephone2 As String = "Telephone2"
            Public Const UserName As String = "UserName"
        End Class

#Region "Attributes"
        ''' <summary>
        ''' Id and ClientId are separate Int32 values, both 0 until set. Nothing in this class ties
        ''' ClientId to another record.
        ''' </summary>
        Private _id As Int32
        Private _clientId As Int32
        ''' <summary>
        ''' Both flags default to False, so a fresh instance has IsActive and IsWhoDecides False
        ''' until a caller sets them.
        ''' </summary>
        Private _isActive As Boolean
        Private _IsWhoDecides As Boolean
        Private _city As String = String.Empty
        Private _district As String = String.Empty
        Private _email As String = String.Empty
        ''' <summary>
        ''' Extension is an Int32, while FaxExtension is a String. An unset extension therefore
        ''' reads 0, but an unset fax extension reads an empty string. An extension with leading
        ''' zeros loses them here, while a fax extension keeps them.
        ''' </summary>
        Private _extension As Int32
        Private _fax As String = String.Empty
        Private _faxextension As String = String.Empty
        Private _name As String = String.Empty
        ''' <summary>
        ''' The password is held exactly as given and returned as stored. This class performs no
        ''' other operation on it.
        ''' </summary>
        Private _password As String = String.Empty
        Private _position As String = String.Empty
        Private _postcode As String = String.Empty
        ''' <summary>
        ''' StateId defaults to 0 when unset, and the setter accepts any Int32.
        ''' </summary>
        Private _stateId As Int32
        Private _street As String = String.Empty
        Private _Telephone As String = String.Empty
        Private _Telephone2 As String = String.Empty
        ''' <summary>
        ''' This is the only string without an initializer, so UserName is Nothing on a new instance
        ''' while every other string is empty. Code that compares or trims it must test for Nothing
        ''' first.
        ''' </summary>
        Private _UserName As String
#End Region

#Region "Properties"
        Property Id() As Int32
            Get
                Return _id
            End Get
            Set(ByVal value As Int32)
                _id = value
            End Set
        End Property

        Property ClientId() As Int32
            Get
                Return _clientId
            End Get
            Set(ByVal value As Int32)
                _clientId = value
            End Set
        End Property

        Property IsActive() As Boolean
            Get
                Return _isActive
            End Get
            Set(ByVal value As Boolean)
                _isActive = value
            End Set
        End Property

        Property IsWhoDecides() As Boolean
            Get
                Return _IsWhoDecides
            End Get
            Set(ByVal value As Boolean)
                _IsWhoDecides = value
            End Set
        End Property

        Property City() As String
            Get
                Return _city
            End Get
            Set(ByVal value As String)
                _city = value
            End Set
        End Property

        Property District() As String
            Get
                Return _district
            End Get
            Set(ByVal value As String)
                _district = value
            End Set
        End Property

        Property Email() As String
            Get
                Return _email
            End Get
            Set(ByVal value As String)
                _email = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any Int32, including negative values, and reads 0 when never set.
        ''' </summary>
        Property Extension() As Int32
            Get
                Return _extension
            End Get
            Set(ByVal value As Int32)
                _extension = value
            End Set
        End Property

        Property Fax() As String
            Get
                Return _fax
            End Get
            Set(ByVal value As String)
                _fax = value
            End Set
        End Property

        Property FaxExtension() As String
            Get
                Return _faxextension
            End Get
            Set(ByVal value As String)
                _faxextension = value
            End Set
        End Property

        Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        Property Position() As String
            Get
                Return _position
            End Get
            Set(ByVal value As String)
                _position = value
            End Set
        End Property

        Property PostCode() As String
            Get
                Return _postcode
            End Get
            Set(ByVal value As String)
                _postcode = value
            End Set
        End Property

        Property StateId() As Int32
            Get
                Return _stateId
            End Get
            Set(ByVal value As Int32)
                _stateId = value
            End Set
        End Property

        Property Street() As String
            Get
                Return _street
            End Get
            Set(ByVal value As String)
                _street = value
            End Set
        End Property

        ''' <summary>
        ''' The telephone strings are kept as given, so formatting characters and leading zeros
        ''' survive unchanged.
        ''' </summary>
        Property Telephone() As String
            Get
                Return _Telephone
            End Get
            Set(ByVal value As String)
                _Telephone = value
            End Set
        End Property

        ''' <summary>
        ''' Telephone2 is independent of Telephone. Nothing here requires the first number to be
        ''' filled in before the second.
        ''' </summary>
        Property Telephone2() As String
            Get
                Return _Telephone2
            End Get
            Set(ByVal value As String)
                _Telephone2 = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing to this property or any other string property brings back the Nothing
        ''' state that the declarations otherwise avoid, so readers cannot assume a non-Nothing
        ''' value after the record has been populated.
        ''' </summary>
        Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
            End Set
        End Property

#End Region
    End Class

End Namespace
