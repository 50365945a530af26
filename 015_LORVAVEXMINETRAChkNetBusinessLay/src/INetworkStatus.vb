''' <summary>
''' Declares an availability check, an untyped state getter, and a refresh operation.
''' </summary>
Friend Interface INetworkStatus
  Function IsAvailable() As Boolean
  Function GetState() As Object
  Sub Refresh()
End Interface
