''' <summary>
''' Holds one form-configuration row as read and written by CLS_Configurar_Formulario_DAL;
''' DataBaseFieldNames gives the column each property maps to.
''' </summary>
Public Class CLS_Configurar_Formulario_Info
    Public Enum TiposBusqueda As Integer
        SearchMothXYear = 0
        SearchUserXDate = 1
    End Enum

    Public Class DataBaseFieldNames
        ''' <summary>
        ''' Id maps to the Num_Doc column, which the DAL orders by and passes as the key to
        ''' UpdateinBook.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Componente As String = "Componente"
        Public Const Descripcion As String = "Descripcion"
        Public Const Estatus As String = "Estatus"
        Public Const Formulario As String = "Formulario"
        Public Const Tipo As String = "Tipo"
    End Class

    Public Property Id As Integer

    Public Property Componente As [String]

    Public Property Descripcion As String

    Public Property Estatus As Boolean


    Public Property Formulario As String

    Public Property Tipo As String
End Class
