''' <summary>
''' An operation type (row of eFact_TipoOperacion): its description and the CFD type it issues.
''' </summary>
Public Class CLS_TipoOperacionInfo
End Class
