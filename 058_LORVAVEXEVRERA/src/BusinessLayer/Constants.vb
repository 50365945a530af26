Namespace BusinessLayer
    ''' <summary>Names shared by the programs: the event log the series interfaces write to.</summary>
    Public NotInheritable Class Constants
        Public Const CONASERIES As String = "CONASERIES"
    End Class
End Namespace
