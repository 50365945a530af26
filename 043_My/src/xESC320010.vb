''' <summary>
''' Configuration wizard of the client, made by the main window when the client configuration has
''' no client name. Only its creation is known.
''' </summary>
Public Class xESC320010
    Inherits Form

    Public Sub New()
        Name = "xESC320010"
        Text = "Configuración del cliente"
    End Sub

End Class
