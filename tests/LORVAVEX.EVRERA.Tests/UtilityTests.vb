Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Threading
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' The text, number, bank, date and argument helpers of the library.
''' </summary>
Public Class UtilityTests
    <Fact>
    Public Sub RfcCheck()
        Assert.True(CLS_RegEx.IsRFCValid("XAXX010101000"))
        Assert.True(CLS_RegEx.IsRFCValid("ABC010101AB1"))
        Assert.False(CLS_RegEx.IsRFCValid("xaxx010101000"))
        Assert.False(CLS_RegEx.IsRFCValid("XAXX0101010001"))
        Assert.False(CLS_RegEx.IsRFCValidPersonaFisica("ABC010101AB1"))
    End Sub

    <Fact>
    Public Sub NumberToText()
        Assert.Equal("dos millones trescientos cuarenta y cinco mil seiscientos setenta y ocho", CLS_Numeric.Num2Text(2345678))
    End Sub

    <Fact>
    Public Sub NumberToTextRules()
        Assert.Equal("veintiun", CLS_Numeric.Num2Text(21))
        Assert.Equal("cien", CLS_Numeric.Num2Text(100))
        Assert.Equal("mil quinientos", CLS_Numeric.Num2Text(1500))
        Assert.Equal("un millón quinientos mil", CLS_Numeric.Num2Text(1500000))
        Assert.Equal("menos siete", CLS_Numeric.Num2Text(-7))
    End Sub

    <Fact>
    Public Sub ClabeCheckDigit()
        Dim Banco As New CLS_Banco()
        Assert.Equal(1, Banco.DigitoVerificadorClabeRGSP("002010077777777771".ToCharArray()))
        Assert.True(Banco.EsDigitoVerificadorClabeCorrecto("032180000118359719".ToCharArray()))
        Assert.False(Banco.EsDigitoVerificadorClabeCorrecto("032180000118359710".ToCharArray()))
        Assert.Throws(Of ArgumentException)(Function() Banco.EsDigitoVerificadorClabeCorrecto("03218000011835971".ToCharArray()))
        Assert.Equal("************3456", Banco.HideCreditCardDigits("1234567890123456"))
    End Sub

    <Fact>
    Public Sub DateHelpers()
        Dim Previous As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
            Assert.Equal(New Date(2020, 3, 5), CLS_DateTime.ParseExact("5/3/2020"))
            Assert.Equal(New Date(2020, 3, 5), CLS_DateTime.ParseExact("2020-3-5"))
            Assert.Throws(Of FormatException)(Function() CLS_DateTime.ParseExact("marzo"))
            Assert.Equal("Marzo", CLS_DateTime.GetMonthName_ESMX(3))
            Assert.Null(CLS_DateTime.GetMonthName_ESMX(13))
        Finally
            Thread.CurrentThread.CurrentCulture = Previous
        End Try
    End Sub

    <Fact>
    Public Sub CommandLineArguments()
        Dim Args As New ReadOnlyCollection(Of String)({"LORVAVEX", "/USR=u1&PASS=p2"})
        Assert.Equal("p2", CLS_ExecutableArguments.ArgumentRequest(Args, CLS_ExecutableArguments.ArgumentNames.PASS))
        Assert.Equal(String.Empty, CLS_ExecutableArguments.ArgumentRequest(Args, CLS_ExecutableArguments.ArgumentNames.URLDOC))
        Assert.Equal(String.Empty, CLS_ExecutableArguments.ArgumentRequest(New ReadOnlyCollection(Of String)({"USR=u1"}), "USR"))
    End Sub
End Class
