' Holds one project's server, database, user and password settings for several connections
' (Password, Estuder, Ebook, Minetra), plus licence, library and version values, as plain
' read-write properties with no logic or validation. The nested FieldName class supplies string
' keys for a subset of these values, and several keys differ from their property's name, so a key
' cannot be built from the property name alone.
Imports LORVAVEX.MINETRA.Common

Namespace CHK_NET.EntityObjects
    Public Class CLS_ProjectInfo
        ''' <summary>
        ''' The key strings are upper case and mostly the property name run together, but Id maps to
        ''' "CVE_ENC", CreationDate to "FHA_ALTA" and the Exe_Version property to the ExeVersion
        ''' constant "EXE_VERSION".
        ''' </summary>
        Public class FieldName
            Public Const Id As String = "CVE_ENC"
            Public Const CreationDate As String = "FHA_ALTA"
            Public Const ProjectId As String = "PROJECTID"
            Public Const ProjectKey As String = "PROJECTKEY"
            Public Const ProjectCode As String = "PROJECTCODE"
            Public Const ProjectName As String = "PROJECTNAME"
            Public Const EbookDatabase As String = "EBOOKDATABASE"
            Public Const EbookPassword As String = "EBOOKPASSWORD"
            Public Const EbookServer As String = "EBOOKSERVER"
            Public Const EbookUser As String = "EBOOKUSER"
            ''' <summary>
            ''' The four Config keys have no property of the same name in this class, while the
            ''' Estuder properties, ClientId and the library fields have no key here, so keys and
            ''' properties do not pair one-to-one.
            ''' </summary>
            Public Const ConfigDatabase As String = "CONFIGDATABASE"
            Public Const ConfigPassword As String = "CONFIGPASSWORD"
            Public Const ConfigServer As String = "CONFIGSERVER"
            Public Const ConfigUser As String = "CONFIGUSER"
            Public Const PasswordDatabase As String = "PASSWORDDATABASE"
            Public Const PasswordPassword As String = "PASSWORDPASSWORD"
            Public Const PasswordServer As String = "PASSWORDSERVER"
            Public Const PasswordUser As String = "PASSWORDUSER"
            Public Const MinetraDatabase As String = "MINETRADATABASE"
            Public Const MinetraPassword As String = "MINETRAPASSWORD"
            Public Const MinetraServer As String = "MINETRASERVER"
            Public Const MinetraUser As String = "MINETRAUSER"
            Public Const LicenseObjectId As String = "LICENSEOBJECTID"
            Public Const LicenseSerial As String = "LICENSESERIAL"
            Public Const Consecutivo As String = "CONSECUTIVO"
            Public Const ExeVersion As String = "EXE_VERSION"
        End Class

        Public Property Id As Integer
        Public Property ClientId As Integer
        ''' <summary>
        ''' Each String property below starts as String.Empty, except Exe_Version, so it reads as ""
        ''' rather than Nothing until it is assigned.
        ''' </summary>
        Public Property PasswordServer As String = String.Empty
        Public Property EstuderServer As String = String.Empty
        Public Property EbookServer As String = String.Empty
        Public Property PasswordDatabase As String = String.Empty
        Public Property EstuderDatabase As String = String.Empty
        Public Property EbookDatabase As String = String.Empty
        Public Property PasswordUser As String = String.Empty
        Public Property EstuderUser As String = String.Empty
        Public Property EbookUser As String = String.Empty
        Public Property PasswordPassword As String = String.Empty
        Public Property EstuderPassword As String = String.Empty
        Public Property EbookPassword As String = String.Empty
        Public Property ConfigurationName As String = String.Empty
        ''' <summary>
        ''' Defaults to 1 January 1900, not Date.MinValue, so an unset value compares equal to New
        ''' Date(1900, 1, 1).
        ''' </summary>
        Public Property CreationDate As Date = New Date(1900, 1, 1)
        Public Property ImageName As String = String.Empty
        Public Property IdSerial As Integer
        Public Property Comment As String = String.Empty
        Public Property ProjectKey As String =  String.Empty
        Public Property LibraryCategory As Integer
        ''' <summary>
        ''' Starts at 0, as do the Integer properties such as Id, ClientId, IdSerial,
        ''' LibraryCategory and Consecutivo until they are assigned.
        ''' </summary>
        Public Property LibraryPrice As Decimal
        Public Property LibraryName As String = String.Empty
        ''' <summary>
        ''' Has no initializer, so unlike the other String properties it is Nothing until set, and
        ''' string calls on it need a Nothing check first.
        ''' </summary>
        Public Property Exe_Version As String
        Public Property LicenseObjectId As String =  String.Empty
        Public Property LicenseSerial As String =  String.Empty
        Public Property ProjectName As String = String.Empty
        Public Property ProjectCode As String = String.Empty
        Public Property MinetraServer As String = String.Empty
        Public Property MinetraUser As String = String.Empty
        Public Property MinetraPassword As String = String.Empty
        Public Property MinetraDatabase As String = String.Empty
        Public Property Consecutivo As Integer 'Para saber el orden en el que se tiene que tomar la informacion del proyecto
    End Class
End Namespace
