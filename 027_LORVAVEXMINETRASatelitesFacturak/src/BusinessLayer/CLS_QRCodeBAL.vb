Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLogic
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the QR codes of the invoices: each call is handed on to CLS_QRCodeDAO.
    ''' </summary>
    Public Class CLS_QRCodeBAL

        Private dq As New CLS_QRCodeDAO

        Public Shared Sub AlterTableFieldQRCode()
            Call New CLS_QRCodeDAO().AlterTableFieldQRCode()
        End Sub

        Public Overloads Function DeleteQRCode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Return dq.DeleteQRCode(ComprobanteInfo)
        End Function

        Public Overloads Function DeleteQRCode(ByVal BookId As Integer, ByVal Id As Integer) As Integer
            Return dq.DeleteQRCode(BookId, Id)
        End Function

        Public Function VerifyQRCodeProcedure() As Boolean
            Return dq.VerifyQRCodeProcedure()
        End Function

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_QRCodeDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_QRCodeDAO.BookName, CLS_QRCodeDAO.BookName, BookTemplateVersion, CLS_QRCodeDAO.BookName, {
            ("ComprobanteBookId", "ComprobanteBookId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False),
            ("ComprobanteId", "ComprobanteId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False),
            ("Direction", "Direction", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False),
            ("QRCode", "QRCode", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 4000, False),
            ("CreatedBy", "CreatedBy", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 50, False)})
        End Function

    Public Property ConnectionString As String
        Get
            Return dq.ConnectionString
        End Get
        Set(value As String)
            dq.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Stores for the receipt the QR code of its SAT verification expression (issuer and receiver
    ''' RFC, total with six decimals, fiscal folio), as a PNG image; returns the stored row's Id.
    ''' </summary>
    Public Function BuildAndInsertQRCode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Return InsertQRCode(ComprobanteInfo.ComprobanteBookId, ComprobanteInfo.Id, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas,
                            ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, ComprobanteInfo.Total, ComprobanteInfo.UUID)
    End Function

    ''' <summary>The same for a retention operation: the issuer is the company.</summary>
    Public Function BuildAndInsertQRCode(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Dim Compania = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}.GetCompaniaInfo()
        Return InsertQRCode(OperacionInfo.BookId, OperacionInfo.Id, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas,
                            If(Compania Is Nothing, String.Empty, Compania.Rfc), If(OperacionInfo.Receptor Is Nothing, String.Empty, OperacionInfo.Receptor.Rfc),
                            OperacionInfo.TotalImporte, OperacionInfo.UUID)
    End Function

    Private Function InsertQRCode(ByVal BookId As Integer, ByVal Id As Integer, ByVal Direction As CLS_ComprobanteInfo.eCFDDirection,
                                  ByVal RfcEmisor As String, ByVal RfcReceptor As String, ByVal Total As Decimal, ByVal UUID As String) As Integer
        Dim Expression As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", RfcEmisor, RfcReceptor, Total.ToString("0000000000.000000", Globalization.CultureInfo.InvariantCulture), UUID)
        Dim Encoder As New ThoughtWorks.QRCode.Codec.QRCodeEncoder With {.QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.M, .QRCodeScale = 4}
        Using Image As Drawing.Bitmap = Encoder.Encode(Expression), Stream As New IO.MemoryStream
            Image.Save(Stream, Drawing.Imaging.ImageFormat.Png)
            Return dq.Insert(New CLS_QRCodeInfo With {.ComprobanteBookId = BookId, .ComprobanteId = Id, .Direction = Direction, .QRCode = Stream.ToArray()})
        End Using
    End Function

    End Class

End Namespace
