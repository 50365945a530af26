Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

''' <summary>
''' A received invoice's generic PDF taken from its stored attachment, and a certificate's file
''' read back from the certificates' book.
''' </summary>
Public Class PdfAndCertificateFileTests
    Implements IClassFixture(Of FacturakProject)

    Private ReadOnly Project As FacturakProject
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "efcpdf_" & Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
        Directory.CreateDirectory(Folder)
    End Sub

    <Fact>
    Public Sub AReceivedInvoicesStoredPdfIsWrittenAndReported()
        Dim Pdf As Byte() = Text.Encoding.ASCII.GetBytes("%PDF-1.4 recibida")
        Call New CLS_FileFieldAttachmentBAL With {.ConnectionString = Project.ConnectionString}.Save(New CLS_FileFieldAttachInfo With {
            .BookId = 7, .SectionType = "FACTURAS RECIBIDAS", .RowId = 41, .FieldName = "PDF", .FileName = "recibida.pdf",
            .FileData = Pdf, .FileSize = Pdf.Length, .ContentType = "application/pdf", .UserInitials = "ADM", .UploadDate = Date.Now})
        Dim Destination As String = Path.Combine(Folder, "recibida.pdf")

        Assert.True(New CLS_ImportCFDBAL().GenericPDF(New CLS_ComprobanteInfo With {.Version = "3.3", .OperationBookId = 7, .OperationId = 41},
                                                     CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, Destination))
        Assert.Equal(Pdf, File.ReadAllBytes(Destination))
    End Sub

    <Fact>
    Public Sub AStoredCertificatesFileIsReadBack()
        MOD_Funciones.VerifyDataBase()
        Dim Certificates As New CLS_CertificadoBAL With {.ConnectionString = Project.ConnectionString, .TempPath = Folder}
        Certificates.AlterTableCertificateTable()
        Dim Cer As Byte() = {48, 130, 1, 2, 3}
        Dim Stored As New CLS_CertificadoInfo With {.SerialNumber = "30001000000400002435", .CetificateFileBytes = Cer, .ValidFrom = Date.Today, .ValidTo = Date.Today.AddYears(1)}
        Stored.Id = Certificates.Save(Stored)

        Assert.Equal(Cer, New CLS_CertificadoDAO With {.ConnectionString = Project.ConnectionString}.GetCertificadoFileFromDb(Stored))
    End Sub
End Class
