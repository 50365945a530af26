Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the addenda types: each call is handed on to CLS_AddendaTypeDAO.
    ''' </summary>
    Public Class CLS_AddendaTypeBAL

        Private dq As New CLS_AddendaTypeDAO

    End Class

End Namespace
