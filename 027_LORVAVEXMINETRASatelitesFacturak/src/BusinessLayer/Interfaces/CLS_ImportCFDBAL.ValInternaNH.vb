#Region "Imports"

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.My.Resources
Imports LORVAVEX.CFDLib
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Data
Imports LORVAVEX.MINETRA.Logic
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Factory
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.Minetra
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.SOLBEVEX
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor.CLS_NHConfig_Info
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.v33
Imports LORVAVEX.LORVAVEX_DATACONTROL
Imports LORVAVEX.OCR
Imports LORVAVEX.PDFREADER

#End Region 'Imports

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>
        ''' Reads the PdfSearchTextInImages flag from the general configuration; a missing
        ''' configuration or any load error gives False, so image OCR stays off.
        ''' </summary>
        Public Function IsEnabledPdfSearchTextInImages() As Boolean
            Try
                Dim config As GeneralConfig = LoadConfig()

                If Not config Is Nothing Then
                    Return config.PdfSearchTextInImages
                End If
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Removes the PDF and XML copies stored under an FTPFILES\&lt;RfcEmisor&gt; folder beside
        ''' InputPath, e.g. "C:\in\A1.xml" with "X" targets "C:\in\FTPFILES\X\A1.pdf" and
        ''' "C:\in\FTPFILES\X\A1.xml"; files that are absent are skipped and errors are swallowed.
        ''' </summary>
        Public Sub DeleteFtpFiles(ByVal InputPath As String, ByVal RfcEmisor As String)
            Try
                Dim PdfPath As String = String.Format("{0}.pdf", Path.Combine(Path.GetDirectoryName(InputPath), "FTPFILES", RfcEmisor, Path.GetFileNameWithoutExtension(InputPath)))
                If File.Exists(PdfPath) Then
                    File.Delete(PdfPath)
                End If
            Catch
            End Try
            ' A separate Try lets the XML copy be deleted even if deleting the PDF failed.
            Try
                Dim XmlPath As String = String.Format("{0}.xml", Path.Combine(Path.GetDirectoryName(InputPath), "FTPFILES", RfcEmisor, Path.GetFileNameWithoutExtension(InputPath)))
                If File.Exists(XmlPath) Then
                    File.Delete(XmlPath)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Validates the PDF that accompanies the CFD in CfdRow; the outcome is written into
        ''' CfdRow's ErrorCodeNumber column in the Finally block and recorded through ValInterna,
        ''' not passed back as a Boolean.
        ''' </summary>
        Public Function ValInternaNH(ByRef CfdRow As DataRow) As Boolean
            Dim Result As String = String.Empty
            Dim IsOCNHRequired As Boolean = False
            ' OnlyValidateCustomer and OnlyValidateCompany choose which of the two supplier checks
            ' below may run; pdfValidado_OCNH tells the Finally block whether HasOCNH holds a real
            ' result.
            Dim OnlyValidateCustomer As Boolean = True
            Dim HasOCNH As Boolean = True
            Dim pdfValidado_OCNH As Boolean = False
            Dim OnlyValidateCompany As Boolean = False
            Dim HasRazonSocial As Boolean = True
            ' Only the FTP pre-check sets FileExists to False, so everywhere else the Finally
            ' block treats the PDF as present.
            Dim FileExists As Boolean = True
            Dim IsFTP As Boolean = False
            Dim pdfPath As String
            Dim SupplierBE As CLS_SupplierInfo
            Try
                Try
                    ' FTP pre-check, run only when supplier-response adjustment and ActivarFTP are
                    ' both on: the PDF must sit beside the XML with the same base name, e.g.
                    ' "C:\in\A1.xml" needs "C:\in\A1.pdf", and must be readable.
                    If IsEnabledAdjustSupplierResponse() Then
                        Dim Pathfile As String = Path.GetDirectoryName(CfdRow(FileName).ToString)
                        If ActivarFTP Then
                            If Not String.IsNullOrWhiteSpace(Pathfile) Then
                                Dim PdfFilename As String = Path.GetFileNameWithoutExtension(CfdRow(FileName))
                                pdfPath = String.Format("{0}.pdf", Path.Combine(Pathfile, PdfFilename))
                                FileExists = File.Exists(pdfPath)
                                If FileExists Then
                                    ' The second reader is tried only when the first throws; IsFTP
                                    ' marks a PDF that neither reader can open.
                                    Try
                                        Try
                                            LORVAVEX.PDFREADER.PdfReader.GetPdfText(pdfPath)
                                        Catch
                                            CLS_PdfReader.GetPdfText(pdfPath)
                                        End Try
                                    Catch
                                        IsFTP = True
                                    End Try
                                    ' Exit Function still runs the Finally block, which turns an
                                    ' unreadable or missing PDF into an error code and deletes the
                                    ' FTPFILES copies.
                                    If IsFTP Then Exit Function
                                Else
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    If OnlyValidateCustomer OrElse OnlyValidateCompany Then
                        IsOCNHRequired = IsEnabledValInternaNH()
                    End If
                    ' The comprobante counts as external only when ComprobanteExterno is non-blank
                    ' and converts to True; a blank value is never converted.
                    Dim IsRetention As Boolean = Not String.IsNullOrWhiteSpace(CfdRow(ComprobanteExterno).ToString) AndAlso CfdRow(ComprobanteExterno)
                    If IsRetention Then
                        If IsOCNHRequired Then
                            If OnlyValidateCustomer OrElse OnlyValidateCompany Then
                                Dim ComprobanteType = LoadComprobante2(CfdRow(Folio), CfdRow(Serie))
                                If Not ComprobanteType Is Nothing AndAlso (ComprobanteType.tipoDeComprobante = c_TipoDeComprobante.I OrElse ComprobanteType.tipoDeComprobante = c_TipoDeComprobante.E) Then
                                    Dim pathfile As String = Path.GetDirectoryName(CfdRow(FileName))
                                    Dim pdfFilename As String = Path.GetFileNameWithoutExtension(CfdRow(FileName))
                                    pdfPath = String.Format("{0}.pdf", Path.Combine(pathfile, pdfFilename))
                                    If File.Exists(pdfPath) Then
                                        Dim SupplierBAL As New CLS_SupplierBAL
                                        SupplierBE = New CLS_SupplierInfo
                                        SupplierBE.RFC = CfdRow(ReceptorRFC).ToString
                                        ' The supplier is found by the receptor RFC and the first
                                        ' match is used; no match throws NoHaySupplier, which the
                                        ' Catch below wraps and rethrows.
                                        Dim FindResult As List(Of CLS_SupplierInfo) = SupplierBAL.FindBy(SupplierBE)
                                        If Not FindResult Is Nothing AndAlso FindResult.Count > 0 Then
                                            SupplierBE = FindResult(0)
                                        Else
                                            Throw New Exception(String.Format(StringRes.NoHaySupplier, SupplierBE.RFC))
                                        End If
                                        ' Any reference found in the PDF counts as validated; the
                                        ' VALIDADO or NO VALIDADO text is recorded against the
                                        ' row's Id.
                                        If OnlyValidateCustomer AndAlso SupplierBE.ValInterna.Contains(SUPPLIER_VAL_INT_CUSTOMER) Then
                                            HasOCNH = (PdfGetAccountNumbers(pdfPath)).Count() > 0
                                            pdfValidado_OCNH = True
                                            Dim strRes As String = If(HasOCNH, "VALIDADO", "NO VALIDADO")
                                            ValInterna(strRes, CfdRow(Id))
                                        End If
                                        ' The company check compares the company's legal name with
                                        ' the PDF and records its result through ValInterna in the
                                        ' same way.
                                        If OnlyValidateCompany AndAlso SupplierBE.ValInterna.Contains(SUPPLIER_VAL_INT_COMPANY) Then
                                            Dim Oempresa As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo
                                            If Not Oempresa Is Nothing AndAlso Not String.IsNullOrWhiteSpace(Oempresa.RazonSocial) Then
                                                HasRazonSocial = PdfContainRazonSocial(pdfPath, CfdRow(Oempresa.RazonSocial.Trim).ToString)
                                                Dim strRes As String = If(HasRazonSocial, "VALIDADO", "NO VALIDADO")
                                                ValInterna(strRes, CfdRow(Id))
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' An error whose message already contains the DespuesOCError text is handled
                    ' like an unreadable PDF and not rethrown; any other error is wrapped and
                    ' rethrown after the Finally block has run.
                    IsFTP = ex.Message.Contains(StringRes.DespuesOCError)
                    If Not IsFTP Then
                        Throw New Exception(String.Format(StringRes.DespuesOCError, ex.Message))
                    End If
                End Try
            Finally
                ' Result picks the message that the mapping below applies; a missing file
                ' overrides an unreadable one because it is assigned last.
                Result = String.Empty
                If IsFTP Then
                    Result = StringRes.DespuesOCError
                End If

                If Not FileExists Then
                    Result = StringRes.PdfFileNotExist
                End If
                ' The FTPFILES subfolder is named after the receptor RFC here.
                If IsFTP OrElse Not FileExists Then
                    DeleteFtpFiles(CfdRow(FileName), CfdRow(ReceptorRFC))
                End If
                ' An existing error code is looked at only when the row already has one and the
                ' PDF was readable.
                If String.IsNullOrWhiteSpace(CfdRow(ErrorCodeNumber).ToString) OrElse IsFTP Then
                Else
                    If FileExists Then

                        Dim StrError As String = CfdRow(ErrorCodeNumber).ToString.Trim

                        ' For external comprobantes the code is translated into a PDF message;
                        ' non-external ones with any error code are reported as a wrong RFC.
                        If Not String.IsNullOrWhiteSpace(CfdRow(ComprobanteExterno).ToString) AndAlso CfdRow(ComprobanteExterno) Then
                            If StrError.Contains(PENDING_APPROVAL_ERROR) Then
                                Result = StringRes.PdfNotValidated_PendingApprovation
                            ElseIf StrError.Trim.Contains(CUSTOMER_NOT_VALIDATED) AndAlso StrError.Trim.Length <= 5 Then
                                Result = StringRes.PdfNotValidatedOCNF
                            End If
                        Else
                            Result = StringRes.PdfNotValidated_WrongRFC
                        End If
                    End If
                End If

                ' Each PDF message maps to an error code, and both file problems share the
                ' file-not-found code; an empty Result leaves ErrorCodeNumber as it was.
                If IsEnabledAdjustSupplierResponse() Then
                    Select Case Result
                        Case StringRes.PdfNotValidatedOCNF
                            CfdRow(ErrorCodeNumber) = ERROR_CODE_NUMBER_OC_64
                        Case StringRes.PdfNotValidated_WrongRFC
                            CfdRow(ErrorCodeNumber) = ERROR_CODE_NUMBER_RFC_RECEPTOR_NF
                        Case StringRes.PdfNotValidated_PendingApprovation
                            CfdRow(ErrorCodeNumber) = ERROR_CODE_NUMBER_NH_65
                        Case StringRes.DespuesOCError
                            CfdRow(ErrorCodeNumber) = ERROR_CODE_NUMBER_FICHERO_NO_ENCONTRADO
                        Case StringRes.PdfFileNotExist
                            CfdRow(ErrorCodeNumber) = ERROR_CODE_NUMBER_FICHERO_NO_ENCONTRADO
                    End Select
                End If

                ' When customer validation actually ran on the PDF, its result replaces the OC_64
                ' code set above: references found give the validated code, none give
                ' customer-not-validated.
                If IsOCNHRequired AndAlso Result = StringRes.PdfNotValidatedOCNF Then
                    If OnlyValidateCustomer Then
                        If pdfValidado_OCNH Then
                            If HasOCNH Then
                                CfdRow(ErrorCodeNumber) = ERROR_CODE_NUMBER_VALIDATED
                            Else
                                CfdRow(ErrorCodeNumber) = ERROR_CODE_NUMBER_CUSTOMER_NOT_VALIDATED
                                ' A PDF without references also has its FTPFILES copies removed.
                                DeleteFtpFiles(CfdRow(FileName), CfdRow(ReceptorRFC))
                            End If
                        End If
                    End If
                End If

            End Try
        End Function

        ''' <summary>
        ''' Same search with a margin of 0.
        ''' </summary>
        Public Function PdfGetAccountNumbers(ByVal PdfPath As String) As List(Of String)
            Return PdfGetAccountNumbers(PdfPath, 0)
        End Function

        ''' <summary>
        ''' Returns the distinct non-blank references found in the PDF, searching the text layer
        ''' first and then, if enabled, OCR of the images; any error is rethrown wrapped in
        ''' ValidacionPdfNHError.
        ''' </summary>
        Public Function PdfGetAccountNumbers(ByVal PdfPath As String, ByVal Margin As Integer) As List(Of String)
            Try
                Dim list As New List(Of String)
                Dim HasPdfText As Boolean = False
                Dim pdfData As List(Of PdfPageData)
                ' The second reader is used only if the first throws; if both fail the error is
                ' wrapped in LecturaPdfError and wrapped again by the outer Catch.
                Try
                    Try
                        pdfData = LORVAVEX.PDFREADER.PdfReader.GetPdfText(PdfPath)
                    Catch
                        pdfData = CLS_PdfReader.GetPdfText(PdfPath)
                    End Try
                Catch ex As Exception
                    Throw New Exception(String.Format(StringRes.LecturaPdfError, ex.Message))
                End Try
                Dim PdfText As String
                ' When the reader returns no pages the method returns an empty list without trying
                ' image OCR.
                If Not pdfData Is Nothing AndAlso pdfData.Count > 0 Then
                    Dim palabras_clave As List(Of String) = GetKeyWords()

                    For Each item In pdfData
                        ' Pages with neither text nor annotations are skipped, and HasPdfText
                        ' records whether any scanned page had a text layer.
                        If Not String.IsNullOrWhiteSpace(item.Text) OrElse (Not item.Annotations Is Nothing AndAlso item.Annotations.Count > 0) Then
                            PdfText = item.Text
                            If Not HasPdfText AndAlso Not String.IsNullOrWhiteSpace(PdfText) Then
                                HasPdfText = True
                            End If
                            ' Annotation texts are appended to the page text on new lines so that
                            ' keywords and references inside them are searched too.
                            If Not item.Annotations Is Nothing AndAlso item.Annotations.Count > 0 Then
                                For Each annotation In item.Annotations
                                    If Not String.IsNullOrWhiteSpace(annotation) Then
                                        If Not String.IsNullOrWhiteSpace(PdfText) Then PdfText &= vbCrLf
                                        PdfText &= annotation
                                    End If
                                Next
                            End If
                            ' Keywords are tried in list order and only the first one that yields
                            ' a reference is kept for the page.
                            For Each kword In palabras_clave
                                Dim strKeywordNHResult As String = FindOCNHByKeyWord(PdfText, kword, Margin)
                                If Not String.IsNullOrWhiteSpace(strKeywordNHResult) Then
                                    list.Add(strKeywordNHResult)
                                    Exit For
                                End If
                            Next
                            ' Matches from FindOCNH are added whether or not a keyword matched.
                            list.AddRange(FindOCNH(PdfText))
                            ' Scanning stops at the first page that yields anything, so later
                            ' pages are never searched.
                            If Not list Is Nothing AndAlso list.Count > 0 Then
                                Exit For
                            End If
                        End If
                    Next
                    ' Image OCR runs only when the text layer gave nothing and the configuration
                    ' allows it.
                    If list Is Nothing OrElse list.Count <= 0 Then
                        If IsEnabledPdfSearchTextInImages() Then
                            'Verify images
                            If list Is Nothing Then
                                list = New List(Of String)
                            End If
                            Dim OCNHList As List(Of String) = Nothing
                            Dim imagesData As List(Of System.Drawing.Image)
                            Try
                                imagesData = LORVAVEX.PDFREADER.PdfReader.GetPdfImages(PdfPath)
                            Catch
                                imagesData = CLS_PdfReader.GetPdfImages(PdfPath)
                            End Try
                            ' OCR errors are swallowed so that the next fallback can still run.
                            Try
                                OCNHList = CustomizedOcr(imagesData, Margin, OcrGeneral.OcrType.IronOcr)
                                If Not OCNHList Is Nothing AndAlso OCNHList.Count > 0 Then
                                    list.AddRange(OCNHList)
                                End If
                            Catch
                            End Try
                            ' Embedded images are disposed before the pages are rendered, and
                            ' imagesData is then reassigned to the rendered pages.
                            DisposeImages(imagesData)
                            If list.Count <= 0 Then
                                ' Second fallback: whole pages rendered as images, read first with
                                ' IronOcr.
                                imagesData = CLS_PdfReader.GetPdfPagesAsImages(PdfPath)
                                Try
                                    OCNHList = CustomizedOcr(imagesData, Margin, OcrGeneral.OcrType.IronOcr)
                                    If Not OCNHList Is Nothing AndAlso OCNHList.Count > 0 Then
                                        list.AddRange(OCNHList)
                                    End If
                                Catch
                                End Try
                                ' Google Vision is tried on the same rendered pages only when the
                                ' PDF had no text layer and IronOcr found nothing.
                                If Not HasPdfText AndAlso list.Count <= 0 Then
                                    Try
                                        OCNHList = CustomizedOcr(imagesData, Margin, OcrGeneral.OcrType.GoogleVision)
                                        If Not OCNHList Is Nothing AndAlso OCNHList.Count > 0 Then
                                            list.AddRange(OCNHList)
                                        End If
                                    Catch
                                    End Try
                                End If
                                DisposeImages(imagesData)
                            End If
                        End If
                    End If
                End If
                ' Removes blanks and duplicates while keeping first-seen order, e.g. {"123", "",
                ' "123", "456"} becomes {"123", "456"}.
                If Not list Is Nothing Then
                    Dim originList As New List(Of String)
                    originList.AddRange(list)
                    list.Clear()
                    For Each ocnh_item In originList
                        If Not String.IsNullOrWhiteSpace(ocnh_item) Then
                            If Not list.Contains(ocnh_item) Then
                                list.Add(ocnh_item)
                            End If
                        End If
                    Next
                End If
                Return list
            Catch ex As Exception
                Throw New Exception(String.Format(StringRes.ValidacionPdfNHError, ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Disposes every non-null image and then empties the list, so no disposed image stays
        ''' reachable through it; errors are ignored.
        ''' </summary>
        Private Sub DisposeImages(ByVal ImageList As List(Of Drawing.Image))
            Try
                If Not ImageList Is Nothing AndAlso ImageList.Count > 0 Then
                    For Each _image In ImageList
                        If Not _image Is Nothing Then
                            _image.Dispose()
                        End If
                    Next
                    ImageList.Clear()
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' OCRs the images in order with the chosen engine and applies the same keyword search and
        ''' FindOCNH as the text path, stopping at the first image that yields anything.
        ''' </summary>
        Private Function CustomizedOcr(ByVal ImageList As List(Of Drawing.Image), ByVal Margin As Integer, ByVal OcrType As OcrGeneral.OcrType)
            Dim Result As New List(Of String)

            If Not ImageList Is Nothing AndAlso ImageList.Count > 0 Then
                Try
                    Dim keywords As List(Of String) = GetKeyWords()
                    For i As Integer = 0 To ImageList.Count - 1
                        Dim pageTextInImage As String = String.Empty
                        Select Case OcrType
                            Case OcrGeneral.OcrType.IronOcr
                                ' An image whose OCR text is blank is skipped and the next image
                                ' is tried.
                                pageTextInImage = Iron_ocr.GetText(ImageList(i), True)
                            Case OcrGeneral.OcrType.GoogleVision
                                pageTextInImage = Google_vision.GetText(ImageList(i))
                        End Select
                        If Not String.IsNullOrWhiteSpace(pageTextInImage) Then

                            Dim KeywordResult As String
                            For Each kword In keywords
                                KeywordResult = FindOCNHByKeyWord(pageTextInImage, kword, Margin)
                                If Not String.IsNullOrWhiteSpace(KeywordResult) Then
                                    Result.Add(KeywordResult)
                                    Exit For
                                End If
                            Next
                            Result.AddRange(FindOCNH(pageTextInImage))
                            If Not Result Is Nothing AndAlso Result.Count > 0 Then
                                Exit For
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' An OCR failure ends the loop but keeps what was already found; its message
                    ' is appended to NH_ERROR_IMG_FILE only when that file already exists.
                    Try
                        If File.Exists(NH_ERROR_IMG_FILE) Then
                            File.AppendAllText(NH_ERROR_IMG_FILE, String.Format("{0}{1}", ex.Message, vbCrLf))
                        End If
                    Catch : End Try
                End Try
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Builds the label list used to find references; callers take the first label that yields
        ''' a result, so the list order sets the priority.
        ''' </summary>
        Private Function GetKeyWords() As List(Of String)
            Dim palabras_clave As List(Of String) = New String() {
            "ORDEN DE COMPRA",
                "HQ Execution Person",
                "Customer Number",
                "Customer Ref",
                "Ref Cliente",
                "Cust. Ref.",
                "CUSTOMER GST ID.",
                "Guest Number",
                "Folio N°",
                "POR ORDEN DE",
                "REFERENCIA 1",
                "Voucher No.",
                "Numero de",
                "ro de orden",
                "DATOS DEL",
                "cliente",
                "ULTIMA COMPRA",
                "ora factura",
                "DATOS DE ENTREGA Quien recibe"}.ToList()
            ' Extra labels are read one per line, trimmed and upper-cased; blank lines and labels
            ' already in the list are skipped, and read errors leave only the built-in list.
            Try
                Dim FileWithAdditionalKeyWords As String = String.Empty
                If File.Exists(FileWithAdditionalKeyWords) Then
                    Dim AdditionalKeyWords As String() = File.ReadAllLines(FileWithAdditionalKeyWords)
                    For i As Integer = 0 To AdditionalKeyWords.Length - 1
                        Dim item As String = AdditionalKeyWords(i)
                        If Not String.IsNullOrWhiteSpace(item) AndAlso Not palabras_clave.Contains(item.Trim.ToUpper) Then
                            palabras_clave.Add(item.Trim.ToUpper)
                        End If
                    Next
                End If
            Catch
            End Try
            Return palabras_clave
        End Function

        ''' <summary>
        ''' Returns the 10-digit number that follows KeyWord in Content, or an empty string.
        ''' </summary>
        Public Function FindOCNHByKeyWord_OLD(ByVal Content As String, KeyWord As String) As String
            Dim Result As String = String.Empty
            Try
                ' Only Content is upper-cased, so KeyWord must already be upper case to match.
                Dim IndexOfKeyWord As Integer = Content.ToUpper.IndexOf(KeyWord)
                If IndexOfKeyWord >= 0 Then
                    Dim LastIndex As Integer = IndexOfKeyWord + KeyWord.Length
                    Dim Spaces = {String.Empty, " ", "  ", vbCrLf, vbLf}
                    ' Scans the text after the keyword, e.g. "ORDEN DE COMPRA 0012345 67890" gives
                    ' "1234567890": the leading zeros are skipped and the space between the digits
                    ' is passed over.
                    For i As Integer = LastIndex To Content.Length - 1
                        Dim c As Char = Content(i)
                        If IsNumeric(c) Then
                            ' Zeros are dropped until a non-zero digit has been taken, so the
                            ' result never starts with 0.
                            If String.IsNullOrWhiteSpace(Result) AndAlso c = "0" Then
                                'Segunda condicion, el primer caracter de Ocnh no puede iniciar con 0
                                Continue For
                            End If
                            Result &= c
                        Else
                            ' A space or line feed between digits is passed over; any other
                            ' non-digit, or any separator once 10 digits have been collected, ends
                            ' the scan.
                            If Result.Length >= 10 OrElse Not Spaces.Contains(c) Then
                                Exit For
                            End If
                        End If
                        If Result.Length = 2 AndAlso Not IsNumeric(Result) Then
                            If Not Result.Substring(0, 2) = "NH" AndAlso Not Result.Substring(0, 1) = "H" Then
                                Exit For
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ' A failure shows the message in a message box, and the length rule below still
                ' applies to the digits collected so far.
                Windows.Forms.MessageBox.Show(ex.Message)
            End Try
            ' Anything but exactly 10 digits is rejected, e.g. 11 consecutive digits give an empty
            ' result.
            If Result.Length <> 10 Then
                Result = String.Empty
            End If
            Return Result
        End Function


        ''' <summary>
        ''' Calls the three-argument overload with a margin of 0.
        ''' </summary>
        Public Function FindOCNHByKeyWord(ByVal Content As String, KeyWord As String) As String
            Return FindOCNHByKeyWord(Content, KeyWord, 0)
        End Function

    End Class
End Namespace
