' The jobs share the programs' global configuration (LORVAVEX.EVRERA.GLOBAL), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Guardata.exe &lt;login&gt; &lt;password&gt; CHKAUTO, as the satellite installer of its host starts it: Guardata's
''' installer (CLS_Guardata's book structure) runs on the project and tells the host its progress or its error.
''' On a checked project it makes Guardata's books, then tells the error of its report scripts, hidden strings (README).
''' </summary>
Public Class ProgramTests

    ' Where the build put it (CodeBase), not the test host's shadow copy, which lacks the libraries it loads later.
    Private Shared ReadOnly Program As String = New Uri(GetType(LORVAVEX.MINETRA.Satelites.Guardata.Classes.CLS_MenuOption).Assembly.CodeBase).LocalPath

    ''' <summary>Runs Guardata.exe admin admin CHKAUTO on the pipe CLS_MenuOption names.</summary>
    Private Shared Function RunChkAuto(ByVal Program As String) As String
        Return SatelliteProgram.RunChkAuto(Program, "ConnectionServer")
    End Function

    <Fact>
    Public Sub CHKAUTO_tells_its_host_the_error_of_a_project_without_the_book_catalogue()
        Using StandIn As New SqlServerStandIn()
            WriteConfig(StandIn, Program)
            Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")), Drop As New Data.SqlClient.SqlCommand("DROP TABLE CONF_BLOQ", Connection)
                Connection.Open()
                Drop.ExecuteNonQuery()
            End Using
            Assert.StartsWith("[ERROR]:", RunChkAuto(Program))
        End Using
    End Sub

    ''' <summary>The master book that Guardata's own code reads (gMaestra), made by its installer.</summary>
    <Fact>
    Public Sub CHKAUTO_makes_Guardatas_master_book()
        Using StandIn As New SqlServerStandIn()
            WriteConfig(StandIn, Program)
            RunChkAuto(Program)
            Using Connection As New Data.SqlClient.SqlConnection(StandIn.ConnectionString("System")), Count As New Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM CONF_BLOQ WHERE Name = 'gMaestra'", Connection)
                Connection.Open()
                Assert.Equal(1, CInt(Count.ExecuteScalar()))
            End Using
        End Using
    End Sub

End Class
