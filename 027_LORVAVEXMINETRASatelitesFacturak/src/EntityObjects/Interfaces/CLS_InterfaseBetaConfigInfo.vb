' Holds settings such as the import and processed paths, a results e-mail address, an ordering
' choice and a list of Company entries, as properties over private fields. The constructor sets
' its defaults through the same properties that callers use. Every getter returns its field and
' every setter overwrites it, with no check on paths, e-mail text or list contents. Two sets of
' string names travel with the class: FieldName with mixed-case keys and ColumnName with lowercase
' ones.
Namespace EntityObjects.Interfaces

Public Class CLS_InterfaseBetaConfigInfo

#Region "Fields"

    Private m_Id As Integer
    Private m_AutoStart As Boolean
    Private m_CloseWhenFinis As Boolean
    Private m_SendResultsEmail As Boolean
    Private m_EmailForResults As String
    Private m_SendResultsToSuppliers As Boolean
    Private m_ImportPath As String
    Private m_ProcessedPath As String
    Private m_OrdenarProcesadosPor As eOrdenarProcesadosPor
    Private m_DefaultPath As String
    ''' <summary>
    ''' Created empty by the constructor, but the Companies setter accepts any list, including
    ''' Nothing, so readers cannot rely on it being non-Nothing after a caller has assigned to it.
    ''' </summary>
    Private m_Companies As List(Of Company)
    Private m_AttachResultFile As Boolean

#End Region 'Fields

    ''' <summary>
    ''' OrdenarProcesadosPor is not set here, so a new instance holds RFC, the member with value 0.
    ''' CloseWhenFinish and SendResultsToSuppliers start True and the other Booleans start False.
    ''' Every path and the e-mail address start as String.Empty, Id starts at 0, and the Companies
    ''' list is created empty.
    ''' </summary>
    Public Sub New()
        Id = 0
        AutoStart = False
        CloseWhenFinish = True
        ImportPath = String.Empty
        ProcessedPath = String.Empty
        DefaultPath = String.Empty
        EmailForResults = String.Empty
        SendResultEmail = False
        SendResultsToSuppliers = True
        AttachResultFile = False
        Me.m_Companies = New List(Of Company)
    End Sub

#Region "Properties"

    Public Property Id() As Integer
        Get
            Id = Me.m_Id
        End Get
        Set(ByVal value As Integer)
            Me.m_Id = value
        End Set
    End Property

    Public Property AutoStart() As Boolean
        Get
            AutoStart = Me.m_AutoStart
        End Get
        Set(ByVal value As Boolean)
            Me.m_AutoStart = value
        End Set
    End Property

    Public Property CloseWhenFinish() As Boolean
        Get
            CloseWhenFinish = Me.m_CloseWhenFinis
        End Get
        Set(ByVal value As Boolean)
            Me.m_CloseWhenFinis = value
        End Set
    End Property

    Public Property SendResultEmail() As Boolean
        Get
            SendResultEmail = Me.m_SendResultsEmail
        End Get
        Set(ByVal value As Boolean)
            Me.m_SendResultsEmail = value
        End Set
    End Property

    Public Property EmailForResults() As String
        Get
            EmailForResults = Me.m_EmailForResults
        End Get
        Set(ByVal value As String)
            Me.m_EmailForResults = value
        End Set
    End Property

    Public Property SendResultsToSuppliers() As Boolean
        Get
            SendResultsToSuppliers = Me.m_SendResultsToSuppliers
        End Get
        Set(ByVal value As Boolean)
            Me.m_SendResultsToSuppliers = value
        End Set
    End Property

    Public Property ImportPath() As String
        Get
            ImportPath = Me.m_ImportPath
        End Get
        Set(ByVal value As String)
            Me.m_ImportPath = value
        End Set
    End Property

    Public Property ProcessedPath() As String
        Get
            ProcessedPath = Me.m_ProcessedPath
        End Get
        Set(ByVal value As String)
            Me.m_ProcessedPath = value
        End Set
    End Property

    Public Property OrdenarProcesadosPor() As eOrdenarProcesadosPor
        Get
            OrdenarProcesadosPor = Me.m_OrdenarProcesadosPor
        End Get
        Set(ByVal value As eOrdenarProcesadosPor)
            Me.m_OrdenarProcesadosPor = value
        End Set
    End Property

    Public Property DefaultPath() As String
        Get
            DefaultPath = Me.m_DefaultPath
        End Get
        Set(ByVal value As String)
            Me.m_DefaultPath = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored list reference, so entries added or removed through it change this
    ''' instance directly.
    ''' </summary>
    Public Property Companies As List(Of Company)
        Get
            Return m_Companies
        End Get
        Set(value As List(Of Company))
            m_Companies = value
        End Set
    End Property

    Public Property AttachResultFile As Boolean
        Get
            Return Me.m_AttachResultFile
        End Get
        Set(value As Boolean)
            Me.m_AttachResultFile = value
        End Set
    End Property

#End Region 'Properties

#Region "Structures"

    ''' <summary>
    ''' Company is a Structure, so reading an item from Companies gives a copy: to change one entry,
    ''' copy it out, set its fields and assign it back at the same list index. Members declared with
    ''' Dim in a Structure are Public.
    ''' </summary>
    Public Structure Company

        Dim Id As Integer

        Dim RFC As String

        Dim Nombre As String

        Dim Directorio As String

    End Structure

#End Region 'Structures

#Region "Enumerations"

    ''' <summary>
    ''' Each member has an explicit number, so reordering the members does not change the value any
    ''' of them stands for.
    ''' </summary>
    Public Enum eOrdenarProcesadosPor
        RFC = 0
        Nombre = 1
        AñoMes = 2
        Año = 3
    End Enum

#End Region 'Enumerations

    ''' <summary>
    ''' Id is keyed as NUM_DOC rather than Id. AllowExtraData has a key but no property in this
    ''' class, and DefaultPath and Companies have no key.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const AutoStart As String = "AutoStart"
        Public Const CloseWhenFinish As String = "CloseWhenFinish"
        Public Const SendResultEmail As String = "SendResultEmail"
        Public Const EmailForResults As String = "EmailForResults"
        Public Const SendResultsToSuppliers As String = "SendResultsToSuppliers"
        Public Const ImportPath As String = "ImportPath"
        Public Const ProcessedPath As String = "ProcessedPath"
        Public Const OrdenarProcesadosPor As String = "OrdenarProcesadosPor"
        Public Const AllowExtraData As String = "AllowExtraData"
        Public Const AttachResultFile As String = "AttachResultFile"
    End Class

    ''' <summary>
    ''' Lowercase names for the same settings, with primkey listed and no entry for Id, DefaultPath
    ''' or Companies.
    ''' </summary>
    Public NotInheritable Class ColumnName
        Public Const attachresultfile As String = "attachresultfile"
        Public Const autostart As String = "autostart"
        Public Const closewhenfinish As String = "closewhenfinish"
        Public Const emailforresults As String = "emailforresults"
        Public Const importpath As String = "importpath"
        Public Const ordenarprocesadospor As String = "ordenarprocesadospor"
        Public Const primkey As String = "primkey"
        Public Const processedpath As String = "processedpath"
        Public Const sendresultemail As String = "sendresultemail"
        Public Const sendresultstosuppliers As String = "sendresultstosuppliers"
    End Class
End Class
End Namespace
