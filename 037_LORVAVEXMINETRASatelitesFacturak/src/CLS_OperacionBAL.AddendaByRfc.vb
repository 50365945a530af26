Option Strict Off

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Partial Public Class CLS_OperacionBAL


#Region "CFD"

    ''' <summary>
    ''' Looks up the addenda by the receptor's RFC and merges it into CfdInfo. Returns the addenda
    ''' that was applied, or Nothing.
    ''' </summary>
    Private Function GetAddendaToCfd(ByVal CfdInfo As CFDLib.Entities.CfdEntity,
                                     ByVal OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
        Dim AddendaToCfd As CLS_AddendaInfo = Nothing
        Try
            Dim AddendaInfo As New CLS_AddendaInfo With {
                .Rfc = OperacionInfo.Receptor.Rfc
            }
            Dim AddendaBAL As New CLS_AddendaBAL With {.ConnectionString = ConnectionString}
            AddendaInfo = AddendaBAL.GetAddenda(AddendaInfo)

            ' CfdInfo is a CfdEntity, so this resolves to the public three-argument overload,
            ' not to this method.
            AddendaToCfd = GetAddendaToCfd(CfdInfo, OperacionInfo, AddendaInfo)

        Catch ex As Exception
            Throw ex
        End Try
        Return AddendaToCfd
    End Function

#End Region

End Class
