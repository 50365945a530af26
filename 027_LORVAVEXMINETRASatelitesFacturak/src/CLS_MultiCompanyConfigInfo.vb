''' <summary>
''' The companies (projects) that a multi-company run goes through, each with its RFC, its project
''' and the group it belongs to. Read from MultiCompanyConfig.xml beside the program (this class
''' serialized as XML); there is none while that file does not exist.
''' </summary>
Public Class CLS_MultiCompanyConfigInfo
    Public Const FileName As String = "MultiCompanyConfig.xml"

    Public Property ProjectsConfigList As List(Of ProjectConfigInfo)

    Public Class ProjectConfigInfo
        Public Property RFC As String
        Public Property ProjectId As Integer
        Public Property Group As String
    End Class

    Public Shared Function LoadConfig() As CLS_MultiCompanyConfigInfo
        Dim Path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName)
        If Not IO.File.Exists(Path) Then Return Nothing
        Using Reader As New IO.StreamReader(Path)
            Return CType(New Xml.Serialization.XmlSerializer(GetType(CLS_MultiCompanyConfigInfo)).Deserialize(Reader), CLS_MultiCompanyConfigInfo)
        End Using
    End Function

    ''' <summary>Every company of the configuration.</summary>
    Public Function GetProyectsConfigList() As List(Of ProjectConfigInfo)
        Return ProjectsConfigList
    End Function

    ''' <summary>The companies of that group.</summary>
    Public Function GetProyectsConfigList(ByVal Group As String) As List(Of ProjectConfigInfo)
        Return ProjectsConfigList.Where(Function(p) String.Equals(p.Group, Group, StringComparison.OrdinalIgnoreCase)).ToList()
    End Function
End Class
