' Describes one alert configuration entry as plain properties, with a nested class giving the
' database column name that matches each property.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_AlertasConfigInfo
    Public Class DataBaseFieldNames
        ''' <summary>
        ''' Id maps to the Num_Doc column, not to a column named Id.
        ''' </summary>
        Public Const Id = "Num_Doc"
        Public Const Titulo = "Titulo"
        Public Const Valor = "Valor"
        Public Const Instrucciones = "Instrucciones"
        Public Const Activo = "Activo"
        Public Const IdProceso = "IdProceso"
    End Class

#Region " Properties "
    Public Property Id As Integer
    Public Property IdProceso As Integer
    Public Property Activo As Integer
    Public Property Instrucciones As String
    Public Property Valor As String
    Public Property Titulo As String
#End Region
End Class
End Namespace
