Namespace eBOOK.EntityObjects.InternalBooks
''' <summary>
''' Propiedades de la clase CLS_Sender
''' </summary>
''' <remarks>Fecha de creacion 08/08/2024.</remarks>
Public Class CLS_Sender_Info
#Region "Campos"
    ''' <summary>
    ''' Id maps to column NUM_DOC. Code is a separate String and is not this Id.
    ''' </summary>
    Public Property Id As Integer
    ''' <summary>
    ''' Consecutivo de configuracion asi como se ponga, se puede mostrar
    ''' </summary>
    Public Property Code As String

    ''' <summary>
    ''' Cuenta del correo electronico
    ''' </summary>
    Public Property Email As String
    ''' <summary>
    ''' Ya sea nombre de la empresa, departamento, etc, para la enstraccion del prefijo del correo electonico que se enviará
    ''' </summary>
    Public Property Description As String
#End Region

#Region "Relaciones"

#End Region

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Code As String = "Code"
        Public Const Email As String = "Email"
        Public Const Description As String = "Description"

    End Class
End Class
End Namespace
