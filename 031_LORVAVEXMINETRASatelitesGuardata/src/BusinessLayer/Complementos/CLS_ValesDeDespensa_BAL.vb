Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business side of the food-voucher complements of imported receipts: each call is handed on to
    ''' CLS_ValesDeDespensa_DAL. The first commit lacks this class; written from the Guardata program's imports.
    ''' </summary>
    Public Class CLS_ValesDeDespensa_BAL
        Private ReadOnly dq As New CLS_ValesDeDespensa_DAL

        ''' <summary>Inserts the complement (with its lines) when it has no Id, else updates it; returns its Id.</summary>
        Public Function Save(ByVal ValesDeDespensaInfo As CLS_ValesDeDespensa_Info) As Integer
            If ValesDeDespensaInfo.Id > 0 Then
                dq.Update(ValesDeDespensaInfo)
                Return ValesDeDespensaInfo.Id
            End If
            Return dq.Insert(ValesDeDespensaInfo)
        End Function
    End Class
End Namespace
