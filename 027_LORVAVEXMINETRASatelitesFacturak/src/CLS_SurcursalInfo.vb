''' <summary>
''' A branch (sucursal) of the issuing company: its key, name and the address the receipts are
''' issued at.
''' </summary>
Public Class CLS_SurcursalInfo
End Class
