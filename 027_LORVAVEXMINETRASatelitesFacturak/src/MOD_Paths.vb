''' <summary>
''' Files the satellite writes beside its work (the first commit lacks this module; written from its caller).
''' </summary>
Public Module MOD_Paths
    ''' <summary>The log of the received invoices' checks, in the temporary folder.</summary>
    Public ReadOnly Property ReceivedComprobantesLogFile As String
        Get
            Return System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ReceivedComprobantes.log")
        End Get
    End Property
End Module
