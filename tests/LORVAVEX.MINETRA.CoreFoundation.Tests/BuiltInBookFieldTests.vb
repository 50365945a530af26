Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

''' <summary>The built-in books' fields as the engine checks what the user types into them.</summary>
Public Class BuiltInBookFieldTests

    ''' <summary>The certification book's folio key takes a folio number, not a date.</summary>
    <Fact>
    Public Sub TheCertificationBooksFolioKeyTakesAFolio()
        Dim Folio As CLS_Template_Fields = CLS_RH_CERTIFICACIONES.GetTemplateFieldStruct().GetArray().Single(Function(f) f.FieldName = "Folio_FK")
        Assert.Equal(String.Empty, Folio.dataIsValid("1520"))
    End Sub

End Class
