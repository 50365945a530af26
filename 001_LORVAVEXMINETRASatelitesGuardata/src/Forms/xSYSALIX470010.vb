Namespace Forms
''' <summary>
''' The window of option GKB. Its content is not in the repository: the window opens empty.
''' </summary>
Public Class xSYSALIX470010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Sub New()
        Text = "xSYSALIX470010"
        Name = "xSYSALIX470010"
    End Sub

End Class
End Namespace
