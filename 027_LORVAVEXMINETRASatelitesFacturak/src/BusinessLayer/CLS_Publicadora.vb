Namespace BusinessLayer
    ''' <summary>The program code under which the catalogue publisher's menu options and ribbon elements are written.</summary>
    Public NotInheritable Class CLS_Publicadora
        Public Const Identifier As String = "Publicadora"
    End Class
End Namespace
