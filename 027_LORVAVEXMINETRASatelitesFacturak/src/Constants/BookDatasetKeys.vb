''' <summary>
''' Keys of the book data sets; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class BookDatasetKeys
    Public Const Clients As String = "Clients"
End Class
