' Holds one SQL trigger definition: its name, description, code, script text, a book name, and
' three integer flags for insert, update and delete. FieldNames gives the column for each
' property.
Imports Procnasa.CLS_GlobalInfo

Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_TriggersSQL_Info


        ''' <summary>
        ''' Indicates the control's id assigned in database.
        ''' </summary>
        Public Property Id() As Integer


        Public Property Name As String


        Public Property Description As String

        Public Property Code As String

        Public Property TriggerScript() As String

        Public Property BookNameTrigger() As String

        ''' <summary>
        ''' The three IsTrigger properties are Integer, not Boolean, and stay 0 until set.
        ''' </summary>
        Public Property IsTriggerInserted() As Integer

        Public Property IsTriggerUpdated() As Integer

        Public Property IsTriggerDeleted() As Integer

        Public Class FieldNames
            ''' <summary>
            ''' Id is stored under num_Doc.
            ''' </summary>
            Public Const Id As String = "num_Doc"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
            Public Const Code As String = "Code"
            Public Const TriggerScript As String = "TriggerScript"
            Public Const BookNameTrigger As String = "BookNameTrigger"
            Public Const IsTriggerInserted As String = "IsTriggerInserted"
            Public Const IsTriggerUpdated As String = "IsTriggerUpdated"
            Public Const IsTriggerDeleted As String = "IsTriggerDeleted"
        End Class

    End Class
End Namespace
