''' <summary>
''' Names and addresses of the catalogue repository: the countries' book (Country.BookName); the others, which nothing names or
''' which the same code creates, hold their own names.
''' </summary>
Public NotInheritable Class CLS_DBValues
    Public Const HOST_MINETRA_REPOSITORY As String = "HOST_MINETRA_REPOSITORY"
    Public Const Nombre_Name As String = "Nombre_Name"
    Public Const Pais_BookName As String = "eCountry"
    Public Const Pefactura_Pais_Ayuda As String = "Pefactura_Pais_Ayuda"
    Public Const Situacion_Valor As String = "Situacion_Valor"
End Class
