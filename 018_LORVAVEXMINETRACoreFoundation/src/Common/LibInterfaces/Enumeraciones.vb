Namespace Global.CoreFoundation_Generales_LibInterfaces
    ''' <summary>Enumerations of the general interfaces' library, under the name the satellites give it.</summary>
    Public NotInheritable Class Enumeraciones
        ''' <summary>The case a template field's text is written in.</summary>
        Public Enum eLetters
            Mayusculas
        End Enum
    End Class
End Namespace
