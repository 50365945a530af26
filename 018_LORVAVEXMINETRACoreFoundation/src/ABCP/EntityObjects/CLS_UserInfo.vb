' Holds one user's record as plain properties. FieldName gives a string key for each property, and
' MemberOf holds a list of CLS_RelGroupUserInfo entries.
#Region "Using Block"
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.CatalogObjects
#End Region

Namespace ABCP.EntityObjects
Public Class CLS_UserInfo

#Region "Declarations & Constants"
    ''' <summary>
    ''' Each constant is the key string for the property of the same name, except UseEmail, whose
    ''' property is UseMail.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "Id"
        Public Const Initials As String = "INICPW"
        Public Const Name As String = "NOMBREPW"
        Public Const Login As String = "LOGIN"
        Public Const Password As String = "PASET"
        Public Const PositionId As String = "PUESTO"
        Public Const Level As String = "NIVEL"
        Public Const InitialDay As String = "DIAINI"
        Public Const FinalDay As String = "DIAFIN"
        Public Const InitialHour As String = "HORAINI"
        Public Const FinalHour As String = "HORAFIN"
        Public Const Days As String = "DIAS"
        Public Const Email As String = "EMAIL"
        Public Const Code As String = "CODIGO"
        Public Const ChiefId As String = "IDJEFE"
        Public Const UseEmail As String = "USAR_EMAIL"
    End Class

#End Region

#Region "Properties"
    Public Property Id As Int32

    Public Property Initials As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Login As String = String.Empty
    Public Property Password As String = String.Empty
    Public Property PositionId As Int32
    Public Property Level As Int32
    ''' <summary>
    ''' The defaults run from day 1 to day 31, so until they are changed a new object spans every
    ''' day number a month can have.
    ''' </summary>
    Public Property InitialDay As Int16 = 1
    Public Property FinalDay As Int16 = 31
    ''' <summary>
    ''' Both defaults fall on the same calendar date, one at midnight and one at 23:59:59, so
    ''' together they cover that whole day.
    ''' </summary>
    Public Property InitialHour As Date = #1/1/2010#
    Public Property FinalHour As Date = #1/1/2010 11:59:59 PM#
    Public Property Days As String = String.Empty
    Public Property Email As String = String.Empty
    Public Property Code As String = String.Empty
    Public Property ChiefId As Int32

    Public Property UseMail As Boolean

    ''' <summary>
    ''' This has no initializer, so it is Nothing until assigned and must be checked before it is
    ''' iterated.
    ''' </summary>
    Public Property MemberOf As List(Of CLS_RelGroupUserInfo)
#End Region

End Class

End Namespace
