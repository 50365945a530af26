Namespace Forms
''' <summary>
''' The window of a menu option whose content the repository does not hold: it opens empty, under
''' its name and caption.
''' </summary>
Public MustInherit Class OptionWindow
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Protected Sub New(ByVal FormName As String, ByVal Caption As String)
        Name = FormName
        Text = Caption
    End Sub

End Class
End Namespace
