''' <summary>
''' Columns of the payments' related documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class ePay_PagosDocRelacionadosInfo
    Public Const ImportePagado As String = "ImportePagado"
End Class
