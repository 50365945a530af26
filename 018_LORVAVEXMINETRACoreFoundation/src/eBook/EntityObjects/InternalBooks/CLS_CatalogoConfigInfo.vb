' Carries one catalogue configuration record: its id, name, code and description, the tree
' configuration and catalogue it belongs to, an account digit count and an account flag, with
' DataBaseFieldName giving the column that corresponds to each property.
Imports LORVAVEX.MINETRA.CoreFoundation.Object.Entities

Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Nombre del Objeto: CLS_CatalogoConfigInfo
    ''' </summary>
    Public Class CLS_CatalogoConfigInfo

        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const Name As String = "Name"
            Public Const Code As String = "Code"
            Public Const Description As String = "Description"
            Public Const IdTreeConfig As String = "IdTreeConfig"
            Public Const IdCatalog As String = "IdCatalog"
            Public Const DigitosCta As String = "DigitosCta"
            Public Const IsCuentaContable As String = "IsCuentaContable"
        End Class

#Region "Propiedades"

        ''' <summary>
        ''' Declared without an access modifier, these properties are Public; the strings start as
        ''' Nothing.
        ''' </summary>
        Property Id As Integer
        Property Name As String
        Property Code As String
        Property Description As String
        Property IdTreeConfig As Integer
        Property IdCatalog As Integer
        Property DigitosCta As Integer
        Property IsCuentaContable As Double


#End Region

    End Class

End Namespace
