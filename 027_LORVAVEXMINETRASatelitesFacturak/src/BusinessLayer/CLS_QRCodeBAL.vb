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

        Public Sub AlterTableFieldQRCode()
            dq.AlterTableFieldQRCode()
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

    End Class

End Namespace
