Namespace Forms.DIOT
''' <summary>
''' The multi-company DIOT of option GJV. Its content is not in the repository: the window opens
''' empty.
''' </summary>
Public Class xSYSALIX470010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public Sub New()
        Text = "DIOT Multiempresa"
        Name = "xSYSALIX470010"
    End Sub

End Class
End Namespace
