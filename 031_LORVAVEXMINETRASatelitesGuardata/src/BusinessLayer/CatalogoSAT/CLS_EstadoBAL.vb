Namespace BusinessLayer.CatalogoSAT
    ''' <summary>The SAT's catalogue of states (c_Estado) as a book.</summary>
    Public Class CLS_EstadoBAL
        Inherits CLS_CatalogoSATBAL

        Public Overrides ReadOnly Property BookName As String = "c_Estado"
        Protected Overrides ReadOnly Property Description As String = "Estados SAT"
        Protected Overrides ReadOnly Property Fields As (Name As String, Caption As String, Length As Integer)() = {
            ("c_Estado", "Estado", 3), ("c_Pais", "País", 3), ("Descripcion", "Descripción", 150)}
    End Class
End Namespace
