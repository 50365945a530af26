''' <summary>
''' Error messages of the data classes; each names the failure and takes its detail ({0}). The first commit lacks their declarations.
''' </summary>
Public NotInheritable Class Mensajes
    Public Const Book_NotExist As String = "Book_NotExist: {0}"
    Public Const Error_Actualizar_El_Objeto As String = "Error_Actualizar_El_Objeto: {0}"
    Public Const Error_Al_Obtener_Los_Valores_De_Campos As String = "Error_Al_Obtener_Los_Valores_De_Campos: {0}"
    Public Const Error_De_Obtener_El_ID_Del_Objeto As String = "Error_De_Obtener_El_ID_Del_Objeto: {0}"
    Public Const Error_El_Objeto_En_El_Servidor As String = "Error_El_Objeto_En_El_Servidor: {0}"
    Public Const Error_Eliminar_El_Objecto As String = "Error_Eliminar_El_Objecto: {0}"
    Public Const Error_Eliminar_Objeto As String = "Error_Eliminar_Objeto: {0}"
    Public Const Error_Los_Parametros_Son_Incorrectos As String = "Error_Los_Parametros_Son_Incorrectos"
    Public Const Error_Obtener_El_Objeto As String = "Error_Obtener_El_Objeto: {0}"
    Public Const Error_Obtener_Elementos_De_Tabla As String = "Error_Obtener_Elementos_De_Tabla: {0}"
    Public Const Objeto_Valido_Esta_Vacio As String = "Objeto_Valido_Esta_Vacio"
End Class
