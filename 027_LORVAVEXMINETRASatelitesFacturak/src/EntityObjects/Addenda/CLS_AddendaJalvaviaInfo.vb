' Defines, in a nested FieldName class, nine string constants naming fields: an OperacionId and
' eight EntregarA fields. Each value equals its member name.
Namespace EntityObjects.Addenda
    Public Class CLS_AddendaJalvaviaInfo
#Region "Mapeo de los campos"
        Public Class FieldName
            ''' <summary>
            ''' This has the same text as Header.OperacionId in the other addenda field map, so both
            ''' constants select the same column name.
            ''' </summary>
            Public Const OperacionId As String = "OperacionId"
            Public Const EntregarAClave As String = "EntregarAClave"
            Public Const EntregarANombre As String = "EntregarANombre"
            Public Const EntregarACalle As String = "EntregarACalle"
            Public Const EntregarANoExterior As String = "EntregarANoExterior"
            Public Const EntregarAColonia As String = "EntregarAColonia"
            Public Const EntregarACiudad As String = "EntregarACiudad"
            Public Const EntregarAEstado As String = "EntregarAEstado"
            Public Const EntregarACP As String = "EntregarACP"
        End Class
#End Region
    End Class

End Namespace
