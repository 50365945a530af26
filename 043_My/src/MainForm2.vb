''' <summary>
''' Sealed class; its constructor runs InitializeComponent when each instance is created.
''' </summary>
Public NotInheritable Class MainForm2

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
