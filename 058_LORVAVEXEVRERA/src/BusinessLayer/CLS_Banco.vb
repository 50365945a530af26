' Bank helpers that check the verification digit of an 18-character CLABE account and mask a card
' number for display. EsDigitoVerificadorClabeCorrecto compares the last character with the digit
' computed by DigitoVerificadorClabeRGSP. Both reject a missing array, or one not 18 long, with
' ArgumentException.
Option Strict On
Option Explicit On

Namespace BusinessLayer
Public Class CLS_Banco

    Public Function EsDigitoVerificadorClabeCorrecto(CuentaClabe() As Char) As Boolean
        If CuentaClabe Is Nothing OrElse CuentaClabe.Length <> 18 Then
            Throw New ArgumentException(String.Format("La Cuenta Clabe {0}, debe ser un arreglo de 18 digitos", New String(CuentaClabe)))
        End If
        Return Val(CuentaClabe(17)) = DigitoVerificadorClabeRGSP(CuentaClabe)
    End Function

    Public Function DigitoVerificadorClabeRGSP(CuentaClabe() As Char) As Integer
        If CuentaClabe Is Nothing OrElse CuentaClabe.Length <> 18 Then
            Throw New ArgumentException(String.Format("La Cuenta Clabe {0}, debe ser un arreglo de 18 digitos", New String(CuentaClabe)))
        End If
        ' Weights 3, 7, 1 repeat across positions; only the first 17 are used because position 17
        ' holds the check digit.
        Dim DV_CLABE_T1 As Char() = "371371371371371371".ToCharArray
        Dim CC_CLABE_T1() As Char
        ReDim CC_CLABE_T1(17)
        For intX As Integer = 0 To 17 - 1
            Dim s As Integer = Val(CuentaClabe(intX)) * Val(DV_CLABE_T1(intX))
            ' Only the last digit of each product is kept, so 8 times 7 = 56 keeps 6.
            CC_CLABE_T1(intX) = CChar(Right(s.ToString(), 1))
        Next
        Dim suma As Integer = 0
        For j As Integer = 0 To 17 - 1
            suma += Val(CC_CLABE_T1(j))
        Next
        ' The check digit is what brings that sum up to a multiple of 10, so it is always 0 to 9.
        Return (10 - suma Mod 10) Mod 10
    End Function

    Public Function HideCreditCardDigits(CreditCardNumber As String) As String
        Dim CreditCardHidden = CreditCardNumber
        If Not String.IsNullOrEmpty(CreditCardNumber) Then
            If CreditCardNumber.Length >= 4 Then
                ' Keeps the last four characters and pads with asterisks back to full length, so
                ' 16 characters ending 3456 give twelve asterisks then 3456. Input that is null,
                ' empty or shorter than four is returned unchanged.
                CreditCardHidden = CreditCardNumber.Substring(CreditCardNumber.Length - 4).PadLeft(CreditCardNumber.Length, "*"c)
            End If
        End If
        Return CreditCardHidden
    End Function
End Class
End Namespace
