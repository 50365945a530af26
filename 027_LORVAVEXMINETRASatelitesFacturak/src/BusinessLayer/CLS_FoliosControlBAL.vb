Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Linq
Imports System.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the folio control of the series: each call is handed on to CLS_FoliosControlDAO.
    ''' </summary>
    Public Class CLS_FoliosControlBAL

        Private dq As New CLS_FoliosControlDAO

        Public Function GetEntityObject() As CLS_FoliosControlInfo
            Return dq.GetEntityObject()
        End Function

        Public Function GetFoliosControl(Transaction As CLS_SqlCommandWithTransaction) As CLS_FoliosControlInfo
            Return dq.GetFoliosControl(Transaction)
        End Function

        Public Function SetFoliosControl() As CLS_FoliosControlInfo
            Return dq.SetFoliosControl()
        End Function

    End Class

End Namespace
