Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A visual menu with its buttons. Imagen and Botones have no FieldName constant, so they are not
''' among the listed columns. Botones starts as Nothing, so create the list before adding buttons.
''' </summary>
Public Class CLS_MenuVisualInfo


#Region "FieldName properties"
    ''' <summary> 
    ''' Nombre de los campos para el programador 
    ''' </summary> 
    Public Class FieldName
        ''' <summary>
        ''' Id maps to NUM_DOC, as it does in CLS_MenuVisualBotonInfo.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const NombreImagen As String = "NombreImagen"
    End Class
#End Region


    ''' <summary> 
    ''' Obtiene o establece un valor con el numero del menu visual 
    ''' </summary> 
    Public Property Id() As Integer
    ''' <summary> 
    ''' Obtiene o establece un valor con el codigo del menu visual 
    ''' </summary> 
    Public Property Clave() As String
    ''' <summary> 
    ''' Obtiene o establece un valor con el nombre del menu visual 
    ''' </summary> 
    Public Property Nombre() As String
    ''' <summary> 
    ''' Obtiene o establece un valor con la descripcion del menu visual 
    ''' </summary> 
    Public Property Descripcion() As String
    ''' <summary> 
    ''' Obtiene o establece un valor con el nombre de la imagen del menu visual 
    ''' </summary> 
    Public Property NombreImagen() As String
    ''' <summary> 
    ''' Objeto Imagen del menu visual 
    ''' </summary> 
    Public Property Imagen() As Byte()

    ''' <summary> 
    ''' Obtiene o establece un valor con la lista DE Botones DEl ObjetoMenuVisual 
    ''' </summary> 
    Public Property Botones As List(Of CLS_MenuVisualBotonInfo)
End Class
End Namespace
