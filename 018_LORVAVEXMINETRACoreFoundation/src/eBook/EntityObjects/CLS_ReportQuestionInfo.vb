' Holds one report question as plain data: FieldsNames gives the database column name for each
' property, and the properties hold that row's values. The nested constants and the enumeration
' give the field-type, comparison and environment-variable values a question can carry.
Option Strict On
Option Explicit On
Namespace eBook.EntityObjects
Public Class CLS_ReportQuestionInfo
    Public Class FieldsNames
        Public Const Id As String = "ID"
        Public Const FilterNAme As String = "VARIABLE"
        Public Const Description As String = "DESCRIPCION"
        Public Const FieldType As String = "TIPO_DATO"
        Public Const FieldTable As String = "TABLADATO"
        Public Const FieldName As String = "CAMPO"
        ''' <summary>
        ''' The name is bracketed because Operator is a Visual Basic keyword.
        ''' </summary>
        Public Const [Operator] As String = "COMPARATIVO"
        Public Const DefaultValue As String = "DEFVALUE"
        Public Const ReportId As String = "ID_CONF"
        Public Const HelpId As String = "HELPID"
        Public Const EnviromentVariable As String = "ENVIRONMENTVARIABLE"
        Public Const Obligatorio As String = "Obligatorio"
        Public Const SoloLectura As String = "SoloLectura"
        Public Const FiltroPadre As String = "FiltroPadre"
        Public Const AyudaMultiple As String = "AyudaMultiple"

    End Class

    Public Property Id As Integer
    Public Property FilterName As String
    Public Property FilterPrompt As String
    Public Property FieldType As String
    Public Property FieldTable As String
    Public Property FieldName As String
    Public Property CompareOperator As String
    Public Property DefaultValue As String
    Public Property ReportId As Integer
    Public Property HelpId As Integer
    ''' <summary>
    ''' Stored as an Integer; eEnvironmentVar's members take the default values None = 0 and User =
    ''' 1.
    ''' </summary>
    Public Property EnvironmentVariable As Integer
    Public Property SoloLectura As Boolean
    Public Property Obligatorio As Boolean
    ''' <summary>
    ''' Starts as an empty string, so it is not Nothing before it is set, unlike the other String
    ''' properties.
    ''' </summary>
    Public Property FiltroPadre As String = ""
    Public Property AyudaMultiple As Boolean


    ' The field types, comparisons and environment variables of the report questions, under the
    ' names the satellites give them.
    Public Const FieldTypeString As String = "CHAR"

    Public NotInheritable Class eFieldType
        ''' <summary>
        ''' Same value, "CHAR", as FieldTypeString.
        ''' </summary>
        Public Const eString As String = "CHAR"
        Public Const dtCboPmySql As String = "dtCboPmySql"
    End Class

    Public NotInheritable Class eCompareType
        Public Const eEqual As String = "Igual a"
    End Class

    Public Enum eEnvironmentVar
        None
        User
    End Enum
End Class
End Namespace
