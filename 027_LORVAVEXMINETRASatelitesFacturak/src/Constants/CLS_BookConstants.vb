''' <summary>
''' Field names and values of the eBook catalogue books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_BookConstants
    Public Const FIELD_Address As String = "FIELD_Address"
    Public Const FIELD_Code As String = "FIELD_Code"
    Public Const FIELD_Description As String = "FIELD_Description"
    Public Const FIELD_ExternalNumber As String = "FIELD_ExternalNumber"
    Public Const FIELD_InternalNumber As String = "FIELD_InternalNumber"
    Public Const FIELD_IsVisibleIn As String = "FIELD_IsVisibleIn"
    Public Const FIELD_Name As String = "FIELD_Name"
    Public Const FIELD_Price As String = "FIELD_Price"
    Public Const FIELD_TaxId As String = "FIELD_TaxId"
    Public Const FIELD_UseTaxId As String = "FIELD_UseTaxId"
    Public Const VALUE_BookCode_Suppliers As String = "VALUE_BookCode_Suppliers"
    Public Const VALUE_EsDeduccion As String = "VALUE_EsDeduccion"
    Public Const VALUE_EsHora_Extra As String = "VALUE_EsHora_Extra"
    Public Const VALUE_EsIncapacidad As String = "VALUE_EsIncapacidad"
    Public Const VALUE_EsPorcepcion As String = "VALUE_EsPorcepcion"
    Public Const VALUE_Name_DefaultValue As String = "VALUE_Name_DefaultValue"
End Class
