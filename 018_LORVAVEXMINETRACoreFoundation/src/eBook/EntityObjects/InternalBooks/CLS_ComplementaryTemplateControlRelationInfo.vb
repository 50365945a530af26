' Holds one pairing of a book source field with a target prompt.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ComplementaryTemplateControlRelationInfo

    ''' <summary>
    ''' With no parameterless constructor, every instance needs both values, source field first.
    ''' </summary>
    Public Sub New(pBookSourceField As String, pTargetPrompt As String)
        BookSourceField = pBookSourceField
        TargetPrompt = pTargetPrompt
    End Sub

    Public Property BookSourceField As String
    Public Property TargetPrompt As String

End Class
End Namespace
