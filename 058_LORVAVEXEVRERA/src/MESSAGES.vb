''' <summary>
''' Texts of the library's message boxes.
''' </summary>
Public NotInheritable Class MESSAGES
    Public Const FORM_NO_RESULTS As String = "No se encontraron Elementos en la Lista."
    Public Const CAPTION_ALERT As String = "Aviso"
    Public Const SYSTEM_ERROR As String = "Ocurrió un error en "
End Class

''' <summary>
''' Captions of the library's windows and message boxes.
''' </summary>
Public NotInheritable Class CAPTIONS
    Public Const SYSTEM_NAME As String = "EVRERA"
End Class
