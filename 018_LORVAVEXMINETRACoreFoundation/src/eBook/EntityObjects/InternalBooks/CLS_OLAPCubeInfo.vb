Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_OLAPCubeInfo

#Region "Field Names Properties"
    Public Class FieldName
        ''' <summary>
        ''' Id is stored in num_doc. The other columns carry the property names, and the next three
        ''' are in lowercase.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Name As String = "name"
        Public Const Description As String = "description"
        Public Const ReportSourceId As String = "reportsourceid"
        Public Const AllowPrintPreview As String = "AllowPrintPreview"
        Public Const AllowExportExcel As String = "AllowExportExcel"
    End Class
#End Region
    ''' <summary>
    ''' LayoutFileName starts empty but has no constant in FieldName, so it is not among the listed
    ''' columns. ReportSourceId starts at 0 and both Allow flags start at False until set.
    ''' </summary>
    Public Sub New()
        Name = String.Empty
        Description = String.Empty
        LayoutFileName = String.Empty
    End Sub

    ''' <summary>
    ''' Obtiene o establece el identificador
    ''' </summary>
    Public Property Id() As Integer

    ''' <summary>
    ''' Obtiene o establece el nombre del cubo.
    ''' </summary>
    Public Property Name() As String

    ''' <summary>
    ''' Obtiene o establece la descripción del cubo
    ''' </summary>
    Public Property Description() As String

    ''' <summary>
    ''' Obtiene o establece el id de la fuente de datos
    ''' </summary>
    Public Property ReportSourceId As Integer

    ''' <summary>
    ''' Obtiene o establece el nombre del archivo Xml de lay out
    ''' </summary>
    Public Property LayoutFileName() As String
    ''' <summary>
    ''' Obtiene o establece si el reporte permite Print Preview
    ''' </summary>
    Public Property AllowPrintPreview() As Boolean
    ''' <summary>
    ''' Obtiene o establece si el reporte permite exportar a archivos de Excel.
    ''' </summary>
    Public Property AllowExportExcel() As Boolean

End Class
End Namespace
