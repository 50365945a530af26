Namespace Forms
''' <summary>
''' The TXT import of layout 2 (option GAV when the general configuration's LayoutToUse is 2), for
''' the branch SucursalParam. The layout and its import are not in the repository: the window
''' opens empty.
''' </summary>
Public Class xSYSALIX110015
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>The branch the documents are imported for.</summary>
    Public Property SucursalParam As String

    Public Sub New()
        Text = "Importación de TXT"
        Name = "xSYSALIX110015"
    End Sub

End Class
End Namespace
