' Holds an Id and three strings, Directorio_Entrada, Procesados and Errores, with FieldNames
' mapping each to its column; Id maps to Num_Doc here too.
Namespace EntityObjects.DIOT
Public Class CLS_DirectorioImportar_Info

    Public Property Id() As Integer
    Public Property Directorio_Entrada As String
    Public Property Procesados As String
    Public Property Errores As String

    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Directorio_Entrada As String = "Directorio_Entrada"
        Public Const Procesados As String = "Procesados"
        Public Const Errores As String = "Errores"
    End Class
End Class
End Namespace
