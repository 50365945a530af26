' Reports, as a Boolean, CanceloDocumento from a freshly created CLS_ComprobanteBAL.
Namespace DataLayer.Complementos

    Public Class CLS_InterphasePagosDAL
#Region " Implementation "
        Function GetSeCancelo() As Boolean
            Dim obj As New BusinessLayer.CLS_ComprobanteBAL

            Return CBool(obj.CanceloDocumento)
        End Function
#End Region
    End Class

End Namespace
