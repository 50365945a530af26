' Holds one record of Brarara link settings as properties over private fields, together with the
' eBrararaMode choices and the FieldName keys for each value. Getters return their field and
' setters overwrite it with no check, so LastFolio, for example, can be set lower than the value
' it held before.
Namespace EntityObjects.Interfaces

''' <summary>
''' Settings for the Brarara link, kept per IdEmpresa. Every field starts at 0, String.Empty or None,
''' so a new instance never returns Nothing unless a caller assigns it.
''' </summary>
Public Class CLS_InterfaseBrararaInfo

#Region "Fields"

    ''' <summary>
    ''' Id and LastFolio are Long while IdEmpresa is Integer, so an Id above 2,147,483,647 fits but
    ''' an IdEmpresa of that size does not.
    ''' </summary>
    Private m_Id As Long = 0
    Private m_IdEmpresa As Integer = 0
    Private m_DatabasePath As String = String.Empty
    Private m_DefaultSerie As String = String.Empty
    Private m_LastFolio As Long = 0
    Private m_BrararaMode As eBrararaMode = eBrararaMode.None

#End Region 'Fields

#Region "Properties"

    Public Property Id() As Long
        Get
            Id = Me.m_Id
        End Get
        Set(ByVal value As Long)
            Me.m_Id = value
        End Set
    End Property

    Public Property IdEmpresa() As Integer
        Get
            IdEmpresa = Me.m_IdEmpresa
        End Get
        Set(ByVal value As Integer)
            Me.m_IdEmpresa = value
        End Set
    End Property

    Public Property DatabasePath() As String
        Get
            DatabasePath = Me.m_DatabasePath
        End Get
        Set(ByVal value As String)
            Me.m_DatabasePath = value
        End Set
    End Property

    Public Property DefaultSerie() As String
        Get
            DefaultSerie = Me.m_DefaultSerie
        End Get
        Set(ByVal value As String)
            Me.m_DefaultSerie = value
        End Set
    End Property

    Public Property LastFolio() As Long
        Get
            LastFolio = Me.m_LastFolio
        End Get
        Set(ByVal value As Long)
            Me.m_LastFolio = value
        End Set
    End Property

    Public Property BrararaMode() As eBrararaMode
        Get
            BrararaMode = Me.m_BrararaMode
        End Get
        Set(ByVal value As eBrararaMode)
            Me.m_BrararaMode = value
        End Set
    End Property

#End Region 'Properties

#Region "Enumerations"

    ''' <summary>
    ''' None is 0, the default of any eBrararaMode variable, so an unset mode always reads as None.
    ''' </summary>
    Public Enum eBrararaMode
        None = 0
        Brarara1 = 1
        Brarara2 = 2
    End Enum

#End Region 'Enumerations

    Public Class FieldName
        ''' <summary>
        ''' Id is keyed as lowercase num_doc, unlike the NUM_DOC key used in
        ''' CLS_InterfaseBetaConfigInfo.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const IdEmpresa As String = "IdEmpresa"
        Public Const DatabasePath As String = "DatabasePath"
        Public Const DefaultSerie As String = "DefaulSerie"
        Public Const LastFolio As String = "LastFolio"
        Public Const BrararaMode As String = "BrararaMode"
    End Class
End Class
End Namespace
