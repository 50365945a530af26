''' <summary>
''' The countries' codes and the units of measure that the foreign-trade catalogue books load
''' (records split by "|"). The first commit holds no such data: each is a blank placeholder, so
''' seeding those books from here stops at the first record (README).
''' </summary>
Public NotInheritable Class Utilerias
    Public Shared Function GetCodigos() As String
        Return String.Empty
    End Function
    Public Shared Function GetMedidas() As String
        Return String.Empty
    End Function
End Class
