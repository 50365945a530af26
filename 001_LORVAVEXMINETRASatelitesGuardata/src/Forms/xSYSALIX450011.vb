Namespace Forms
''' <summary>
''' The XML import of the main window's "Importar xml" (option GJZ): the import of xSYSALIX450010
''' from the configured database, started by itself when IsAutomatic. Multiempresa, the mode for
''' several companies that GJZ's second parameter sets, has no further code in the repository.
''' </summary>
Public Class xSYSALIX450011
    Inherits xSYSALIX450010

    Public Property Multiempresa As Boolean

    Public Sub New()
        Name = "xSYSALIX450011"
    End Sub

End Class
End Namespace
