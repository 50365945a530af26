' Wraps one response info object as the argument that FireEvent passes to GralCallBack handlers on
' the captured synchronization context.
Namespace BackgroundTask
Public Class CLS_BackgroundResponse
    Public ReadOnly Property Response As CLS_BackgroundResponseInfo

    Public Sub New(_Response As CLS_BackgroundResponseInfo)
        Me.Response = _Response
    End Sub

End Class
End Namespace
