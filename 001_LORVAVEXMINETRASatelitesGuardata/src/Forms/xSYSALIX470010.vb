Namespace Forms
''' <summary>
''' The window of option GKB.
''' </summary>
Public Class xSYSALIX470010
    Inherits OptionWindow

    Public Sub New()
        MyBase.New("xSYSALIX470010", "xSYSALIX470010")
    End Sub

End Class
End Namespace
