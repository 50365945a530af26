Namespace Global.LORVAVEX.PDFREADER
    ''' <summary>
    ''' The PDF reader the imports try first (CLS_PdfReader is their second choice): the text and
    ''' the images of each page, read with PdfPig.
    ''' </summary>
    Public NotInheritable Class PdfReader

        ''' <summary>One entry a page, with the page's text.</summary>
        Public Shared Function GetPdfText(ByVal FileName As String) As List(Of PdfPageData)
            Dim Pages As New List(Of PdfPageData)
            Using Document As UglyToad.PdfPig.PdfDocument = UglyToad.PdfPig.PdfDocument.Open(FileName)
                For Each Page As UglyToad.PdfPig.Content.Page In Document.GetPages()
                    Pages.Add(New PdfPageData With {.Text = Page.Text})
                Next
            End Using
            Return Pages
        End Function

        ''' <summary>The images of every page, in page order.</summary>
        Public Shared Function GetPdfImages(ByVal FileName As String) As List(Of System.Drawing.Image)
            Dim Images As New List(Of System.Drawing.Image)
            Using Document As UglyToad.PdfPig.PdfDocument = UglyToad.PdfPig.PdfDocument.Open(FileName)
                For Each Page As UglyToad.PdfPig.Content.Page In Document.GetPages()
                    For Each Image As UglyToad.PdfPig.Content.IPdfImage In Page.GetImages()
                        Dim Bytes As Byte() = Nothing
                        ' Images the reader can't turn into PNG are kept as they are stored (JPEG).
                        If Not Image.TryGetPng(Bytes) Then Bytes = Image.RawMemory.ToArray()
                        Images.Add(System.Drawing.Image.FromStream(New IO.MemoryStream(Bytes)))
                    Next
                Next
            End Using
            Return Images
        End Function
    End Class
End Namespace
