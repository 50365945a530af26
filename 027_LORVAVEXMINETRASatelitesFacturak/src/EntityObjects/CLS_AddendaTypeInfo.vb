Namespace EntityObjects
    Public Class CLS_AddendaTypeInfo
#Region " Property Definitions  "
        Public Property Id As Integer

        ''' <summary>
        ''' Code and Description start as empty strings, so readers never see Nothing unless a
        ''' caller assigns it.
        ''' </summary>
        Public Property Code As String = String.Empty

        Public Property Description As String = String.Empty
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            ''' <summary>
            ''' These names are lowercase, unlike the other catalogs. Keep the spelling as written.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const Code As String = "code"
            Public Const Description As String = "description"
        End Class
#End Region

    End Class
End Namespace
