' Plain data record with Id, Nombre, Descripcion and Sentencia. Its strings default to empty, and
' FieldName holds the stored names.
Namespace CRM.EntityObjects
Public Class CLS_ClientSubsetInfo
    Public Property Id As Integer
    Public Property Nombre As String = String.Empty
    Public Property Descripcion As String = String.Empty
    Public Property Sentencia As String = String.Empty

    ''' <summary>
    ''' The record displays as Nombre alone, so it shows as an empty string until Nombre is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nombre
    End Function

    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const Sentencia As String = "Sentencia"
    End Class
End Class
End Namespace
