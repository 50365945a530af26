''' <summary>
''' Messages of the PDF import; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class StringRes
    Public Const DespuesOCError As String = "DespuesOCError"
    Public Const LecturaPdfError As String = "LecturaPdfError"
    Public Const NoHaySupplier As String = "NoHaySupplier"
    Public Const PdfFileNotExist As String = "PdfFileNotExist"
    Public Const PdfNotValidated_PendingApprovation As String = "PdfNotValidated_PendingApprovation"
    Public Const PdfNotValidated_WrongRFC As String = "PdfNotValidated_WrongRFC"
    Public Const PdfNotValidatedOCNF As String = "PdfNotValidatedOCNF"
    Public Const ValidacionPdfNHError As String = "ValidacionPdfNHError"
End Class
