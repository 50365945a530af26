''' <summary>
''' Titles of the lookup windows.
''' </summary>
Public NotInheritable Class TITULOS

    Private Sub New()
    End Sub

    Public Const TITULO_BUSCAR_SECTOR As String = "Buscar sector"

End Class
