Namespace Forms.DIOT
''' <summary>
''' The multi-company DIOT of option GJV.
''' </summary>
Public Class xSYSALIX470010
    Inherits OptionWindow

    Public Sub New()
        MyBase.New("xSYSALIX470010", "DIOT Multiempresa")
    End Sub

End Class
End Namespace
