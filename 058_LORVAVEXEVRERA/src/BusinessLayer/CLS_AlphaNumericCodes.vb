' Generates successor codes for short alphanumeric identifiers. GetNextCode36 treats a code as a
' base-36 number over 0-9 and A-Z. It checks the code first with ValidateCode and ValidateChar,
' then adds one with carry, using DigitFromChar and CharFromDigit to map characters to and from
' values 0-35. GetNextLetter is a separate increment that works on raw character codes and wraps
' both Z and 9 to A.
Option Strict On
Option Explicit On

Namespace BusinessLayer
Public Class CLS_AlphaNumericCodes
    ''' <summary>
    ''' Increments a code of 0-9 and A-Z from the rightmost position, carrying left. For example,
    ''' "A9" gives "AA" and "0Z" gives "10".
    ''' </summary>
    Public Shared Function GetNextCode36(ActualCode As String) As String
        Dim nextCode As String = String.Empty

        ' This must run before the loop. It rejects codes longer than four characters, the value
        ' ZZZZ, and any character outside 0-9 and uppercase A-Z, so DigitFromChar only sees valid
        ' input. An empty code passes and yields an empty result.
        ValidateCode(ActualCode)

        For i As Integer = ActualCode.Length - 1 To 0 Step -1
            Dim newDigit As Integer = DigitFromChar(ActualCode(i)) + 1

            ' A Z (35) plus one overflows, so it becomes 0 and the loop moves left to carry. If
            ' the leftmost position overflows, a new leading 1 is added, so Z gives 10 and ZZ
            ' gives 100.
            If newDigit >= 36 Then
                'retornar a cero y pasar a la izquierda como overflow
                If i = 0 Then
                    'agregar posicion si se es recorre a la izquierda
                    nextCode = "10" + nextCode
                Else
                    nextCode = "0" + nextCode
                End If
            Else
                ' With no carry left, the incremented digit goes in front of the zeros already
                ' built and the untouched prefix is reattached. For B3Z, the Z gives 0, then 3+1
                ' gives 40, and the prefix B makes B40.
                nextCode = CharFromDigit(newDigit) & nextCode
                nextCode = ActualCode.Substring(0, i) + nextCode
                Exit For
            End If
        Next

        Return nextCode
    End Function

#Disable Warning BC42105
#Disable Warning BC42106
#Disable Warning BC42107
    Public Shared Function GetNextLetter(Letter As String) As String
        Dim tmpchar As String
        Dim iLength As Long = Len(Letter)

        'Rutina con recursividad hacia la izquierda
        For iPos As Long = iLength To 0 Step -1
            ' Positions are 1-based for Mid and Left, so reaching 0 means every character carried
            ' and a new A is prepended. Z gives AA, and an empty string gives A.
            If iPos = 0 Then
                Letter = "A" + Letter
                Exit For
            Else
                tmpchar = Mid(Letter, CInt(iPos), 1)
                ' Z and 9 both wrap to A and carry left, so this is not base 36: 9 gives AA and A9
                ' gives BA. Any other character steps to the next character code, such as 8 to 9.
                If tmpchar = "Z" OrElse tmpchar = "9" Then
                    Letter = Left(Letter, CInt(iPos - 1)) + "A" + Mid(Letter, CInt(iPos + 1), CInt(iLength))
                Else
                    'Si es correcto para caracteres
                    'e incluso para cadenas de numeros discretos
                    Letter = Left(Letter, CInt(iPos - 1)) + CChar(Chr(Asc(tmpchar) + 1)) + Mid(Letter, CInt(iPos + 1), CInt(iLength))
                    Exit For
                End If
            End If
        Next

        Return Letter
    End Function
#Enable Warning BC42105
#Enable Warning BC42106
#Enable Warning BC42107

    Private Shared Function DigitFromChar(c As Char) As Integer
        Dim result As Integer
        Dim iASC As Integer

        iASC = Asc(c)
        ' Letters map to 10-35 (code 65 minus 55 is 10), and anything else is treated as a digit
        ' from codes 48-57.
        If iASC >= 65 And iASC <= 90 Then
            result = iASC - 55
        Else
            result = iASC - 48
        End If

        Return result
    End Function

    Private Shared Function CharFromDigit(i As Integer) As Char
        Dim result As Char
        ' This is the inverse of DigitFromChar: 0-9 become digit characters and 10-35 become A-Z.
        If i >= 0 And i <= 9 Then
            result = Chr(i + 48)
        Else
            result = Chr(i + 55)
        End If

        Return result
    End Function

    Private Shared Sub ValidateChar(c As Char)
        Dim iASC As Integer

        iASC = Asc(c)
        ' Only uppercase A-Z and 0-9 pass; lowercase letters and punctuation throw.
        If (iASC >= 65 And iASC <= 90 Or iASC >= 48 And iASC <= 57) = False Then
            Throw New Exception("El caracter " + CStr(c))
        End If
    End Sub

    Private Shared Sub ValidateCode(RichCode As String)
        If RichCode.Length > 4 Then
            Throw New Exception("El código no puede contener mas de 4 caracteres (1.5 millones de compañias -> 36^4 -> 1,679,616).")
        End If

        ' ZZZZ has no four-character successor, so it is refused instead of letting GetNextCode36
        ' grow it to five characters.
        If RichCode.Equals("ZZZZ") Then Throw New Exception("No se pueden crear mas de 1679615 Compañias. Se necesita ampliar el tamaño del código.")

        'validar cada caracter
        For i As Integer = 0 To RichCode.Length - 1
            ValidateChar(RichCode(i))
        Next
    End Sub
End Class
End Namespace
