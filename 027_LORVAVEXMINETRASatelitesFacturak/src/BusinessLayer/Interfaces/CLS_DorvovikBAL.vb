' Passes a start and end date to CLS_DorvovikDAO and returns its DataTable unchanged, adding no
' logic of its own.
Imports System.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfaces
Public Class CLS_DorvovikBAL
    Private DAO As CLS_DorvovikDAO

    Public Function GetLayoutFromReceived(FechaInicial As Date, FechaFinal As Date) As DataTable
        Try
            ' Each call replaces the field with a fresh instance.
            DAO = New CLS_DorvovikDAO
            Return DAO.GetLayoutFromReceived(FechaInicial, FechaFinal)
        Catch dEx As Exception
            Throw dEx
        End Try
    End Function

End Class
End Namespace
