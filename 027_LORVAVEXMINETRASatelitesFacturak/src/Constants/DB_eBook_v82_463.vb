''' <summary>
''' Names of the signatures' books and fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class DB_eBook_v82_463
    Public NotInheritable Class Campos
        Public Const USUARIO As String = "USUARIO"
    End Class
    Public NotInheritable Class Singular
        Public Const Firma As String = "Firma"
        Public Const HistoricoCFD As String = "HistoricoCFD"
        Public Const HistoricoEFOS As String = "HistoricoEFOS"
        Public Const HistoricoFirmas As String = "HistoricoFirmas"
        Public Const HistoricoFISC As String = "HistoricoFISC"
    End Class
End Class
