''' <summary>
''' Names of the receipt types' report fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class MODAPP
    Public Const FieldsDescription As String = "FieldsDescription"
    Public Const Header_Field_eFO_cfdType As String = "Header_Field_eFO_cfdType"
    Public Const Header_Field_Report As String = "Header_Field_Report"
    Public Const Header_Field_ReportName As String = "Header_Field_ReportName"
End Class
