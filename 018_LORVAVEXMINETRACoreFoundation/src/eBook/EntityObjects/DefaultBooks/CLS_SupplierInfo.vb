' Plain data record with no behaviour, holding identification, naming, location, contact, status
' and accounting-key values, a nested class of string constants naming fields, and an enum for the
' RFC kind. Initializers make most string properties start as empty strings rather than Nothing,
' so callers can read them without a null check; Observaciones and ValInterna are the exceptions.
' Nothing in code ties the constants to the properties, and the two do not pair one to one.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_SupplierInfo


    Public Property Id As Integer
    Public Property Clave As String = String.Empty
    Public Property RFC As String = String.Empty
    Public Property NombreComercial As String = String.Empty
    Public Property RazonSocial As String = String.Empty
    Public Property Calle As String = String.Empty
    ''' <summary>
    ''' CodigoPostal starts as the text "0", not an empty string, because the initializer converts
    ''' the integer zero to its string form.
    ''' </summary>
    Public Property CodigoPostal As String = CInt(0).ToString
    Public Property NoExterior As String = String.Empty
    Public Property NoInterior As String = String.Empty
    Public Property Referencia As String = String.Empty
    Public Property Colonia As String = String.Empty
    Public Property Localidad As String = String.Empty
    Public Property Municipio As String = String.Empty
    Public Property Estado As String = String.Empty
    Public Property Pais As String = String.Empty
    Public Property Web As String = String.Empty
    Public Property IdEstado As Integer
    Public Property EmpresaPadre As Integer
    Public Property IsActive As Boolean
    ''' <summary>
    ''' RFCType has no initializer, so it takes the enum's zero value, National, until set.
    ''' </summary>
    Public Property RFCType As eRFCType
    Public Property CoreBusinessId As Integer
    Public Property ExecutiveId As Integer
    Public Property MarketSegmentId As Integer
    Public Property Email As String = String.Empty
    Public Property Fax As String = String.Empty
    Public Property ParentId As Integer
    Public Property Telefono As String = String.Empty
    Public Property Telefono2 As String = String.Empty
    Public Property CveCtaContable As String = String.Empty
    Public Property CveCtaContableExtra As String = String.Empty
    Public Property CveDeptoContableExtra As String = String.Empty
    ''' <summary>
    ''' Observaciones and ValInterna have no initializer, so they default to Nothing, unlike the
    ''' other string properties.
    ''' </summary>
    Public Property Observaciones As String
    Public Property ValInterna As String

#Region "Field Names"

    Public Class FieldName
        ''' <summary>
        ''' The Id constant maps to the name num_doc rather than Id, so code using this constant
        ''' works with that name.
        ''' </summary>
        Public Const Id As String = "num_doc"
        Public Const Clave As String = "Clave"
        Public Const RFC As String = "RFC"
        Public Const NombreComercial As String = "NombreComercial"
        Public Const RazonSocial As String = "RazonSocial"
        Public Const Calle As String = "Calle"
        Public Const NoExterior As String = "NoExterior"
        Public Const NoInterior As String = "NoInterior"
        Public Const Referencia As String = "Referencia"
        Public Const Colonia As String = "Colonia"
        Public Const Localidad As String = "Localidad"
        Public Const Municipio As String = "Municipio"
        Public Const Estado As String = "Estado"
        Public Const Pais As String = "Pais"
        Public Const Telefono As String = "Telefono"
        Public Const Telefono2 As String = "Telefono2"
        Public Const Fax As String = "Fax"
        Public Const Web As String = "Web"
        ''' <summary>
        ''' IdPais has a constant but no property, while EmpresaPadre has a property but no
        ''' constant.
        ''' </summary>
        Public Const IdPais As String = "IdPais"
        Public Const IdEstado As String = "IdEstado"
        Public Const CodigoPostal As String = "CodigoPostal"

        Public Const ParentId As String = "ParentId"
        Public Const IsActive As String = "IsActive"
        Public Const RFCType As String = "RFCType"
        Public Const CoreBusinessId As String = "CoreBusinessId"
        Public Const ExecutiveId As String = "ExecutiveId"
        Public Const MarketSegmentId As String = "MarketSegmentId"
        Public Const Email As String = "Email"
        Public Const CveCtaContable As String = "CveCtaContable"
        Public Const CveCtaContableExtra As String = "CveCtaContableExtra"
        Public Const CveDeptoContableExtra As String = "CveDeptoContableExtra"
        Public Const Observaciones As String = "Observaciones"
        Public Const ValInterna As String = "ValInterna"
    End Class
#End Region
    ''' <summary>
    ''' The explicit values 0 and 1 fix the number behind each kind, so reordering the members would
    ''' not change the numbers stored or compared.
    ''' </summary>
    Public Enum eRFCType
        National = 0
        Foreigner = 1
    End Enum
End Class
End Namespace
