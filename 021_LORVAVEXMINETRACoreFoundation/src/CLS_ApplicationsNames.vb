''' <summary>Names under which the applications register their buttons and menu entries.</summary>
Public Class CLS_ApplicationsNames
    ''' <summary>The internal books of the black-list module.</summary>
    Public Const sEBookLN As String = "eBookLN"
End Class
