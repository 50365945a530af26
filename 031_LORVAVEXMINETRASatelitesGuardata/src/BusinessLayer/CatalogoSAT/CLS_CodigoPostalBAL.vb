Namespace BusinessLayer.CatalogoSAT
    ''' <summary>The SAT's catalogue of postal codes (c_CodigoPostal) as a book.</summary>
    Public Class CLS_CodigoPostalBAL
        Inherits CLS_CatalogoSATBAL

        Public Overrides ReadOnly Property BookName As String = "c_CodigoPostal"
        Protected Overrides ReadOnly Property Description As String = "Códigos Postales SAT"
        Protected Overrides ReadOnly Property Fields As (Name As String, Caption As String, Length As Integer)() = {
            ("c_CodigoPostal", "Código postal", 5), ("c_Estado", "Estado", 3), ("c_Municipio", "Municipio", 3), ("c_Localidad", "Localidad", 2)}
    End Class
End Namespace
