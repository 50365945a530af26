Namespace BusinessLayer.CatalogoSAT
    ''' <summary>The SAT's catalogue of localities (c_Localidad, keyed within their state) as a book.</summary>
    Public Class CLS_LocalidadBAL
        Inherits CLS_CatalogoSATBAL

        Public Overrides ReadOnly Property BookName As String = "c_Localidad"
        Protected Overrides ReadOnly Property Description As String = "Localidades SAT"
        Protected Overrides ReadOnly Property Fields As (Name As String, Caption As String, Length As Integer)() = {
            ("c_Localidad", "Localidad", 2), ("c_Estado", "Estado", 3), ("Descripcion", "Descripción", 150)}
    End Class
End Namespace
