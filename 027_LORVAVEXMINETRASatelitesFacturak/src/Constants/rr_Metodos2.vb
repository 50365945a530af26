''' <summary>
''' The localities, currencies and municipalities catalogues' built-in data (records split by "|")
''' and the module of their books. The first commit holds no such data: each catalogue is a blank
''' placeholder, so seeding its book from here stops at the first record (README).
''' </summary>
Public NotInheritable Class rr_Metodos2
    Public Shared Function DatosLocalidades() As String
        Return String.Empty
    End Function
    Public Shared Function DatosMonedas() As String
        Return String.Empty
    End Function
    Public Shared Function DatosMunicipios() As String
        Return String.Empty
    End Function
    Public Shared Function NombreModulo() As String
        Return NameOf(NombreModulo)
    End Function
End Class
