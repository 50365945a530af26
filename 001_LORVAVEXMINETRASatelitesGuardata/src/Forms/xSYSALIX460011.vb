Namespace Forms
''' <summary>
''' The window of option GKA, beside the database connection xSYSALIX460010.
''' </summary>
Public Class xSYSALIX460011
    Inherits OptionWindow

    Public Sub New()
        MyBase.New("xSYSALIX460011", "xSYSALIX460011")
    End Sub

End Class
End Namespace
