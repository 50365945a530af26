Option Strict On
Option Explicit On
Namespace eBook.EntityObjects
Public Class CLS_ReportInfo


    ''' <summary>
    ''' Column names used to load and save a report. Some differ from their property name, e.g.
    ''' IsBasic uses BASICO and BookWorkSpaceId uses TABLERO.
    ''' </summary>
    Public Class FieldsNames
        Public Const Id As String = "ID"
        Public Const Name As String = "NOMBRE"
        Public Const Configuration As String = "CADENA"
        Public Const Basico As String = "BASICO"
        Public Const SQLStatement As String = "SENTENCIASQL"
        Public Const ReporteX As String = "REPORTEX"
        Public Const BookWorkspaceId As String = "TABLERO"
        Public Const StoredProcedure As String = "STOREDPROC"
        Public Const IsActive As String = "ESTATUS"
        Public Const IsCommonTemplate As String = "COMMON_TEMPLATE"
        Public Const GenerateXls As String = "GENERATEXLS"
        Public Const GenerateXml As String = "GENERATEXML"
        Public Const MailHelpId As String = "IdHelpMail"
        Public Const Description As String = "Description"
        Public Const ReportType As String = "ReportType"
        Public Const ActualizarPorChk As String = "ActualizarPorChk"

    End Class

    ''' <summary>
    ''' Members have no explicit values, so they are 0, 1 and 2 in declaration order, and reordering
    ''' changes those numbers.
    ''' </summary>
    Public Enum eReportType
        ReportesDeUsuario
        ReportesDeLosModulos
        ReportesInternos
        ''' <summary>A report of the records an SQL statement selects.</summary>
        Records
        ' Members the callers name that this enumeration lacked.
        AdHoc
        eReportFromSQL
        Interno
        MainReport
        Query
        SQL
        SQLQuery
        SqlStatement
        Standard
        Table
        Facturacion
        CUSTOMSQL
        DIRECTASP
        NoConsolidado
        TSQL
        ''' <summary>Guardata's names: a report laid out by a Crystal Reports file kept with it; the script,
        ''' stored-procedure, CTE and horizontal (pivoted) reports; a report without a kind of its own is a user's.</summary>
        Crystal
        _Script
        Store_Procedure
        CTE
        Horizontal
        none = ReportesDeUsuario
    End Enum

    Public Property Id As Integer
    ''' <summary>
    ''' Name has no initializer and stays Nothing until set, unlike the other string properties.
    ''' </summary>
    Public Property Name As String
    Public Property Configuration As String = String.Empty
    Public Property IsBasic As Boolean = False
    Public Property SQLStatement As String = String.Empty
    Public Property ReporteX As Boolean = True
    Public Property BookWorkSpaceId As Integer
    Public Property StoredProcedure As String = String.Empty
    Public Property IsActive As Boolean = True
    Public Property IsCommonTemplate As Boolean = False
    Public Property GenerateXls As Boolean
    Public Property GenerateXml As Boolean
    Public Property IdMailHelp As Integer
    Public Property Description As String = String.Empty
    ''' <summary>
    ''' When never set, this is ReportesDeUsuario, the zero member.
    ''' </summary>
    Public Property ReportType As eReportType
    Public Property ActualizarPorChk As Boolean = True
End Class
End Namespace
