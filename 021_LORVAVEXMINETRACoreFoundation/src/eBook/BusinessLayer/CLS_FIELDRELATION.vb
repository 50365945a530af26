' Pairs a source field name with a target field name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook


Namespace eBook.BusinessLayer
Public Class CLS_FIELDRELATION
    Public Property SourceField() As String

    Public Property TargetField() As String

End Class
End Namespace
