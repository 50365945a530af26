''' <summary>Text pieces of the handlers.</summary>
Public Module Str

    Public Const SPC As String = " "
    ''' <summary>"Yes" of the copy indicator.</summary>
    Public Const SIM As String = "SIM"

End Module
