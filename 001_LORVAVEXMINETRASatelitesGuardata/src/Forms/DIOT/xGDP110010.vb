Namespace Forms.DIOT
''' <summary>
''' The DIOT window of option GJT.
''' </summary>
Public Class xGDP110010
    Inherits OptionWindow

    Public Sub New()
        MyBase.New("xGDP110010", "DIOT")
    End Sub

End Class
End Namespace
