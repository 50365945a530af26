Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.X509
Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The company's CSD: a certificate (.cer) and its password-protected key (.key) imported into the
''' certificates' book, restored from it and used by CFDLib to seal a CFDI 3.3.
''' </summary>
Public Class CertificateTests
    Implements IClassFixture(Of FacturakProject)

    Private Const Password As String = "12345678a"
    Private Const Number As String = "30001000000400002434"
    Private ReadOnly Project As FacturakProject
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "efccsd_" & Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal Project As FacturakProject)
        Me.Project = Project
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>Writes a certificate of the pair's public key and, encrypted, the private key of Signer (the same pair when Nothing).</summary>
    Private Function WriteCsd(ByVal Name As String, Optional ByVal Signer As AsymmetricCipherKeyPair = Nothing) As CLS_CertificadoInfo
        Dim Generator As New RsaKeyPairGenerator()
        Generator.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
        Dim Pair As AsymmetricCipherKeyPair = Generator.GenerateKeyPair()
        Dim Certificate As New X509V3CertificateGenerator()
        Certificate.SetSerialNumber(New Org.BouncyCastle.Math.BigInteger(1, Text.Encoding.ASCII.GetBytes(Number)))
        Dim Subject As New X509Name("CN=EMPRESA DE PRUEBA, O=EMPRESA DE PRUEBA, C=MX")
        Certificate.SetIssuerDN(Subject)
        Certificate.SetSubjectDN(Subject)
        Certificate.SetNotBefore(DateTime.UtcNow.AddDays(-1))
        Certificate.SetNotAfter(DateTime.UtcNow.AddYears(1))
        Certificate.SetPublicKey(Pair.Public)
        Dim Info As New CLS_CertificadoInfo With {.CetificateFile = Path.Combine(Folder, Name & ".cer"), .KeyFile = Path.Combine(Folder, Name & ".key"), .Password = Password}
        File.WriteAllBytes(Info.CetificateFile, Certificate.Generate(New Asn1SignatureFactory("SHA256WithRSA", Pair.Private)).GetEncoded())
        Dim Salt(7) As Byte
        Call New SecureRandom().NextBytes(Salt)
        File.WriteAllBytes(Info.KeyFile, PrivateKeyFactory.EncryptKey("PBEWithSHAAnd3-KeyTripleDES-CBC", Password.ToCharArray(), Salt, 2048, If(Signer, Pair).Private))
        Return Info
    End Function

    <Fact>
    Public Sub AnImportedCsdIsRestoredAndSealsACfdi33()
        Dim Certificates As New CLS_CertificadoBAL With {.ConnectionString = Project.ConnectionString, .TempPath = Folder}
        Dim Imported As CLS_CertificadoInfo = Certificates.ProcessCertificatePrivateFile(WriteCsd("csd"))
        Certificates.Save(Imported)

        Dim Active As CLS_CertificadoInfo = Certificates.GetCertificadoActivo(DateTime.Now)
        Assert.Equal(Number, Active.SerialNumber)
        Dim KeyFile As String = Certificates.RestoreCertificadoFileFromDb(Active)
        Dim Tax As New CFDLib.Entities.Cfd33.Traslado With {.Base = 100D, .Impuesto = "002", .TipoFactor = "Tasa", .TasaOCuota = 0.16D, .Importe = 16D}
        Dim Comprobante As New CFDLib.Entities.Cfd33.Comprobante With {
            .Version = "3.3", .Fecha = DateTime.Now.AddMinutes(-1), .FormaPago = "01", .SubTotal = 100D, .Moneda = "MXN", .Total = 116D, .TipoDeComprobante = "I", .MetodoPago = "PUE", .LugarExpedicion = "06600",
            .Emisor = New CFDLib.Entities.Cfd33.Emisor With {.Rfc = "AAA010101AAA", .Nombre = "EMPRESA DE PRUEBA", .RegimenFiscal = "601"},
            .Receptor = New CFDLib.Entities.Cfd33.Receptor With {.Rfc = "XAXX010101000", .Nombre = "PUBLICO EN GENERAL", .UsoCFDI = "G03"},
            .Conceptos = New CFDLib.Entities.Cfd33.Conceptos With {.Concepto = New List(Of CFDLib.Entities.Cfd33.Concepto) From {New CFDLib.Entities.Cfd33.Concepto With {
                .ClaveProdServ = "01010101", .Cantidad = 1D, .ClaveUnidad = "H87", .Descripcion = "Producto de prueba", .ValorUnitario = 100D, .Importe = 100D,
                .Impuestos = New CFDLib.Entities.Cfd33.Impuestos With {.Traslados = New CFDLib.Entities.Cfd33.Traslados With {.Traslado = New List(Of CFDLib.Entities.Cfd33.Traslado) From {Tax}}}}}},
            .Impuestos = New CFDLib.Entities.Cfd33.Impuestos With {.TotalImpuestosTraslados = 16D, .Traslados = New CFDLib.Entities.Cfd33.Traslados With {.Traslado = New List(Of CFDLib.Entities.Cfd33.Traslado) From {
                New CFDLib.Entities.Cfd33.Traslado With {.Impuesto = "002", .TipoFactor = "Tasa", .TasaOCuota = 0.16D, .Importe = 16D}}}},
            .Complemento = New CFDLib.Entities.Cfd33.Complemento()}

        Dim Cfd As CFDLib.Entities.CfdEntity = New CFDLib.CFD33().GeneraFacturaEx(
            New CFDLib.Entities.CertificadoEntity With {.SerialNumber = Active.SerialNumber, .Data = Active.Data, .PrivateKeyLength = Active.PrivateKeyLength, .Active = True},
            New CFDLib.Entities.FoliosEntity With {.Serie = "A", .NextFolio = 15}, Comprobante, KeyFile, Path.Combine(Folder, "cfdi.xml"),
            New CFDLib.Entities.ConfiguracionEntity With {.SellarComprobante = True, .CantidadDecimalesEnCFD = 2}, True)

        Dim PublicKey = CType(New Security.Cryptography.X509Certificates.X509Certificate2(Imported.CetificateFile).PublicKey.Key, Security.Cryptography.RSACryptoServiceProvider)
        Assert.True(PublicKey.VerifyData(Text.Encoding.UTF8.GetBytes(Cfd.CadenaOriginal), New Security.Cryptography.SHA256CryptoServiceProvider(), Convert.FromBase64String(Cfd.Sello)))
    End Sub

    <Fact>
    Public Sub AKeyThatIsNotTheCertificatesIsRefused()
        Dim Generator As New RsaKeyPairGenerator()
        Generator.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
        Dim Certificates As New CLS_CertificadoBAL With {.ConnectionString = Project.ConnectionString, .TempPath = Folder}

        Dim Refused As Exception = Assert.ThrowsAny(Of Exception)(Function() Certificates.ProcessCertificatePrivateFile(WriteCsd("other", Generator.GenerateKeyPair())))
        Assert.Contains("no es una llave privada valida", Refused.Message)
    End Sub
End Class
