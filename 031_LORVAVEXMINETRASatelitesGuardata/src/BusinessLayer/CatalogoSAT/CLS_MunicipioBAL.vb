Namespace BusinessLayer.CatalogoSAT
    ''' <summary>The SAT's catalogue of municipalities (c_Municipio, keyed within their state) as a book.</summary>
    Public Class CLS_MunicipioBAL
        Inherits CLS_CatalogoSATBAL

        Public Overrides ReadOnly Property BookName As String = "c_Municipio"
        Protected Overrides ReadOnly Property Description As String = "Municipios SAT"
        Protected Overrides ReadOnly Property Fields As (Name As String, Caption As String, Length As Integer)() = {
            ("c_Municipio", "Municipio", 3), ("c_Estado", "Estado", 3), ("Descripcion", "Descripción", 150)}
    End Class
End Namespace
