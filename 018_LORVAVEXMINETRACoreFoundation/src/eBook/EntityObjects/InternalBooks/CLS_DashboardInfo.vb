Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_DashboardInfo

    Public Property Id As Integer
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property XMLContent As String = String.Empty
    Public Property XMLName As String = String.Empty
    ''' <summary>
    ''' Defaults to True rather than Boolean's False, so new instances carry True unless cleared.
    ''' </summary>
    Public Property UpdateByChk As Boolean = True
    Public Property DashboardType As eDashboardType

    Public Class FieldName
        ''' <summary>
        ''' Column names here are lower case, and Id maps to num_doc.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Name As String = "name"
        Public Const Description As String = "description"

        Public Const XMLContent As String = "XMLContent"
        Public Const XMLName As String = "XMLName"

        Public Const UpdateByChk As String = "UpdateByChk"
        Public Const DashboardType As String = "DashboardType"
    End Class

    ''' <summary>
    ''' DashboardsDeUsuario is 0, so a new instance's DashboardType defaults to it.
    ''' </summary>
    Public Enum eDashboardType
        DashboardsDeUsuario = 0
        DashboardsDeLosModulos = 1
        DashboardsInternos = 2
        ''' <summary>Guardata's name of the data dashboards a module creates: a module's.</summary>
        Datos = DashboardsDeLosModulos
        ''' <summary>A dashboard whose layout is an XML document.</summary>
        XML = 3
        ''' <summary>AuditaNET's name of a dashboard whose layout it ships as XML.</summary>
        External = XML
        Generico
    End Enum

End Class
End Namespace
