' Holds one filter detail as plain properties with no behaviour. Text fields start as empty
' strings, Ask and Obligatorio start as False, and the Integer fields and SoloLectura take their
' type defaults.
Namespace eBOOK.DataLayer
Public Class CLS_TemplateFilters_Detail
    Public Property Id As Integer
    Public Property VariableName As String = String.Empty
    Public Property Concatena As String = String.Empty
    Public Property FieldName As String = String.Empty
    Public Property FieldDescription As String = String.Empty
    Public Property FieldBookType As String = String.Empty
    Public Property SectionType As String = String.Empty
    ''' <summary>
    ''' The brackets are needed because Operator is a Visual Basic keyword.
    ''' </summary>
    Public Property [Operator] As String = String.Empty
    Public Property DefValue As String = String.Empty
    Public Property Ask As Boolean = False
    Public Property EnvironmentVariable As Integer
    Public Property SoloLectura As Boolean
    Public Property Obligatorio As Boolean = False
    Public Property FieldHelpId As Integer
End Class
End Namespace
