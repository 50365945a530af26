' Holds one system's id, code, description and working path, and FieldName gives the matching
' column name for each property.
Namespace ABCP.EntityObjects
''' <summary>
''' Clase para guardar los datos del sistema
''' </summary>
Public Class CLS_SystemInfo

    Public Property Id As Integer
    Public Property Code As String
    Public Property Description As String
    Public Property WorkingPath As String

    Public Class FieldName
        Public Const Id As String = "ID"
        Public Const Code As String = "CVESIS99"
        Public Const Description As String = "DESSIS99"
        Public Const WorkingPath As String = "DIRTRA99"
    End Class
End Class
End Namespace
