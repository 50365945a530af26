Namespace eBook.EntityObjects.DefaultBooks
''' <summary>
''' One account of the chart of accounts (book eCuentas): its key, its description, its level in the
''' chart and the key of the account it hangs from. Id is the document number (NUM_DOC).
''' </summary>
Public Class CLS_CuentaContableInfo
    Public Property Id As Integer
    Public Property CveCtaContable As String = String.Empty
    Public Property Descripcion As String = String.Empty
    Public Property Nivel As Integer
    Public Property CtaPadre As String = String.Empty
End Class
End Namespace
