' Reads PDF documents through the DevExpress PdfDocumentProcessor and turns them into per-page
' text, annotation contents, embedded images and rendered page bitmaps. Four families of functions
' share one shape. Public overloads taking a FileInfo, a Stream or a path check their input, load
' a new processor, pass it to the private overload of the same name, and close the document in a
' Finally block. The private overloads walk the pages in order and build the result lists. The
' class has no fields and every member is Shared, so calls share no state and need no set-up
' order.
Imports DevExpress.Pdf

Namespace BusinessLayer
Public Class CLS_PdfReader

    ''' <summary>
    ''' REGRESA TEXTO E IMAGENES DEL CONTENIDO DEL PDF SIN CONSIDERAR ANOTACIONES
    ''' </summary>
    ''' <param name="fInfo">ARCHIVO PDF</param>
    ''' <returns>LISTA CON IMAGENES Y CONTENIDO DEL PDF</returns>
    Public Shared Function GetPdfData(fInfo As IO.FileInfo) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)
        ' A null or missing file yields Nothing here. A loaded document with no pages yields an
        ' empty list from the private overload instead, so callers can tell the two cases apart.
        Try
            If (fInfo Is Nothing) Then
                Return Nothing
            End If

            ' FileInfo caches its Exists value from when it was first read. Refresh re-reads the
            ' file system, so a file created or deleted after the FileInfo was built is judged by
            ' its current state.
            fInfo.Refresh()
            If (Not fInfo.Exists) Then
                Return Nothing
            End If

            ' A new processor is created for each call and disposed by Using. The CloseDocument
            ' call in the Finally below runs before that disposal, and only after the private
            ' overload has built its whole list.
            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(fInfo.FullName)
                    ' Overload resolution picks the private GetPdfData because the argument is a
                    ' PdfDocumentProcessor. The returned list is complete before the Finally
                    ' closes the document.
                    Return GetPdfData(pdfProcessor)
                Finally
                    ' A failure while closing is swallowed. It therefore cannot replace the result
                    ' being returned, or an exception already thrown by LoadDocument or by
                    ' extraction.
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            ' Any failure, including a file that LoadDocument rejects, surfaces as a plain
            ' Exception. Its message is this prefix plus the original message; the original
            ' exception's type and stack trace are not carried over.
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' REGRESA TEXTO E IMAGENES DEL CONTENIDO DEL PDF SIN CONSIDERAR ANOTACIONES
    ''' </summary>
    ''' <param name="FileStream">ARCHIVO PDF</param>
    ''' <returns>LISTA CON IMAGENES Y CONTENIDO DEL PDF</returns>
    Public Shared Function GetPdfData(FileStream As IO.Stream) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)
        Try
            If (FileStream Is Nothing) Then
                Return Nothing
            End If

            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    ' This code never closes or disposes the stream, so it stays the caller's to
                    ' manage.
                    pdfProcessor.LoadDocument(FileStream)
                    Return GetPdfData(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' REGRESA TEXTO E IMAGENES DEL CONTENIDO DEL PDF SIN CONSIDERAR ANOTACIONES
    ''' </summary>
    ''' <param name="FileName">RUTA DE ARCHIVO PDF</param>
    ''' <returns>LISTA CON IMAGENES Y CONTENIDO DEL PDF</returns>
    Public Shared Function GetPdfData(FileName As String) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)
        Try
            ' IsNullOrEmpty lets a whitespace-only path through. File.Exists returns False for
            ' such a path, and for a malformed one, rather than throwing, so those cases still end
            ' as Nothing.
            If (String.IsNullOrEmpty(FileName)) OrElse (Not System.IO.File.Exists(FileName)) Then
                Return Nothing
            End If
            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(FileName)
                    Return GetPdfData(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' OBTIENE TEXTO E IMAGENES DEL CONTENIDO DEL PDF SIN CONSIDERAR ANOTACIONES
    ''' </summary>
    ''' <param name="oProcessor">OBJETO PDFDOCUMENTPROCESSOR PRECARGADO</param>
    ''' <returns>LISTA DE PdfPageData POR CADA PAGINA DE ARCHIVO</returns>
    Private Shared Function GetPdfData(oProcessor As PdfDocumentProcessor) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)

        ' The list is created before the guards, so a null processor or a missing document gives
        ' an empty list rather than Nothing.
        Dim lstDatos As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData) = New Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)

        If (oProcessor Is Nothing) Then
            Return lstDatos
        End If

        ' The document is checked separately from the processor because a processor can exist with
        ' nothing loaded; both guards end the same way.
        If (oProcessor.Document Is Nothing) Then
            Return lstDatos
        End If


        ' Pages is indexed from 0, while GetPageText, PdfDocumentArea and CreateBitmap take
        ' 1-based page numbers, hence i + 1 throughout. For example, the third page is
        ' Pages.Item(2) and page number 3.
        For i As Integer = 0 To oProcessor.Document.Pages.Count - 1
            Dim DatosPagina As LORVAVEX.PDFREADER.PdfPageData = New LORVAVEX.PDFREADER.PdfPageData

            DatosPagina.Text = oProcessor.GetPageText(i + 1)
            Dim p As DevExpress.Pdf.PdfPage = oProcessor.Document.Pages.Item(i)

            ' Annotations stays Nothing for a page without annotations. When a page has
            ' annotations but all their Contents are blank, the list exists but is empty, so
            ' callers must handle both states.
            If (Not p.Annotations Is Nothing) Then
                If (p.Annotations.Count > 0) Then
                    DatosPagina.Annotations = New Generic.List(Of String)
                    For Each oAnnotation As PdfAnnotation In p.Annotations
                        ' Only the Contents text is kept; blank or whitespace-only notes are
                        ' dropped, and nothing else about the annotation is recorded.
                        If (Not String.IsNullOrWhiteSpace(oAnnotation.Contents)) Then
                            DatosPagina.Annotations.Add(oAnnotation.Contents)
                        End If
                    Next
                End If
            End If

            ' Images are requested only for the area bounded by the page's TrimBox, using the
            ' 1-based page number.
            Dim imgList As Generic.List(Of System.Drawing.Bitmap) = oProcessor.GetImages(New PdfDocumentArea(i + 1, p.TrimBox))

            ' Images stays Nothing for a page with no images. Unlike GetPdfImages, entries are
            ' copied here without a Nothing check.
            If (imgList IsNot Nothing) AndAlso (imgList.Count > 0) Then
                DatosPagina.Images = New Generic.List(Of System.Drawing.Image)
                For Each img As System.Drawing.Image In imgList
                    DatosPagina.Images.Add(img)
                Next
            End If

            ' The size argument is the TrimBox width times 4, rounded by CInt, which uses banker's
            ' rounding at .5. For example, a trim box 595.276 units wide gives 2381.104, passed as
            ' 2381. GetPdfPagesAsImages uses the same rule.
            DatosPagina.PageAsImage = oProcessor.CreateBitmap(i + 1, CInt(p.TrimBox.Width * 4))

            ' Exactly one entry is added per page, so list index k corresponds to page number k +
            ' 1.
            lstDatos.Add(DatosPagina)

        Next

        Return lstDatos
    End Function

    ''' <summary>
    ''' REGRESA SOLO TEXTO DEL PDF
    ''' </summary>
    ''' <param name="fInfo">ARCHIVO PDF</param>
    ''' <returns>LISTA DE PROPIEDADES POR PAGINA</returns>
    Public Shared Function GetPdfText(fInfo As IO.FileInfo) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)
        Try

            If (fInfo Is Nothing) Then
                Return Nothing
            End If

            fInfo.Refresh()

            If (Not fInfo.Exists) Then
                Return Nothing
            End If


            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(fInfo.FullName)
                    Return GetPdfText(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' REGRESA SOLO TEXTO DEL PDF
    ''' </summary>
    ''' <param name="FileStream">ARCHIVO PDF</param>
    ''' <returns>LISTA DE PROPIEDADES POR PAGINA</returns>
    Public Shared Function GetPdfText(FileStream As IO.Stream) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)
        Try
            ' A stream gets no existence check. An unreadable or non-PDF stream fails inside
            ' LoadDocument and is rewrapped by the Catch below.
            If (FileStream Is Nothing) Then
                Return Nothing
            End If
            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(FileStream)
                    Return GetPdfText(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' REGRESA SOLO TEXTO DEL PDF
    ''' </summary>
    ''' <param name="FileName">RUTA DE ARCHIVO PDF</param>
    ''' <returns>LISTA DE PROPIEDADES POR PAGINA</returns>
    Public Shared Function GetPdfText(FileName As String) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)
        Try
            If (String.IsNullOrEmpty(FileName)) OrElse (Not System.IO.File.Exists(FileName)) Then
                Return Nothing
            End If
            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(FileName)
                    Return GetPdfText(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' OBTIENE TEXTO Y ANOTACIONES DEL CONTENIDO DEL PDF
    ''' </summary>
    ''' <param name="oProcessor">OBJETO PDFDOCUMENTPROCESSOR PRECARGADO</param>
    ''' <returns>LISTA DE PdfPageData POR CADA PAGINA DE ARCHIVO</returns>
    Private Shared Function GetPdfText(oProcessor As PdfDocumentProcessor) As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)

        ' Follows the same page walk as the private GetPdfData but fills only Text and
        ' Annotations. Images and PageAsImage keep whatever PdfPageData's constructor gives them,
        ' and no page is rendered.
        Dim lstDatos As Generic.List(Of LORVAVEX.PDFREADER.PdfPageData) = New Generic.List(Of LORVAVEX.PDFREADER.PdfPageData)

        If (oProcessor Is Nothing) Then
            Return lstDatos
        End If

        If (oProcessor.Document Is Nothing) Then
            Return lstDatos
        End If


        For i As Integer = 0 To oProcessor.Document.Pages.Count - 1

            Dim DatosPagina As LORVAVEX.PDFREADER.PdfPageData = New LORVAVEX.PDFREADER.PdfPageData
            DatosPagina.Text = oProcessor.GetPageText(i + 1)

            Dim p As DevExpress.Pdf.PdfPage = oProcessor.Document.Pages.Item(i)

            ' Same annotation rule as GetPdfData. The list is Nothing when the page has no
            ' annotations, and it is an empty list when every Contents value is blank.
            If (Not p.Annotations Is Nothing) AndAlso (p.Annotations.Count > 0) Then
                DatosPagina.Annotations = New Generic.List(Of String)
                For Each oAnnotation As PdfAnnotation In p.Annotations
                    If (Not String.IsNullOrWhiteSpace(oAnnotation.Contents)) Then
                        DatosPagina.Annotations.Add(oAnnotation.Contents)
                    End If
                Next
            End If

            ' Pages with no extractable text are still added, so the list count equals the
            ' document's page count.
            lstDatos.Add(DatosPagina)
        Next

        Return lstDatos
    End Function

    ''' <summary>
    ''' REGRESA SOLO IMAGENES DEL CONTENIDO DEL PDF
    ''' </summary>
    ''' <param name="fInfo">ARCHIVO PDF</param>
    ''' <returns>LISTA CON IMAGENES DEL PdfPageData</returns>
    Public Shared Function GetPdfImages(fInfo As IO.FileInfo) As Generic.List(Of Drawing.Image)
        Try

            If (fInfo Is Nothing) Then
                Return Nothing
            End If

            fInfo.Refresh()

            If (Not fInfo.Exists) Then
                Return Nothing
            End If


            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(fInfo.FullName)
                    ' Resolves to the private GetPdfImages, which returns one flat list rather
                    ' than per-page PdfPageData entries.
                    Return GetPdfImages(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' REGRESA SOLO IMAGENES DEL CONTENIDO DEL PDF
    ''' </summary>
    ''' <param name="FileStream">ARCHIVO PDF</param>
    ''' <returns>LISTA CON IMAGENES DEL PdfPageData</returns>
    Public Shared Function GetPdfImages(FileStream As IO.Stream) As Generic.List(Of Drawing.Image)
        Try

            If (FileStream Is Nothing) Then
                Return Nothing
            End If


            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(FileStream)
                    Return GetPdfImages(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' REGRESA SOLO IMAGENES DEL CONTENIDO DEL PDF
    ''' </summary>
    ''' <param name="FileName">RUTA DE ARCHIVO PDF</param>
    ''' <returns>LISTA CON IMAGENES DEL PdfPageData</returns>
    Public Shared Function GetPdfImages(FileName As String) As Generic.List(Of Drawing.Image)
        Try

            If (String.IsNullOrEmpty(FileName)) OrElse (Not System.IO.File.Exists(FileName)) Then
                Return Nothing
            End If

            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(FileName)
                    Return GetPdfImages(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al leer el documento. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Collects the embedded images of all pages into one flat list in page order. Which page an
    ''' image came from is not recorded, and a document without images yields an empty list.
    ''' </summary>
    Private Shared Function GetPdfImages(oProcessor As PdfDocumentProcessor) As Generic.List(Of Drawing.Image)

        Dim lstDatos As Generic.List(Of Drawing.Image) = New Generic.List(Of Drawing.Image)
        If (oProcessor Is Nothing) Then
            Return lstDatos
        End If

        If (oProcessor.Document Is Nothing) Then
            Return lstDatos
        End If

        For i As Integer = 0 To oProcessor.Document.Pages.Count - 1
            Dim p As DevExpress.Pdf.PdfPage = oProcessor.Document.Pages.Item(i)
            ' Uses the same TrimBox-bounded, 1-based area as GetPdfData, so both paths pick up the
            ' same images per page.
            Dim imgList As Generic.List(Of System.Drawing.Bitmap) = oProcessor.GetImages(New PdfDocumentArea(i + 1, p.TrimBox))

            If (imgList IsNot Nothing) AndAlso (imgList.Count > 0) Then

                For Each oImage As Drawing.Image In imgList
                    ' Nothing entries from GetImages are skipped, so the list holds only actual
                    ' images. Its length can therefore differ from the sum of the per-page
                    ' GetImages counts.
                    If (oImage IsNot Nothing) Then
                        lstDatos.Add(oImage)
                    End If
                Next
            End If
        Next

        Return lstDatos
    End Function

    ''' <summary>
    ''' Renders every page of the file as a bitmap. A null or missing file gives Nothing, while a
    ''' loaded document with no pages gives an empty list.
    ''' </summary>
    Public Shared Function GetPdfPagesAsImages(fInfo As IO.FileInfo) As Generic.List(Of Drawing.Image)
        Try
            If (fInfo Is Nothing) Then
                Return Nothing
            End If

            fInfo.Refresh()

            If (Not fInfo.Exists) Then
                Return Nothing
            End If


            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(fInfo.FullName)
                    Return GetPdfPagesAsImages(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using

        Catch ex As Exception
            ' This family uses its own message text, naming page-to-image conversion rather than
            ' reading, but it wraps failures the same way as the other functions.
            Throw New Exception(String.Format("READER->Ocurrió un error al convertir las páginas del documento a imagen. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' CONVIERTE PAGINAS DE PDF EN IMAGENES
    ''' </summary>
    ''' <param name="FileStream">DOCUMENTO PDF</param>
    ''' <returns>LISTA DE IMAGENES POR PAGINA</returns>
    Public Shared Function GetPdfPagesAsImages(FileStream As IO.Stream) As Generic.List(Of Drawing.Image)
        Try

            If (FileStream Is Nothing) Then
                Return Nothing
            End If

            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    ' As with the other Stream overloads, the stream is not closed here.
                    pdfProcessor.LoadDocument(FileStream)
                    Return GetPdfPagesAsImages(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using

        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al convertir las páginas del documento a imagen. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' CONVIERTE PAGINAS DE PDF EN IMAGENES
    ''' </summary>
    ''' <param name="FileName">RUTA DE ARCHIVO PDF</param>
    ''' <returns>LISTA DE IMAGENES POR PAGINA</returns>
    Public Shared Function GetPdfPagesAsImages(FileName As String) As Generic.List(Of Drawing.Image)
        Try

            ' The whitespace and malformed-path cases end as Nothing through File.Exists, as in
            ' the other path overloads.
            If (String.IsNullOrEmpty(FileName)) OrElse (Not System.IO.File.Exists(FileName)) Then
                Return Nothing
            End If

            Using pdfProcessor As PdfDocumentProcessor = New PdfDocumentProcessor()
                Try
                    pdfProcessor.LoadDocument(FileName)
                    Return GetPdfPagesAsImages(pdfProcessor)
                Finally
                    Try
                        pdfProcessor.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using

        Catch ex As Exception
            Throw New Exception(String.Format("READER->Ocurrió un error al convertir las páginas del documento a imagen. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' CONVIERTE PAGINAS DE PDF EN IMAGENES
    ''' </summary>
    ''' <param name="oProcessor">OBJETO PdfDocumentProcessor</param>
    ''' <returns>LISTA DE IMAGENES POR PAGINA</returns>
    Private Shared Function GetPdfPagesAsImages(oProcessor As PdfDocumentProcessor) As Generic.List(Of Drawing.Image)

        ' An empty list, never Nothing, is what a null processor, a missing document or a
        ' zero-page document produces.
        Dim lstDatos As Generic.List(Of Drawing.Image) = New Generic.List(Of Drawing.Image)

        If (oProcessor Is Nothing) Then
            Return lstDatos
        End If

        If (oProcessor.Document Is Nothing) Then
            Return lstDatos
        End If

        ' Exactly one bitmap is added per page and none are filtered, so list index k is page
        ' number k + 1.
        For i As Integer = 0 To oProcessor.Document.Pages.Count - 1
            Dim p As DevExpress.Pdf.PdfPage = oProcessor.Document.Pages.Item(i)
            ' The bitmap size follows the same TrimBox width times 4 rule as PageAsImage. For
            ' example, a trim box 612 units wide is passed as 2448.
            lstDatos.Add(oProcessor.CreateBitmap(i + 1, CInt(p.TrimBox.Width * 4)))
        Next

        Return lstDatos
    End Function

End Class
End Namespace
