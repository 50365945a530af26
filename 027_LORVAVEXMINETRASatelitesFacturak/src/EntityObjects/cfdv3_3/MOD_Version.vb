Namespace EntityObjects.cfdv3_3
    ''' <summary>The version attribute of a CFDI 3.3, as its XML text holds it (either capitalisation).</summary>
    Public Module MOD_Version
        Public Const ctevVer3_3 As String = "Version=""3.3"
        Public Const ctevVer3 As String = "version=""3.3"
    End Module
End Namespace
