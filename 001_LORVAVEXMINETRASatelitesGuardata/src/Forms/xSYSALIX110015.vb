Namespace Forms
''' <summary>
''' The TXT import of layout 2 (option GAV when the general configuration's LayoutToUse is 2), for
''' the branch SucursalParam. The layout and its import are not in the repository.
''' </summary>
Public Class xSYSALIX110015
    Inherits OptionWindow

    ''' <summary>The branch the documents are imported for.</summary>
    Public Property SucursalParam As String

    Public Sub New()
        MyBase.New("xSYSALIX110015", "Importación de TXT")
    End Sub

End Class
End Namespace
