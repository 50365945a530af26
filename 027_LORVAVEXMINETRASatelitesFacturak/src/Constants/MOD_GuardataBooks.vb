''' <summary>
''' Guardata's books that Facturak's copy of the gMaestra data class names through the namespace:
''' the master data class (gMaestra) and the logs of signed and sent receipts. The first commit
''' lacks their declarations; the logs hold their own names.
''' </summary>
Public Module MOD_GuardataBooks
    Public Const DATACLASS As String = Data.CLS_gMaestraDAL.m_BookName
    Public Const FIRMADO As String = "FIRMADO"
    Public Const ENVIO As String = "ENVIO"
End Module
