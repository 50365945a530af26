''' <summary>
''' Columns of the received-CFD import table; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_ImportCFDXMLFields
    Public Const _ComprobanteSerie As String = "ComprobanteSerie"
    Public Const _HoraLiberacion As String = "HoraLiberacion"
    Public Const _Inserted As String = "Inserted"
    Public Const _IsValid As String = "IsValid"
    Public Const _Name As String = "Name"
    Public Const _NewPathXmlSource As String = "NewPathXmlSource"
    Public Const _NewPathXmlTarget As String = "NewPathXmlTarget"
    Public Const _OmitirFactura As String = "OmitirFactura"
    Public Const _Position As String = "Position"
    Public Const _SubTipoCFD As String = "SubTipoCFD"
End Class
