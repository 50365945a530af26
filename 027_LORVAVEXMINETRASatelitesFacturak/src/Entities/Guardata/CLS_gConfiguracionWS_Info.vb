' Holds web-service connection settings: a user name, password, URL and two further string
' settings, wsSing and wsOption. Every FieldName constant matches its property name except Id,
' which maps to NUM_DOC.
Namespace Entities.Guardata
    Public Class CLS_gConfiguracionWS_Info
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const UserName As String = "UserName"
            Public Const Password As String = "Password"
            Public Const URL As String = "URL"
            Public Const wsSing As String = "wsSing"
            Public Const wsOption As String = "wsOption"

        End Class

        Public Property Id As Integer

        Public Property UserName As String

        Public Property Password As String

        Public Property URL As String

        Public Property wsSing As String

        Public Property wsOption As String

    End Class
End Namespace
