Namespace EntityObjects.cfdv3_3
    ''' <summary>The versions of the CFD that the 3.x schemas read (the first commit lacks their declarations).</summary>
    Public Module Versions
        Public Const ctevVer3_3 As String = "3.3"
        Public Const ctevVer3 As String = "3.0"
    End Module
End Namespace
