''' <summary>
''' Template sections; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class SECTIONS
    Public Const SECTION_E As String = "SECTION_E"
End Class
