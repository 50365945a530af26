''' <summary>
''' Names of the common values; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_Common_Values
    Public Const DatabaseConnection_String As String = "DatabaseConnection_String"
    Public Const Satellite_FCFDi_Wizard_Step_1 As String = "Satellite_FCFDi_Wizard_Step_1"
End Class
