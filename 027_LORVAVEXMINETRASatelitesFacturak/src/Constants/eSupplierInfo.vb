''' <summary>
''' Columns of the suppliers; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eSupplierInfo
End Class
