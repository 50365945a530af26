''' <summary>
''' Names of the invoice file folders; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class InvoiceFilesNames
    Public Const SatFilesDirectory As String = "SatFilesDirectory"
End Class
