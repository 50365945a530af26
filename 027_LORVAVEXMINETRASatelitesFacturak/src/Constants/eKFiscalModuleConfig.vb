''' <summary>
''' Names of the fiscal module configuration; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eKFiscalModuleConfig
    Public Const KFiscalModuleAlias As String = "KFiscalModuleAlias"
End Class
