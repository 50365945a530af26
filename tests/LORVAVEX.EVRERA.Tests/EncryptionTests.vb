Imports LORVAVEX.EVRERA

''' <summary>
''' The password encoding that the sign-in compares in SQL.
''' </summary>
Public Class EncryptionTests
    <Fact>
    Public Sub PasswordsEncodeTheSameWayEveryTimeAndDecodeInBothForms()
        ' ExistUsuario_ compares the stored code with the code of the typed password in SQL.
        Assert.Equal(Funciones.Codifica_("clave1"), Funciones.Codifica_("clave1"))
        Assert.Equal("clave1", Funciones.Decodifica_(Funciones.Codifica_("clave1")))
        Assert.Equal("clave1", Funciones.Decodifica_(Funciones.Codifica_("clave1", True)))
    End Sub
End Class
