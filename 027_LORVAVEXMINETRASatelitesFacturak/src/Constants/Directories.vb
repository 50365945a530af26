''' <summary>
''' Paths of the SAT certificate files; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Directories
    Public Const CertFacturakSAT As String = "CertFacturakSAT"
    Public Const CertificadosSATtxtFilePath As String = "CertificadosSATtxtFilePath"
    Public Const CertificadosSATtxtFilePath_ANSI As String = "CertificadosSATtxtFilePath_ANSI"
End Class
