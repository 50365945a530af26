Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Components
    ''' <summary>
    ''' AES-256 of the values kept in the project tables (connection data of each project). It
    ''' writes and reads the same text as CLS_Encryption.AES256_Encrypt/AES256_Decrypt.
    ''' </summary>
    Public NotInheritable Class CLS_AES
        Private Sub New()
        End Sub

        Public Shared Function Encrypt(ByVal PlainText As String) As String
            Return CLS_Encryption.AES256_Encrypt(PlainText)
        End Function

        Public Shared Function Decrypt(ByVal CipherText As String) As String
            Return CLS_Encryption.AES256_Decrypt(CipherText)
        End Function
    End Class
End Namespace
