Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_OLAPCubeFieldsCfgInfo

    ''' <summary>
    ''' Width starts at 112, and OLAPCubeId, formatType and area start at 0. The strings start
    ''' empty, so they can be compared or concatenated without checking for Nothing.
    ''' </summary>
    Public Sub New()
        FieldName = String.Empty
        Caption = String.Empty
        Width = 112
        formatString = String.Empty
    End Sub

#Region " Nombre de los campos para el programador"
    ''' <summary>
    ''' This class is named FieldNames, not FieldName, because the class already has a FieldName
    ''' property and VB rejects two members with the same name.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "num_doc"
        Public Const OLAPCubeId As String = "OLAPCubeId"
        Public Const FieldName As String = "fieldname"
        Public Const Caption As String = "caption"
        Public Const Width As String = "width"
        Public Const formatString As String = "formatString"
        Public Const formatType As String = "formatType"
        Public Const area As String = "area"
    End Class
#End Region

    ''' <summary>
    ''' Obtiene o establece el identificador
    ''' </summary>
    Public Property Id() As Integer

    Public Property OLAPCubeId() As Integer

    ''' <summary>
    ''' Obtiene o establece el FieldName
    ''' </summary>
    Public Property FieldName() As String

    ''' <summary>
    ''' Obtiene o establece el Caption
    ''' </summary>
    Public Property Caption() As String

    ''' <summary>
    ''' Obtiene o establece el Width
    ''' </summary>
    Public Property Width() As Integer
    ''' <summary>
    ''' Obtiene o establece el formatString
    ''' </summary>
    Public Property formatString() As String

    ''' <summary> Obtiene o establece el tipo de formato </summary>
    Public Property formatType() As Integer

    ''' <summary> Obtiene o establece el area </summary>
    Public Property area() As Integer

End Class
End Namespace
