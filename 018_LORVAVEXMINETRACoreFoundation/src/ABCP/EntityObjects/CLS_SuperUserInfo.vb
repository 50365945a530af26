' Holds one user's account data, access window and group links, and FieldName gives the column
' name for each stored value. Most strings start empty and the access window starts at day 1 to 31
' and the whole day, so a fresh instance has usable defaults.
Namespace ABCP.EntityObjects
''' <summary>
''' Clase para guardar los datos de usuarios
''' </summary>
Public Class CLS_SuperUserInfo

    Public Property Id As Integer
    Public Property Initials As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Login As String = String.Empty
    Public Property Password As String = String.Empty
    Public Property PositionId As Integer
    Public Property Level As Integer
    ''' <summary>
    ''' The defaults 1 and 31 span every day number a month can have.
    ''' </summary>
    Public Property InitialDay As Int16 = 1
    Public Property FinalDay As Int16 = 31
    ''' <summary>
    ''' Both defaults fall on the same fixed calendar day and differ only in time, giving a window
    ''' from 00:00:00 to 23:59:59.
    ''' </summary>
    Public Property InitialHour As DateTime = New DateTime(2010, 1, 1, 0, 0, 0)
    Public Property FinalHour As DateTime = New DateTime(2010, 1, 1, 23, 59, 59)
    Public Property Days As String = String.Empty
    Public Property Email As String = String.Empty
    Public Property Code As String = String.Empty
    Public Property ChiefId As Integer
    Public Property UseMail As Boolean
    ''' <summary>
    ''' MemberOf and Telefono have no initializer, so they are Nothing on a new instance, unlike the
    ''' other strings; MemberOf has no column constant.
    ''' </summary>
    Public Property MemberOf As List(Of CLS_RelGroupUserInfo)
    Public Property Telefono As String


    ''' <summary>
    ''' Nombres de campo para la tabla de usuarios en la base de datos
    ''' </summary>
    Public Class FieldName

        Public Const Id As String = "CVE_ENC"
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
        ''' <summary>
        ''' Column for the UseMail property; the constant is named UseEmail.
        ''' </summary>
        Public Const UseEmail As String = "USAR_EMAIL"
        Public Const Telefono As String = "TELEFONO"

    End Class

End Class
End Namespace
