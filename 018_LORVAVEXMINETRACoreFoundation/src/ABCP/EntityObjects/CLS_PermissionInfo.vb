Namespace ABCP.EntityObjects
''' <summary>
''' Clase para guardar los niveles
''' </summary>
Public Class CLS_PermissionInfo
    

    Public Property Id As Integer
    ''' <summary>
    ''' Maps to the PERMISO column.
    ''' </summary>
    Public Property Index As Int32
    ''' <summary>
    ''' Starts empty, so it is Nothing only if assigned so.
    ''' </summary>
    Public Property Description As String = String.Empty
    Public Property SystemId As Integer


    ''' <summary>
    '''Nombres de campo de la tabla de niveles en la base de datos 
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "ID"
        Public Const Index As String = "PERMISO"
        Public Const Description As String = "DESPERMIT"
        Public Const SystemId As String = "CVESIST"
    End Class

End Class
End Namespace
