Imports System.Security.Cryptography
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' CLS_Encryption and the password encoding built on it.
''' </summary>
Public Class EncryptionTests
    <Fact>
    Public Sub EncryptedTextsDecryptToTheOriginal()
        Dim Text As String = "Data Source=srv;Initial Catalog=Pass;Password=ñandú"
        Assert.Equal(Text, CLS_Encryption.AES256_Decrypt(CLS_Encryption.AES256_Encrypt(Text)))
        Assert.Equal(Text, CLS_Encryption.Decrypt(CLS_Encryption.Encrypt(Text)))
        Assert.NotEqual(Text, CLS_Encryption.Encrypt(Text))
    End Sub

    <Fact>
    Public Sub PasswordsEncodeTheSameWayEveryTimeAndDecodeInBothForms()
        ' ExistUsuario_ compares the stored code with the code of the typed password in SQL.
        Assert.Equal(Funciones.Codifica_("clave1"), Funciones.Codifica_("clave1"))
        Assert.Equal("clave1", Funciones.Decodifica_(Funciones.Codifica_("clave1")))
        Assert.Equal("clave1", Funciones.Decodifica_(Funciones.Codifica_("clave1", True)))
    End Sub

    <Fact>
    Public Sub ForeignTextIsRefused()
        Dim Foreign As String = Convert.ToBase64String(Enumerable.Range(0, 64).Select(Function(i) CByte(i)).ToArray())
        Assert.Equal(String.Empty, CLS_Encryption.AES256_Decrypt(Foreign))
        Assert.Equal(String.Empty, CLS_Encryption.AES256_Decrypt("<ENCRYPTED_LICENSE_CONNECTION_STRING>"))
        Assert.Throws(Of CryptographicException)(Function() CLS_Encryption.Decrypt(Foreign))
        ' A value encrypted for one pair is not readable by the other.
        Assert.Equal(String.Empty, CLS_Encryption.AES256_Decrypt(CLS_Encryption.Encrypt("x")))
    End Sub
End Class
