''' <summary>
''' Local transferred taxes; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class IMPLOCTRASLADADO
    Public Const ISH As String = "ISH"
End Class
