''' <summary>
''' Field names and values of the eBook catalogue books: the products' columns (CLS_ProductInfo.FieldName), the
''' payroll concepts' markers that Guardata's worker products use, and the suppliers' book and columns
''' (CLS_SupplierBAL, CLS_SupplierInfo.FieldName); FIELD_UseTaxId, which nothing names, holds its own name.
''' </summary>
Public NotInheritable Class CLS_BookConstants
    Public Const FIELD_Address As String = "Calle"
    Public Const FIELD_Code As String = "Clave"
    Public Const FIELD_Description As String = "DescripcionLarga"
    Public Const FIELD_ExternalNumber As String = "NoExterior"
    Public Const FIELD_InternalNumber As String = "NoInterior"
    Public Const FIELD_IsVisibleIn As String = "CodigoProducto"
    Public Const FIELD_Name As String = "Descripcion"
    Public Const FIELD_Price As String = "ValorUnitario"
    Public Const FIELD_TaxId As String = "RFC"
    Public Const FIELD_UseTaxId As String = "FIELD_UseTaxId"
    Public Const VALUE_BookCode_Suppliers As String = "eSupplier"
    Public Const VALUE_EsDeduccion As String = "D"
    Public Const VALUE_EsHora_Extra As String = "H"
    Public Const VALUE_EsIncapacidad As String = "I"
    Public Const VALUE_EsPorcepcion As String = "P"
    Public Const VALUE_Name_DefaultValue As String = "Servicio"
End Class
