Namespace Global.LORVAVEX.PDFREADER
    ''' <summary>
    ''' What the PDF reader takes from one page of a document: its text, the contents of its
    ''' annotations, its images and the page drawn as an image.
    ''' </summary>
    Public Class PdfPageData
        Public Property Text As String = String.Empty
        Public Property Annotations As List(Of String)
        Public Property Images As List(Of System.Drawing.Image)
        Public Property PageAsImage As System.Drawing.Bitmap
    End Class
End Namespace
