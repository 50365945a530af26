''' <summary>Texts the handlers' messages name.</summary>
Public NotInheritable Class CLS_Messages

    Public Const TX_NUMERO_PARTE As String = "columna Número de Parte"

End Class
