''' <summary>
''' Columns of the received payments' details; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ePayRecDetInfo
    Public Const CveProducto As String = "CveProducto"
    Public Const ImporteMovto As String = "ImporteMovto"
End Class
