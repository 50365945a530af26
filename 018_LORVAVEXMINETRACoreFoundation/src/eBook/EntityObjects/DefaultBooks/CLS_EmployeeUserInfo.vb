' Holds one employee user record as plain auto-properties, with no behaviour of its own. The
' nested FieldName class supplies one string key per property, so code that reads or writes
' records by name can use the constants instead of literals. Nothing in the class enforces
' formats, ranges or required values.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_EmployeeUserInfo

    Public Class FieldName
        ''' <summary>
        ''' Id is the one key that differs from its property name: it maps to "num_doc", so
        ''' name-based mapping must use this constant.
        ''' </summary>
        Public Const Id = "num_doc"
        Public Const RFC = "RFC"
        Public Const NumEmpleado = "NumEmpleado"
        Public Const ClientId = "ClientId"
        Public Const IsActive = "IsActive"
        Public Const IsWhoDecides = "IsWhoDecides"
        Public Const City = "City"
        Public Const District = "District"
        Public Const Email = "Email"
        Public Const Extension = "Extension"
        Public Const Fax = "Fax"
        Public Const FaxExtension = "FaxExtension"
        Public Const Name = "Name"
        Public Const Password = "Password"
        Public Const Position = "Position"
        Public Const PostCode = "PostCode"
        Public Const StateId = "StateId"
        Public Const Street = "Street"
        Public Const Telephone = "Telephone"
        Public Const Telephone2 = "Telephone2"
        Public Const UserName = "UserName"
        Public Const DirectoryCode = "DirectoryCode"
        Public Const Empresa = "Empresa"
        Public Const Notas = "Notas"
        Public Const AdminUser = "AdminUser"
        Public Const ClaveCliente = "ClaveCliente"
        Public Const EnvioAutomatico = "EnvioAutomatico"
    End Class

    Public Property Id As Integer
    ''' <summary>
    ''' String properties with an initializer start as String.Empty, so readers get "" rather than
    ''' Nothing before assignment.
    ''' </summary>
    Public Property RFC As String = String.Empty
    Public Property NumEmpleado As String = String.Empty
    Public Property ClientId As Integer
    Public Property IsActive As Boolean
    Public Property IsWhoDecides As Boolean
    Public Property City As String = String.Empty
    Public Property District As String = String.Empty
    Public Property Email As String = String.Empty
    ''' <summary>
    ''' Extension is Integer while FaxExtension is String, so the two need different handling when
    ''' converted.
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
    ''' <summary>
    ''' DirectoryCode, Empresa and Notas have no initializer and start as Nothing, unlike the other
    ''' strings, so callers should check for Nothing.
    ''' </summary>
    Public Property DirectoryCode As String
    Public Property Empresa As String
    Public Property Notas As String
    ''' <summary>
    ''' AdminUser is an Integer, not a Boolean, and defaults to 0.
    ''' </summary>
    Public Property AdminUser As Integer
    Public Property ClaveCliente As String = String.Empty
    Public Property EnvioAutomatico As Boolean = False

End Class
End Namespace
