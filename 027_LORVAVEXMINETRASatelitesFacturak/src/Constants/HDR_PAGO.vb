''' <summary>
''' Columns of the payments' interface header; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class HDR_PAGO
    Public Const ArchivoTXT As String = "ArchivoTXT"
    Public Const CuentaPago As String = "CuentaPago"
    Public Const Email As String = "Email"
    Public Const esEditable As String = "esEditable"
    Public Const Estatus As String = "Estatus"
    Public Const FechaPago As String = "FechaPago"
    Public Const IdPago As String = "IdPago"
    Public Const NoControl As String = "NoControl"
    Public Const RfcReceptor As String = "RfcReceptor"
    Public Const SctaRfcEmisorCtaOrd As String = "SctaRfcEmisorCtaOrd"
End Class
