''' <summary>
''' The received CFDs' business class is used in Using blocks (the pending-mail run); it holds no
''' resource of its own, so its disposal releases nothing.
''' </summary>
Namespace BusinessLayer
Partial Public Class CLS_ReceivedComprobanteBAL
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
End Namespace
