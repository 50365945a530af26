' Holds one validation rule: a risk level, an alert message, a comparator type and value, and a
' regular expression, tied to a field by eLayoutFieldConfigId. FieldNames gives each column.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_eLayoutFieldValidation_Info


    ''' <summary>
    ''' Indicates the control's id assigned in database.
    ''' </summary>
    Public Property Id() As Integer


    Public Property eLayoutFieldConfigId As Integer


    Public Property LevelRisk As Double



    Public Property MessageAlert() As String

    ''' <summary>
    ''' ComparatorType is a plain Integer with no enum in this class, and ComparatorValue is kept as
    ''' text.
    ''' </summary>
    Public Property ComparatorType As Integer

    Public Property ComparatorValue() As String

    Public Property Regex() As String



    Public Class FieldNames

        Public Const Id As String = "NUM_DOC"
        Public Const eLayoutFieldConfigId As String = "eLayoutFieldConfigId"
        Public Const LevelRisk As String = "LevelRisk"
        Public Const MessageAlert As String = "MessageAlert"
        Public Const ComparatorType As String = "ComparatorType"
        Public Const ComparatorValue As String = "ComparatorValue"
        Public Const Regex As String = "Regex"
    End Class
End Class
End Namespace
