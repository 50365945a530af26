' Holds one field of a layout: its name, the index and length of its value, whether it is
' mandatory, and the eLayoutBookConfigId it is tied to. FieldNames gives each column.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutFieldConfig_Info


    ''' <summary>
    ''' Indicates the control's id assigned in database.
    ''' </summary>
    Public Property Id() As Integer


    Public Property eLayoutBookConfigId As Integer

    Public Property FieldName As String

    Public Property ValueIndex As Integer

    Public Property ValueLenght As Integer


    ''' <summary>
    ''' IsMandatory is False until set.
    ''' </summary>
    Public Property IsMandatory As Boolean

    Public Class FieldNames

        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutBookConfigId As String = "eLayoutBookConfigId"
        Public Const FieldName As String = "FieldName"
        Public Const ValueIndex As String = "ValueIndex"
        Public Const ValueLenght As String = "ValueLenght"
        Public Const IsMandatory As String = "IsMandatory"
    End Class

End Class
End Namespace
