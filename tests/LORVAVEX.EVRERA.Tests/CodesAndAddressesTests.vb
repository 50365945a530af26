Imports System.Collections.ObjectModel
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' Company codes, start-up arguments, mail addresses and RFC text as the programs meet them.
''' </summary>
Public Class CodesAndAddressesTests

    <Fact>
    Public Sub CompanyCodesRunThroughZAndGrowOnCarry()
        Assert.Equal("0Z", CLS_AlphaNumericCodes.GetNextCode36("0Y"))
        Assert.Equal("100", CLS_AlphaNumericCodes.GetNextCode36("ZZ"))
    End Sub

    <Fact>
    Public Sub AnArgumentIsFoundByItsOwnName()
        Dim Args As New ReadOnlyCollection(Of String)({"LORVAVEX", "/USR=PASSOS&PASS=p2"})
        Assert.Equal("p2", CLS_ExecutableArguments.ArgumentRequest(Args, CLS_ExecutableArguments.ArgumentNames.PASS))
    End Sub

    <Fact>
    Public Sub AnAddressWithCapitalsIsValid()
        Assert.True(CLS_Email.IsValidEmailAddress("Juan.Perez@Empresa.com.mx"))
    End Sub

    <Fact>
    Public Sub AnRfcWithAnAmpersandIsEscapedForXml()
        Assert.Equal("A&amp;B010101AB1", CLS_Xml.XMLScape("A&B010101AB1"))
    End Sub
End Class
