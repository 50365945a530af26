''' <summary>
''' Tags of the interface files; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class tags
    Public Const ClaveFormaPago As String = "ClaveFormaPago"
    Public Const ClaveTipoRel As String = "ClaveTipoRel"
    Public Const Extra As String = "Extra"
    Public Const FolioFiscal As String = "FolioFiscal"
    Public Const NumOrden As String = "NumOrden"
    Public Const Serie As String = "Serie"
    Public Const Total As String = "Total"
    Public Const TypeCambio As String = "TypeCambio"
    Public Const UUID As String = "UUID"
End Class
