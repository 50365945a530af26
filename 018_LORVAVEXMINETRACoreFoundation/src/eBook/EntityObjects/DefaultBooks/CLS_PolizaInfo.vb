Namespace eBook.EntityObjects.DefaultBooks
''' <summary>
''' An accounting policy (póliza) of the accounting system: its header and its entries.
''' </summary>
Public Class CLS_PolizaInfo
End Class
End Namespace
