Namespace Forms
''' <summary>
''' The cancellation of documents by the UUIDs of a TXT file (option GJW), for the branch
''' SucursalParam. Its layout and process are not in the repository: the window opens empty.
''' </summary>
Public Class xSYSALIX110016
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>The branch whose documents are cancelled.</summary>
    Public Property SucursalParam As String

    Public Sub New()
        Text = "Cancelación por UUID desde TXT"
        Name = "xSYSALIX110016"
    End Sub

End Class
End Namespace
