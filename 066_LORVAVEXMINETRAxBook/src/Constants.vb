''' <summary>Captions of the purchase book controls the handlers look up.</summary>
Public NotInheritable Class Constants

    Public Const CAPTION_CUSTOMER_ID As String = "ID CTLG TP OC"
    Public Const CAPTION_PROVEEDOR As String = "Proveedor"
    Public Const CAPTION_PROVEEDORES As String = "Proveedores"
    Public Const CAPTION_SEARCH_CTLG_PROVEEDOR As String = "Buscar Proveedor"

End Class
