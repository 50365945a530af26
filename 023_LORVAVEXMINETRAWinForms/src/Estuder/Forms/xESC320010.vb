Namespace Estuder.Forms
''' <summary>
''' Configuration wizard of the client, made by the main window when the client configuration has
''' no client name (Estuder's and the eBook's). Only its creation is known.
''' </summary>
Public Class xESC320010
    Inherits Form

    Public Sub New()
        Name = "xESC320010"
        Text = "Configuración del cliente"
    End Sub

End Class
End Namespace
