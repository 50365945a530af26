''' <summary>The satellites the Guardata reports tell apart (the satellite numbered 1 reads its own copy of the tables).</summary>
Public NotInheritable Class MinetraEnum
    Public Enum MinetraSatellites
        minetra = 1
    End Enum
End Class
