Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.X509
Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The company's CSD as the certificates' catalogue imports it: a certificate (.cer) and its
''' password-protected key (.key), made here.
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
    Public Sub AKeyThatIsNotTheCertificatesIsRefused()
        Dim Generator As New RsaKeyPairGenerator()
        Generator.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
        Dim Certificates As New CLS_CertificadoBAL With {.ConnectionString = Project.ConnectionString, .TempPath = Folder}

        Dim Refused As Exception = Assert.ThrowsAny(Of Exception)(Function() Certificates.ProcessCertificatePrivateFile(WriteCsd("other", Generator.GenerateKeyPair())))
        Assert.Contains("no es una llave privada valida", Refused.Message)
    End Sub

    ''' <summary>
    ''' The installer's database check (twice) makes the certificates' book with its columns, its
    ''' table change passes, and an imported CSD is stored and read back.
    ''' </summary>
    <Fact>
    Public Sub TheInstallersCertificatesBookStoresAnImportedCsd()
        For Run As Integer = 1 To 2
            MOD_Funciones.VerifyDataBase()
        Next
        Dim Certificates As New CLS_CertificadoBAL With {.ConnectionString = Project.ConnectionString, .TempPath = Folder}
        Certificates.AlterTableCertificateTable()
        Dim Csd As CLS_CertificadoInfo = Certificates.ProcessCertificatePrivateFile(WriteCsd("csd"))

        Dim Stored As CLS_CertificadoInfo = Certificates.GetCertificado(Certificates.Save(Csd))
        Assert.Equal(Csd.SerialNumber, Stored.SerialNumber)
        Assert.Equal(File.ReadAllBytes(Csd.CetificateFile), Stored.CetificateFileBytes)
        Assert.Equal(Csd.KeyFileBytes, Stored.KeyFileBytes)
        Assert.Equal(1, Certificates.GetCertificadosTable().Rows.Count)
    End Sub
End Class
