''' <summary>
''' The foreign-trade catalogues' built-in data (records split by "|", fields by ";") and the
''' module and code prefix of their books. The first commit holds no such data: each catalogue is a
''' blank placeholder, so seeding its book from here stops at the first record (README).
''' </summary>
Public NotInheritable Class Catalogos
    Public Shared Function Estados() As String
        Return String.Empty
    End Function
    Public Shared Function FraccionesArancelarias() As String
        Return String.Empty
    End Function
    Public Shared Function Incoterms() As String
        Return String.Empty
    End Function
    Public Shared Function NombreModulo() As String
        Return NameOf(NombreModulo)
    End Function
    Public Shared Function PrefijoCodigo() As String
        Return NameOf(PrefijoCodigo)
    End Function
End Class
