Imports System.Text.RegularExpressions

Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' The NH client's internal validation of a received CFD: the row's file column, the company's
    ''' name in the PDF, and the NH purchase-order numbers (ten digits, not starting with 0) in its text.
    ''' </summary>
    Partial Public Class CLS_ImportCFDBAL

        ''' <summary>The import row's column that holds the CFD's file path (the one ImportCFDs writes and loads the XML from).</summary>
        Private Const FileName As String = "ToteServer"

        ''' <summary>True when the PDF's text holds the company's name (case and surrounding spaces ignored).</summary>
        Private Function PdfContainRazonSocial(ByVal PdfPath As String, ByVal RazonSocial As String) As Boolean
            Dim PdfText As String = String.Join(" ", LORVAVEX.PDFREADER.PdfReader.GetPdfText(PdfPath).Select(Function(Page) Page.Text))
            Return Not String.IsNullOrWhiteSpace(PdfText) AndAlso PdfText.ToUpper.Contains(RazonSocial.Trim.ToUpper)
        End Function

        ''' <summary>The NH order number that follows the keyword, read within Margin characters after it (0: to the end).</summary>
        Public Function FindOCNHByKeyWord(ByVal Content As String, KeyWord As String, ByVal Margin As Integer) As String
            Dim IndexOfKeyWord As Integer = Content.ToUpper.IndexOf(KeyWord.ToUpper)
            If IndexOfKeyWord < 0 Then Return String.Empty
            Dim Searched As String = Content.Substring(0, IndexOfKeyWord) & KeyWord.ToUpper & Content.Substring(IndexOfKeyWord + KeyWord.Length)
            If Margin > 0 Then Searched = Searched.Substring(0, Math.Min(Searched.Length, IndexOfKeyWord + KeyWord.Length + Margin))
            Return FindOCNHByKeyWord_OLD(Searched, KeyWord.ToUpper)
        End Function

        ''' <summary>Every NH order number in the text, each once.</summary>
        Private Function FindOCNH(ByVal Content As String) As List(Of String)
            Dim Result As New List(Of String)
            If String.IsNullOrEmpty(Content) Then Return Result
            For Each Found As Match In Regex.Matches(Content, "(?<!\d)[1-9]\d{9}(?!\d)")
                If Not Result.Contains(Found.Value) Then Result.Add(Found.Value)
            Next
            Return Result
        End Function

    End Class
End Namespace
