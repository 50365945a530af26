''' <summary>
''' Carries one collection-status entry between the data layer and its callers: an integer Id and
''' two strings, Name and Description, held in private fields behind plain properties. The nested
''' DataBaseFieldNames class only declares string constants, while CLS_EstatusCobranzaDAL reads and
''' writes columns by literal names.
''' </summary>
Public Class CLS_EstatusCobranzaInfo

    Private m_Id As Integer
    Private m_Name As String
    Private m_Description As String

    Public Class DataBaseFieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Name As String = "Name"
        Public Const Description As String = "Description"
    End Class

#Region "Properties"

    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

#End Region

End Class
