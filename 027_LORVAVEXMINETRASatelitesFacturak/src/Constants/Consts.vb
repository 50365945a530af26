''' <summary>
''' The licence expiry's column and date format; the first commit lacks their declarations: the column holds its own name, the format is day/month/year as the name says.
''' </summary>
Public NotInheritable Class Consts
    Public Const GetRootName As String = "GetRootName"
    Public Const fmedmy As String = "dd/MM/yyyy"
End Class
