' Holds one record as plain properties: code, description, table name, six numbered Field and
' Header values, two integer ids and a status, with the nested FieldName class giving the column
' name string for each property.
Namespace eBook.EntityObjects
Public Class CLS_TabEstInfo


#Region "Miembros"

    ''' <summary>
    ''' Underlying values are 0 and 1, so a status kept as an integer converts directly to this
    ''' enum.
    ''' </summary>
    Public Enum eStatus
        Inactive = 0
        Active = 1
    End Enum

#End Region

#Region "Propiedades"

    Public Property Id As Integer
    Public Property Code As String
    Public Property Description As String
    Public Property TableName As String
    ''' <summary>
    ''' Field1 to Field6 map to the columns Campo1 to Campo6 in FieldName.
    ''' </summary>
    Public Property Field1 As String
    Public Property Field2 As String
    Public Property Field3 As String
    Public Property Field4 As String
    Public Property Field5 As String
    Public Property Field6 As String
    Public Property Header1 As String
    Public Property Header2 As String
    Public Property Header3 As String
    Public Property Header4 As String
    Public Property Header5 As String
    Public Property Header6 As String
    Public Property MultipleBookId As Integer
    Public Property FilterId As Integer
    ''' <summary>
    ''' A new instance starts as Active unless the caller assigns Status.
    ''' </summary>
    Public Property Status As eStatus = eStatus.Active


    ''' <summary>
    ''' Each constant shares its name with a property and holds that property's column name, so a
    ''' renamed column changes only here.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "Tab_id"
        Public Const Code As String = "Clave"
        Public Const Description As String = "Descrip"
        Public Const TableName As String = "TabNom"
        Public Const Field1 As String = "Campo1"
        Public Const Field2 As String = "Campo2"
        Public Const Field3 As String = "Campo3"
        Public Const Field4 As String = "Campo4"
        Public Const Field5 As String = "Campo5"
        Public Const Field6 As String = "Campo6"
        Public Const Header1 As String = "Header1"
        Public Const Header2 As String = "Header2"
        Public Const Header3 As String = "Header3"
        Public Const Header4 As String = "Header4"
        Public Const Header5 As String = "Header5"
        Public Const Header6 As String = "Header6"
        Public Const MultipleBookId As String = "BLQMulti"
        Public Const FilterId As String = "FilterId"
        Public Const Status As String = "Estatus"
    End Class

#End Region

End Class
End Namespace
