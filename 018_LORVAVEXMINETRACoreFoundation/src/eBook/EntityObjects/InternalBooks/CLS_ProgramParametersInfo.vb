' Holds one program parameter record as a plain data object, with a nested class naming the
' database column behind each property so callers use constants instead of literals. No logic
' lives here, and outside code fills and reads every value.
Namespace eBook.EntityObjects.InternalBooks

    Public Class CLS_ProgramParametersInfo

#Region " Class DBFieldName "

        Public Class DataBaseFieldNames

            ''' <summary>
            ''' The key column is named NUM_DOC rather than Id, so a lookup by the property name
            ''' alone would miss it.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
            Public Const FieldType As String = "FieldType"
            Public Const Comparator As String = "Comparator"
            Public Const DefaultValue As String = "DefaultValue"
            Public Const ProcedureId As String = "ProcedureId"
            Public Const Type As String = "Type"
            Public Const EnvironmentVariable As String = "EnvironmentVariable"
            Public Const IdHelp As String = "IdHelp"
            Public Const Mandatory As String = "Mandatory"
            ''' <summary>
            ''' ReadOnly is a Visual Basic keyword, so the member is named Read_Only while the
            ''' column keeps the name ReadOnly.
            ''' </summary>
            Public Const Read_Only As String = "ReadOnly"

        End Class

#End Region

#Region " Attributes "


#End Region

#Region " Properties "


        Public Property Id() As Integer

        Public Property ProcedureId() As Integer

        Public Property Type() As String

        Public Property Name() As String

        Public Property Description() As String

        Public Property FieldType() As String

        Public Property Comparator() As String

        Public Property DefaultValue() As String

        Public Property EnvironmentVariable() As Integer

        Public Property IdHelp() As Integer

        Public Property Mandatory() As Boolean

        Public Property Read_Only() As Boolean

#End Region

    End Class

End Namespace
