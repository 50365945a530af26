Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_MenuVisualBotonInfo
    ''' <summary>
    ''' These members have no explicit values, so Boton is 0, Foco 1 and Link 2. Inserting or
    ''' reordering members changes the meaning of numbers already saved under TipoBoton.
    ''' </summary>
    Public Enum eTipoBoton
        Boton
        Foco
        Link
    End Enum
    ''' <summary>
    ''' The same rule applies here: Morado is 0 through Naranja 7, so add new colours only at the
    ''' end.
    ''' </summary>
    Public Enum eColorFoco
        Morado
        Rosa
        Amarillo
        Azul
        Gris
        Verde
        Rojo
        Naranja
    End Enum
#Region " Field Names properties "
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const IdMenuVisual As String = "IdMenuVisual"
        Public Const Clave As String = "Clave"
        Public Const Nombre As String = "Nombre"
        ''' <summary>
        ''' This constant holds Descricion, which differs from the property name Descripcion.
        ''' Mapping uses this string, not the property name.
        ''' </summary>
        Public Const Descripcion As String = "Descricion"
        Public Const TipoBoton As String = "TipoBoton"
        Public Const ColorFoco As String = "ColorFoco"
        ''' <summary>
        ''' The coordinates are plain integers with no range check, so negative values are accepted.
        ''' </summary>
        Public Const CoordenadaX As String = "CoordenadaX"
        Public Const CoordenadaY As String = "CoordenadaY"
        Public Const IdOpcion As String = "IdOpcion"
    End Class
#End Region


    ''' <summary> 
    ''' Obtiene o establece un valor con el numero del boton de un menu visual 
    ''' </summary> 
    Public Property Id() As Integer
    ''' <summary> 
    ''' Obtiene o establece un valor con el numero del menu visual al que esta asociado el boton 
    ''' </summary> 
    Public Property IdMenuVisual() As Integer
    ''' <summary> 
    ''' Obtiene o establece un valor con la clave del boton de un menu visual 
    ''' </summary> 
    Public Property Clave() As String
    ''' <summary> 
    ''' Obtiene o establece un valor con el nombre del boton de un menu visual 
    ''' </summary> 
    Public Property Nombre() As String
    ''' <summary> 
    ''' Obtiene o establece un valor con la descripcion de la clave del boton del un menu visual 
    ''' </summary> 
    Public Property Descripcion() As String
    ''' <summary> 
    ''' Obtiene o establece un valor con el tipo de boton en el menu visual 
    ''' </summary> 
    Public Property TipoBoton() As eTipoBoton
    ''' <summary> 
    ''' Obtiene o establece un valor con el color de que tendra el boton del menu visual 
    ''' </summary> 
    Public Property ColorFoco() As eColorFoco
    ''' <summary> 
    ''' Obtiene o establece un valor con la coordenada X del boton asociado en el menu visual 
    ''' </summary> 
    Public Property CoordenadaX() As Integer
    ''' <summary> 
    ''' Obtiene o establece un valor con la coordenada Y del boton asociado en el menu visual 
    ''' </summary> 
    Public Property CoordenadaY() As Integer
    ''' <summary> 
    ''' Obtiene o establece un valor con los datos de la operacion de los archivos de configuracion 
    ''' </summary> 
    Public Property IdOpcion() As Integer
End Class
End Namespace
