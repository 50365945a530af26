''' <summary>
''' Holds one customer's addenda settings, keyed by RFC and trade name, as a record that callers
''' fill and read. The constructor sets every text field to an empty string and IsAddendaGeneral to
''' False. The numeric fields start at zero. Almost every property reads and writes its backing
''' field directly; AddendaComplemento converts between text and Integer. FieldName supplies the
''' column names a data layer can use for these values. eAddenda gives fixed integer codes for the
''' known addenda kinds. The raw Addenda text and the parsed AddendaXml document have no column
''' constant here.
''' </summary>
Public Class CLS_AddendaInfo

#Region "CLS_AddendaInfo class variable declaration"
    Private m_Id As Integer
    Private m_Rfc As String
    Private m_NombreComercial As String
    Private m_Addenda As String
    Private m_AddendaXml As Xml.XmlDocument
    Private m_AddendaXmlFile As String
    Private m_AddendaType As Integer
    Private m_AddendaBookId As Integer
    Private m_AdddendaViewId As Integer
    Private m_AddendaComplemento As Integer
    Private m_IsAddendaGeneral As Boolean
    Private m_AddendaSchemaNamespace As String
    Private m_AddendaSchemaLocation As String
    Private m_TipoComprobante As String

#End Region

#Region "CLS_AddendaInfo class enumerations"

    ''' <summary>
    ''' Each member has an explicit integer, starting at None = 0. The numbers therefore stay the
    ''' same if members are reordered or inserted, and a new kind needs an unused value.
    ''' </summary>
    Public Enum eAddenda As Integer
        None = 0
        DalvolioReverse = 1
        DalvolioConsolidado = 2
        DalvolioPieDeCamion = 3
        Jalvavia = 4
        Oxxo = 5
        Comex = 6
        Volkswagen = 7
        Superneto = 8
        Qualitas = 9
        ArcelorMittal = 10
        Wellario = 11
        Liverpool = 12
        AHMSA = 13
    End Enum

#End Region

#Region "CLS_AddendaInfo class field names"
    ''' <summary>
    ''' Id maps to the num_doc column rather than to its own name. AddendaSchemaNamespace and
    ''' AddendaSchemaLocation map to AddendaNamespace and AddendaLocation, so looking up a column by
    ''' property name would miss them.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Rfc As String = "RFC"
        Public Const NombreComercial As String = "NombreComercial"
        Public Const TipoComprobante As String = "TipoComprobante"
        Public Const AddendaXmlFile As String = "AddendaXmlFile"
        Public Const AddendaType As String = "AddendaType"
        Public Const AddendaBookId As String = "AddendaBookId"
        Public Const AddendaViewId As String = "AddendaViewId"
        Public Const AddendaNamespace As String = "AddendaNamespace"
        Public Const AddendaLocation As String = "AddendaLocation"
        Public Const AddendaComplemento As String = "AddendaComplemento"
        Public Const IsAddendaGeneral As String = "IsAddendaGeneral"
    End Class
#End Region

#Region "CLS_AddendaInfo class constructor"
    ''' <summary>
    ''' AddendaXml is left as Nothing, so callers must check it before use. AddendaType,
    ''' AddendaBookId and AdddendaViewId keep Integer's default of 0.
    ''' </summary>
    Public Sub New()
        ' The value is set through the String property, so the CFDi member is converted to text.
        ' Every new instance therefore starts with a TipoComprobante value even though no RFC is
        ' set yet.
        TipoComprobante = MOD_Constantes.eTipoComprobante.CFDi
        m_Id = 0
        m_Rfc = String.Empty
        m_NombreComercial = String.Empty
        m_Addenda = String.Empty
        m_AddendaXmlFile = String.Empty
        m_AddendaSchemaLocation = String.Empty
        m_AddendaSchemaNamespace = String.Empty
        m_AddendaComplemento = 0
        m_IsAddendaGeneral = False
    End Sub
#End Region

#Region "CLS_AddendaInfo class properties"
    Public Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property

    Public Property Rfc() As String
        Get
            Return m_Rfc
        End Get
        Set(ByVal value As String)
            m_Rfc = value
        End Set
    End Property

    Public Property NombreComercial() As String
        Get
            Return m_NombreComercial
        End Get
        Set(ByVal value As String)
            m_NombreComercial = value
        End Set
    End Property

    Public Property TipoComprobante() As String
        Get
            Return m_TipoComprobante
        End Get
        Set(ByVal value As String)
            m_TipoComprobante = value
        End Set
    End Property

    Public Property Addenda() As String
        Get
            Return m_Addenda
        End Get
        Set(ByVal value As String)
            m_Addenda = value
        End Set
    End Property

    Public Property AddendaXmlFile() As String
        Get
            Return m_AddendaXmlFile
        End Get
        Set(ByVal value As String)
            m_AddendaXmlFile = value
        End Set
    End Property

    Public Property AddendaXml() As Xml.XmlDocument
        Get
            Return m_AddendaXml
        End Get
        Set(ByVal value As Xml.XmlDocument)
            m_AddendaXml = value
        End Set
    End Property

    Public Property AddendaBookId() As Integer
        Get
            Return m_AddendaBookId
        End Get
        Set(ByVal value As Integer)
            m_AddendaBookId = value
        End Set
    End Property

    Public Property AddendaType() As Integer
        Get
            Return m_AddendaType
        End Get
        Set(ByVal value As Integer)
            m_AddendaType = value
        End Set
    End Property

    Public Property AdddendaViewId() As Integer
        Get
            Return m_AdddendaViewId
        End Get
        Set(ByVal value As Integer)
            m_AdddendaViewId = value
        End Set
    End Property

    Public Property AddendaSchemaNamespace() As String
        Get
            Return m_AddendaSchemaNamespace
        End Get
        Set(ByVal value As String)
            m_AddendaSchemaNamespace = value
        End Set
    End Property

    Public Property AddendaSchemaLocation() As String
        Get
            Return m_AddendaSchemaLocation
        End Get
        Set(ByVal value As String)
            m_AddendaSchemaLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as String but stored as Integer, so the setter converts the text. Setting "3" stores
    ''' 3 and reads back as "3". Text that is not a number makes the assignment throw.
    ''' </summary>
    Public Property AddendaComplemento() As String
        Get
            Return m_AddendaComplemento
        End Get
        Set(ByVal value As String)
            m_AddendaComplemento = value
        End Set
    End Property

    Public Property IsAddendaGeneral() As Boolean
        Get
            Return m_IsAddendaGeneral
        End Get
        Set(ByVal value As Boolean)
            m_IsAddendaGeneral = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Produces "Rfc (NombreComercial)". For example, Rfc ABC and NombreComercial Tienda give "ABC
    ''' (Tienda)". A fresh instance yields " ()" because both fields start empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0} ({1})", Me.Rfc, Me.NombreComercial)
    End Function

End Class
