''' <summary>
''' Passes a change-capture record straight to a new CLS_CapturaCambioV33DAO.
''' </summary>
Public Class CLS_CapturaCambioV33BAL

    Public Function SendInfo(CapturaInfo As CLS_CapturaCambioV33INFO) As Boolean
        Dim CambioDAO As New CLS_CapturaCambioV33DAO
        Return CambioDAO.SendInfo(CapturaInfo)

    End Function
End Class
