''' <summary>Column names shared by the catalogue tables.</summary>
Public NotInheritable Class CLS_BaseConstants

    Public Const STR_FLD_CODIGO As String = "Codigo"

End Class
