Namespace Forms
''' <summary>
''' The window of option GKA, beside the database connection xSYSALIX460010. Its content is not in
''' the repository: the window opens empty.
''' </summary>
Public Class xSYSALIX460011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Sub New()
        Text = "xSYSALIX460011"
        Name = "xSYSALIX460011"
    End Sub

End Class
End Namespace
