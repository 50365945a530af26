Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the CFDI use catalogue: each call is handed on to CLS_CFDIUsoCfdiDAL.
    ''' </summary>
    Public Class CLS_CFDIUsoCfdiBAL

        Private dq As New CLS_CFDIUsoCfdiDAL

    End Class

End Namespace
