' Holds one client's record as plain properties. FieldName gives a string key for each property,
' and eClientType classifies the client.
Namespace CHK_NET.EntityObjects
Public Class CLS_ClientInfo

#Region "Nested Objects"
    ''' <summary>
    ''' Each constant is the key string for the property of the same name.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "ID"
        Public Const Code As String = "CVE_CLIENTE"
        Public Const Name As String = "NOMBRE"
        Public Const Address As String = "DIRECCION"
        Public Const Email As String = "CORREO"
        Public Const Password As String = "PASSWORD"
        Public Const Comments As String = "COMO"
        Public Const CreationDate As String = "FHA_ALTA"
        Public Const ParentId As String = "CVE_PADRE"
        Public Const ClientType As String = "TIPO_CLIENTE"
        Public Const PhoneNumber As String = "TELEFONO"
    End Class

    ''' <summary>
    ''' ClientType starts at 0, so a new client is Normal unless it is set to Reseller.
    ''' CLS_LicenseInfo reuses this enum.
    ''' </summary>
    Public Enum eClientType
        Normal = 0
        Reseller = 1
    End Enum
#End Region

#Region "Properties"
    Public Property Id As Int32
    Public Property Code As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Address As String = String.Empty
    Public Property Email As String = String.Empty
    Public Property Password As String = String.Empty
    Public Property Comments As String = String.Empty
    ''' <summary>
    ''' Until assigned, this holds Date's default value rather than Nothing, and ParentId likewise
    ''' stays 0.
    ''' </summary>
    Public Property CreationDate As Date
    Public Property ParentId As Int32
    Public Property ClientType As eClientType
    Public Property PhoneNumber As String = String.Empty
#End Region

End Class
End Namespace
