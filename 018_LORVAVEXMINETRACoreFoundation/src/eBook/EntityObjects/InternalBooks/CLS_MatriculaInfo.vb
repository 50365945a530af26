Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A series of enrollment numbers. No defaults are set: Serie and Descripcion are Nothing and
''' NextFol and Id are 0 until loaded.
''' </summary>
Public Class CLS_MatriculaInfo

#Region " FieldName properties for database purposes"
    ''' <summary>
    ''' contiene las const con los nombres de los campos en la BD.
    ''' </summary>
    Public Class DatabaseFieldNames
        ''' <summary>
        ''' Id is read from Num_Doc, not from a column named Id.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Serie As String = "Serie"
        Public Const Descripcion As String = "Descripcion"
        Public Const NextFol As String = "NextFol"
    End Class
#End Region

    ''' <summary>
    ''' Obtiene o establece un valor con el número consecutivo de la matricula
    ''' </summary>
    Public Property NextFol As Integer
    ''' <summary>
    ''' Obtiene o establece un valor con la descripción de la matricula
    ''' </summary>
    Public Property Descripcion() As String
    ''' <summary>
    ''' Obtiene o establece un valor con la serie de la matricula
    ''' </summary>
    Public Property Serie() As String
    ''' <summary>
    ''' Obtiene o establece un valor con el número de documento interno de la matricula
    ''' </summary>
    Public Property Id() As Integer
End Class
End Namespace
