Namespace CRM.EntityObjects
''' <summary>
''' A market segment record. Id maps to the database column num_doc, not to a column named Id. Text
''' properties start empty rather than Nothing.
''' </summary>
Public Class CLS_MarketSegmentInfo

    ''' <summary>
    ''' Identificador de registro.
    ''' </summary>
    ''' <value>Long Entero.</value>
    ''' <returns>Long Entero.</returns>
    ''' <remarks>Campo: num_doc.</remarks>
    Public Property Id As Long
    ''' <summary>
    ''' Código del registro.
    ''' </summary>
    ''' <value>Caracteres.</value>
    ''' <returns>Caracteres.</returns>
    Public Property Code As String = String.Empty
    ''' <summary>
    ''' Nombre del registro.
    ''' </summary>
    ''' <value>Caracteres.</value>
    ''' <returns>Caracteres.</returns>
    Public Property Name As String = String.Empty
    ''' <summary>
    ''' Descripción  del registro.
    ''' </summary>
    ''' <value>Caracteres.</value>
    ''' <returns>Caracteres.</returns>
    Public Property Description As String = String.Empty

    ''' <summary>
    ''' Column names for queries on segments. Only Id differs from its property name, so change
    ''' these together with the table.
    ''' </summary>
    Public Class FieldName
        ''' <summary>
        ''' Constante. Nombre del campo en la base de datos. Código del campo: num_doc.
        ''' </summary>
        Public Const Id As String = "num_doc"
        ''' <summary>
        ''' Constante. Nombre del campo en la base de datos.
        ''' </summary>
        Public Const Code As String = "Code"
        ''' <summary>
        ''' Constante. Nombre del campo en la base de datos.
        ''' </summary>
        Public Const Name As String = "Name"
        ''' <summary>
        ''' Constante. Nombre del campo en la base de datos.
        ''' </summary>
        Public Const Description As String = "Description"
    End Class

End Class
End Namespace
