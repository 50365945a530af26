Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace BusinessLayer
    ''' <summary>
    ''' Symmetric encryption of the texts the programs store: configuration files, connection
    ''' values and passwords. Both pairs give Base64 text made of an IV, the AES-256-CBC cipher text
    ''' and an HMAC-SHA256 tag over both, so a text that was not written by this class is
    ''' recognised instead of being decrypted into noise. The IV is taken from a hash of the plain
    ''' text, so the same text always gives the same cipher text: stored passwords are compared in
    ''' SQL with the encryption of the typed one.
    ''' </summary>
    Public NotInheritable Class CLS_Encryption

        Private Const IvLength As Integer = 16
        Private Const TagLength As Integer = 32

        ''' <summary>
        ''' Whole documents and passwords (the configuration files, Codifica_).
        ''' </summary>
        Private Shared ReadOnly DocumentKeys As Byte()() = DeriveKeys("LORVAVEX.EVRERA.AES256")
        ''' <summary>
        ''' Single values inside the documents and the tables.
        ''' </summary>
        Private Shared ReadOnly ValueKeys As Byte()() = DeriveKeys("LORVAVEX.EVRERA.Value")

        Private Sub New()
        End Sub

        Public Shared Function AES256_Encrypt(ByVal PlainText As String) As String
            Return EncryptText(PlainText, DocumentKeys)
        End Function

        ''' <summary>
        ''' A text that this class did not write (such as a literal encrypted with another key)
        ''' gives String.Empty, so a default that cannot be read leaves the value empty instead of
        ''' stopping the caller.
        ''' </summary>
        Public Shared Function AES256_Decrypt(ByVal CipherText As String) As String
            Try
                Return DecryptText(CipherText, DocumentKeys)
            Catch ex As CryptographicException
                Return String.Empty
            End Try
        End Function

        Public Shared Function Encrypt(ByVal PlainText As String) As String
            Return EncryptText(PlainText, ValueKeys)
        End Function

        ''' <summary>
        ''' Throws CryptographicException for a text that this class did not write; an empty text
        ''' gives an empty text.
        ''' </summary>
        Public Shared Function Decrypt(ByVal CipherText As String) As String
            Return DecryptText(CipherText, ValueKeys)
        End Function

        Private Shared Function DeriveKeys(ByVal Purpose As String) As Byte()()
            Using Derive As New Rfc2898DeriveBytes(Purpose, Encoding.UTF8.GetBytes("LORVAVEX.EVRERA"), 1000)
                Return New Byte()() {Derive.GetBytes(32), Derive.GetBytes(32)}
            End Using
        End Function

        Private Shared Function EncryptText(ByVal PlainText As String, ByVal Keys As Byte()()) As String
            Dim Data As Byte() = Encoding.UTF8.GetBytes(If(PlainText, String.Empty))
            Using Aes As Aes = Aes.Create()
                Aes.Key = Keys(0)
                Using Hmac As New HMACSHA256(Keys(1))
                    Aes.IV = Hmac.ComputeHash(Data).Take(IvLength).ToArray()
                End Using
                Using Output As New MemoryStream
                    Output.Write(Aes.IV, 0, IvLength)
                    Using Encryptor As ICryptoTransform = Aes.CreateEncryptor(), Crypto As New CryptoStream(Output, Encryptor, CryptoStreamMode.Write)
                        Crypto.Write(Data, 0, Data.Length)
                        Crypto.FlushFinalBlock()
                        Dim Body As Byte() = Output.ToArray()
                        Using Hmac As New HMACSHA256(Keys(1))
                            Dim Tag As Byte() = Hmac.ComputeHash(Body)
                            Return Convert.ToBase64String(Body.Concat(Tag).ToArray())
                        End Using
                    End Using
                End Using
            End Using
        End Function

        Private Shared Function DecryptText(ByVal CipherText As String, ByVal Keys As Byte()()) As String
            If String.IsNullOrEmpty(CipherText) Then Return String.Empty
            Dim Data As Byte()
            Try
                Data = Convert.FromBase64String(CipherText.Trim)
            Catch ex As FormatException
                Throw New CryptographicException("El texto no está cifrado.", ex)
            End Try
            If Data.Length < IvLength + 16 + TagLength Then Throw New CryptographicException("El texto no está cifrado.")
            Dim Body As Byte() = Data.Take(Data.Length - TagLength).ToArray()
            Using Hmac As New HMACSHA256(Keys(1))
                If Not Hmac.ComputeHash(Body).SequenceEqual(Data.Skip(Body.Length)) Then
                    Throw New CryptographicException("El texto no fue cifrado con esta clave.")
                End If
            End Using
            Using Aes As Aes = Aes.Create()
                Aes.Key = Keys(0)
                Aes.IV = Body.Take(IvLength).ToArray()
                Using Decryptor As ICryptoTransform = Aes.CreateDecryptor()
                    Dim Plain As Byte() = Decryptor.TransformFinalBlock(Body, IvLength, Body.Length - IvLength)
                    Return Encoding.UTF8.GetString(Plain)
                End Using
            End Using
        End Function

    End Class
End Namespace
