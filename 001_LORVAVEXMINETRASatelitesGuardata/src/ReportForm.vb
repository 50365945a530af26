''' <summary>
''' Sealed class whose only code is a constructor that calls InitializeComponent.
''' </summary>
Public NotInheritable Class ReportForm

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

End Class
