''' <summary>
''' Field types, sections, validations and currencies of the notaries' books and the interfaces, under the names their code gives them.
''' </summary>
Public NotInheritable Class Enumerations
    Public NotInheritable Class FIELD_TYPE
        Public Const AUTOCOMPLETE As String = "CLAVE"
        Public Const TEXTBOX As String = "TEXTO"
    End Class
    Public NotInheritable Class SpecialValidation
        Public Const EMAIL As String = "EMAIL"
    End Class
    Public NotInheritable Class TemplateSectionTypeMap
        Public Const Eferente_Adquirientes As Char = "D"c
        Public Const Nevo_Notario As Char = "E"c
    End Class
    Public NotInheritable Class enumImpuestoTraslado
        Public Const IEPS As String = "003"
    End Class
    Public NotInheritable Class enumTipoDeComprobante
        Public Const egreso As String = "E"
        Public Const ingreso As String = "I"
        Public Const traslado As String = "T"
    End Class
    Public NotInheritable Class monedas
        Public Const MXN As String = "MXN"
        Public Const PESOS As String = "MXN"
    End Class
End Class
