Namespace Forms
''' <summary>
''' The cancellation of documents by the UUIDs of a TXT file (option GJW), for the branch
''' SucursalParam. Its layout and process are not in the repository.
''' </summary>
Public Class xSYSALIX110016
    Inherits OptionWindow

    ''' <summary>The branch whose documents are cancelled.</summary>
    Public Property SucursalParam As String

    Public Sub New()
        MyBase.New("xSYSALIX110016", "Cancelación por UUID desde TXT")
    End Sub

End Class
End Namespace
