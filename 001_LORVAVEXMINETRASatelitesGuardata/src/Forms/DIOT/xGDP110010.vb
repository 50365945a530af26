Namespace Forms.DIOT
''' <summary>
''' The DIOT window of option GJT. Its content is not in the repository: the window opens empty.
''' </summary>
Public Class xGDP110010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Sub New()
        Text = "DIOT"
        Name = "xGDP110010"
    End Sub

End Class
End Namespace
