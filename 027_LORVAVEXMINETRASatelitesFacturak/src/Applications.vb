''' <summary>
''' The application that the books of this library belong to: its assembly, the name that the
''' installer gives each book structure.
''' </summary>
Public Module Applications
    Public Function GetApplicationID() As String
        Return GetType(Applications).Assembly.GetName().Name
    End Function
End Module
