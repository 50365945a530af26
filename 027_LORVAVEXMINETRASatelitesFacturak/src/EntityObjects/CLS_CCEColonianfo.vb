Namespace EntityObjects
    ''' <summary>
    ''' Neighbourhood catalog entry. CodigoPostal is text, so leading zeros are kept.
    ''' </summary>
    Public Class CLS_CCEColonianfo
#Region " Property Definitions  "
        Public Property Colonia As String

        Public Property CodigoPostal As String

        Public Property NombreAsentamiento As String
#End Region
#Region " Metadata  "
        Public Class FieldName ' Esta clase se usa en la clase "DataQueryHelper" y esta es extensiva.
            ''' <summary>
            ''' Property names equal column names, so renaming a property does not rename the
            ''' column.
            ''' </summary>
            Public Const Colonia = "Colonia"
            Public Const CodigoPostal = "CodigoPostal"
            Public Const NombreAsentamiento = "NombreAsentamiento"
        End Class

#End Region

    End Class
End Namespace
