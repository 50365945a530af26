Partial Public Class CLS_OperacionBAL

    ''' <summary>
    ''' Records the operation as it stands before it is sealed: issuer, series, folio range and the
    ''' operation's key data, written to the program's trace.
    ''' </summary>
    Private Sub SaveOperacionOriginal(ByVal RfcEmisor As String, ByVal Serie As String, ByVal Folios As CFDLib.Entities.FoliosEntity, ByVal OperacionInfo As CLS_OperacionInfo)
        System.Diagnostics.Trace.TraceInformation("Operación original: RFC {0}, serie {1}, folio {2}, id {3}, receptor {4}, total {5}",
                                                  RfcEmisor, Serie, Folios.NextFolio, OperacionInfo.Id, OperacionInfo.Receptor.Rfc, OperacionInfo.TotalImporte)
    End Sub

End Class
