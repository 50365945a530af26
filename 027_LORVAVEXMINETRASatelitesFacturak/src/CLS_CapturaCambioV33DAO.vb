' Sends a change-capture record to the remote license web service. SendInfo joins the record's
' fields into one string, attaches a SOAP authentication header built from the two credential
' fields, and reports success when the service returns a positive number. Any failure is written
' to the console and rethrown with a Spanish message.
Imports LORVAVEX.EVRERA.BusinessLayer

Public Class CLS_CapturaCambioV33DAO
    ''' <summary>
    ''' Each value is decrypted with AES256_Decrypt and then passed through CLS_Encryption.Encrypt,
    ''' so the header carries the Encrypt form; both run once per DAO instance.
    ''' </summary>
    Private m_User As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USER_PLACEHOLDER"))
    Private m_Pass As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD_PLACEHOLDER"))

    Public Function SendInfo(CapturaInfo As CLS_CapturaCambioV33INFO) As Boolean
        Try
            Dim sqlCmd As String = String.Empty

            ' Fields are appended in this fixed order with no separator, and only Mensaje is
            ' quoted, with inner single quotes doubled: a message It's becomes 'It''s'.
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.Usuario)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.RFC)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.Nombre)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.NombreContacto)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.Telefono)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.Correo)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.Distribuidor)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.IdLicencia)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.Licencia)
            sqlCmd = String.Format("{0}{1}", sqlCmd, CapturaInfo.IdProyecto)
            sqlCmd = String.Format("{0}'{1}'", sqlCmd, Replace(CapturaInfo.Mensaje, "'", "''"))

            Dim service As New LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service
            service.AuthSoapHdValue = New LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd With {.UserName = m_User, .Password = m_Pass}
            Dim result = service.SaveInfoCambioCFDI33(sqlCmd)

            ' Zero or a negative result counts as failure.
            If result > 0 Then
                Return True
            Else
                Return False

            End If

        Catch ex As Exception
            ' The rethrown exception carries only the message text, not the original exception
            ' object.
            Dim fullmsg As String = String.Format("Error al guardar la información: {0}", ex.Message)
            Console.WriteLine(fullmsg)
            Throw New Exception(fullmsg)
        End Try
    End Function

End Class
