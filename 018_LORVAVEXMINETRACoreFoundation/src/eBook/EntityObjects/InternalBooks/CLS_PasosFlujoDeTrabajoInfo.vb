' Holds one workflow step's data as plain auto-properties and pairs each property with its column
' name in FieldNames, so code that fills or reads the entity from a data row can look up columns
' by constant instead of by literal.
Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Entidad que se utiliza para la ior de los pasos por los que pasa un documento en una contabilidad
    ''' </summary>
    Public Class CLS_PasosFlujoDeTrabajoInfo

        Public Property Id As Integer

        Public Property IdCiclo As String

        Public Property ClavePaso As String

        Public Property Nombre As String

        Public Property Descripcion As String

        Public Property OrdenDelPaso As Integer

        Public Property PermiteImportarDocto As Boolean

        Public Property DigitalizaParaFirmar As Boolean


        ''' <summary>
        ''' Id is read from the "Num_Doc" column, not "Id"; every other constant repeats its
        ''' property name.
        ''' </summary>
        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const IdCiclo As String = "IdCiclo"
            Public Const ClavePaso As String = "ClavePaso"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const OrdenDelPaso As String = "OrdenDelPaso"
            Public Const PermiteImportarDocto As String = "PermiteImportarDocto"
            Public Const DigitalizaParaFirmar As String = "DigitalizaParaFirmar"
        End Class

    End Class
End Namespace
