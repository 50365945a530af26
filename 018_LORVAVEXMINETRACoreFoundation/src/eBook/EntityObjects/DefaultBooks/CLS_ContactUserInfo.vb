' Describes a contact person linked to a client through ClientId, with address, phone, login and
' flag fields, and a nested FieldName class that maps each property to a key name. Every constant
' matches its property name except Id, which maps to lowercase "num_doc". CLS_CompanyInfo uses
' uppercase "NUM_DOC" for the same role, so a case-sensitive lookup treats the two differently.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_ContactUserInfo

#Region "Attributes"

    ''' <summary>
    ''' The Integer properties default to 0, so a ClientId or StateId of 0 cannot be told apart from
    ''' one that was never assigned.
    ''' </summary>
    Public Property Id As Integer
    Public Property ClientId As Integer
    Public Property IsActive As Boolean
    Public Property IsWhoDecides As Boolean
    ''' <summary>
    ''' Most string properties default to String.Empty. DirectoryCode, Empresa and Notas have no
    ''' initializer and start as Nothing, so callers must check those three for Nothing.
    ''' </summary>
    Public Property City As String = String.Empty
    Public Property District As String = String.Empty
    Public Property Email As String = String.Empty
    ''' <summary>
    ''' Extension is an Integer while FaxExtension is a String. A phone extension therefore defaults
    ''' to 0, and any leading zeros are lost.
    ''' </summary>
    Public Property Extension As Integer
    Public Property Fax As String = String.Empty
    Public Property FaxExtension As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Password As String = String.Empty
    Public Property Position As String = String.Empty
    Public Property PostCode As String = String.Empty
    Public Property StateId As Integer
    Public Property Street As String = String.Empty
    Public Property Telephone As String = String.Empty
    Public Property Telephone2 As String = String.Empty
    Public Property UserName As String = String.Empty
    Public Property DirectoryCode As String
    Public Property Empresa As String
    Public Property Notas As String
    ''' <summary>
    ''' AdminUser is an Integer rather than a Boolean, so values other than 0 and 1 can be stored in
    ''' it.
    ''' </summary>
    Public Property AdminUser As Integer
    Public Property ClaveCliente As String = String.Empty
    Public Property EnvioAutomatico As Boolean = False

#End Region

#Region "FieldName"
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
        Public Const DirectoryCode As String = "DirectoryCode"
        Public Const Empresa As String = "Empresa"
        Public Const Notas As String = "Notas"
        Public Const AdminUser As String = "AdminUser"
        Public Const ClaveCliente As String = "ClaveCliente"
        Public Const EnvioAutomatico As String = "EnvioAutomatico"
    End Class
#End Region

End Class
End Namespace
