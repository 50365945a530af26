''' <summary>
''' Names and addresses of the catalogue repository; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_DBValues
    Public Const HOST_MINETRA_REPOSITORY As String = "HOST_MINETRA_REPOSITORY"
    Public Const Nombre_Name As String = "Nombre_Name"
    Public Const Pais_BookName As String = "Pais_BookName"
    Public Const Pefactura_Pais_Ayuda As String = "Pefactura_Pais_Ayuda"
    Public Const Situacion_Valor As String = "Situacion_Valor"
End Class
