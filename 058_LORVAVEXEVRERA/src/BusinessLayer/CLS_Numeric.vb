' Numeric helpers: spelling whole numbers as Spanish words, listing format strings with Spanish
' descriptions, filtering digits, and rounding one decimal place at a time. Num2Text works by
' recursion, splitting a value at tens, hundreds, thousands, millions and billones and spelling
' each part through a call to itself.
Namespace BusinessLayer

    Public Class CLS_Numeric

        Public Shared Function Num2Text(ByVal value As Long) As String
            Try
                ' Negative values become "menos" plus their absolute value; Math.Abs throws
                ' OverflowException for Long.MinValue, which the catch wraps.
                If value < 0 Then
                    Num2Text = "menos " & Num2Text(Math.Abs(value))
                    Exit Function
                End If
                Select Case value
                    ' Zero gives an empty string, not "cero".
                    Case 0 : Num2Text = ""
                    Case 1 : Num2Text = "un"
                    Case 2 : Num2Text = "dos"
                    Case 3 : Num2Text = "tres"
                    Case 4 : Num2Text = "cuatro"
                    Case 5 : Num2Text = "cinco"
                    Case 6 : Num2Text = "seis"
                    Case 7 : Num2Text = "siete"
                    Case 8 : Num2Text = "ocho"
                    Case 9 : Num2Text = "nueve"
                    Case 10 : Num2Text = "diez"
                    Case 11 : Num2Text = "once"
                    Case 12 : Num2Text = "doce"
                    Case 13 : Num2Text = "trece"
                    Case 14 : Num2Text = "catorce"
                    Case 15 : Num2Text = "quince"
                    ' Sixteen to nineteen join "dieci" to the unit word, so 16 gives "dieciseis";
                    ' likewise 21 gives "veinti" plus "un", "veintiun".
                    Case Is < 20 : Num2Text = "dieci" & Num2Text(value - 10)
                    Case 20 : Num2Text = "veinte"
                    Case Is < 30 : Num2Text = "veinti" & Num2Text(value - 20)
                    Case 30 : Num2Text = "treinta"
                    Case 40 : Num2Text = "cuarenta"
                    Case 50 : Num2Text = "cincuenta"
                    Case 60 : Num2Text = "sesenta"
                    Case 70 : Num2Text = "setenta"
                    Case 80 : Num2Text = "ochenta"
                    Case 90 : Num2Text = "noventa"
                    ' Other values below 100 split into tens and units: 35 gives Num2Text(30) & "
                    ' y " & Num2Text(5), "treinta y cinco".
                    Case Is < 100 : Num2Text = Num2Text(Int(value \ 10) * 10) & " y " & Num2Text(value Mod 10)
                    Case 100 : Num2Text = "cien"
                    Case Is < 200 : Num2Text = "ciento " & Num2Text(value - 100)
                    ' Regular hundreds append "cientos" to the digit word, so 200 gives
                    ' "doscientos"; 500, 700 and 900 are irregular and listed next.
                    Case 200, 300, 400, 600, 800 : Num2Text = Num2Text(Int(value \ 100)) & "cientos"
                    Case 500 : Num2Text = "quinientos"
                    Case 700 : Num2Text = "setecientos"
                    Case 900 : Num2Text = "novecientos"
                    ' 250 gives Num2Text(200) & " " & Num2Text(50), "doscientos cincuenta".
                    Case Is < 1000 : Num2Text = Num2Text(Int(value \ 100) * 100) & " " & Num2Text(value Mod 100)
                    Case 1000 : Num2Text = "mil"
                    Case Is < 2000 : Num2Text = "mil " & Num2Text(value Mod 1000)
                    Case Is < 1000000
                        Num2Text = Num2Text(Int(value \ 1000)) & " mil"
                        ' A Long condition is True when nonzero, so the remainder is spelled only
                        ' if there is one: 2000 gives "dos mil", 2005 gives "dos mil cinco".
                        If value Mod 1000 Then Num2Text = Num2Text & " " & Num2Text(value Mod 1000)
                    Case 1000000 : Num2Text = "un millón"
                    Case Is < 2000000 : Num2Text = "un millón " & Num2Text(value Mod 1000000)
                    Case Is < 1000000000000
                        ' Millions mirror the thousands branch using Int of a floating-point
                        ' division: 3000005 gives "tres millones cinco".
                        Num2Text = Num2Text(Int(value / 1000000)) & " millones"
                        If (value - Int(value / 1000000) * 1000000) Then Num2Text = Num2Text & " " & Num2Text(value - Int(value / 1000000) * 1000000)
                    Case 1000000000000 : Num2Text = "un billón"
                    Case Is < 2000000000000 : Num2Text = "un billón " & Num2Text(value - Int(value / 1000000000000) * 1000000000000)
                    Case Else
                        ' Values from two billones up spell the count of billones recursively, so
                        ' that count may itself contain millions.
                        Num2Text = Num2Text(Int(value / 1000000000000)) & " billones"
                        If (value - Int(value / 1000000000000) * 1000000000000) Then Num2Text = Num2Text & " " & Num2Text(value - Int(value / 1000000000000) * 1000000000000)
                End Select
            Catch ex As Exception
                Dim msgError As String = "Error al convertir el número a letras: " & ex.Message
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End Function

        ''' <summary>
        ''' Returns four rows, in the order added, each pairing a composite format string whose
        ''' placeholder is argument 0 with a Spanish description.
        ''' </summary>
        Public Shared Function GetFormatStringTable() As Data.GeneralTables.ValueDescriptionDataTableDataTable
            Try
                Dim Table As New Data.GeneralTables.ValueDescriptionDataTableDataTable
                Dim Row As Data.GeneralTables.ValueDescriptionDataTableRow = Table.NewValueDescriptionDataTableRow
                Row.Value = "{0}"
                Row.Description = "Sin formato"
                Table.Rows.Add(Row)

                Row = Table.NewValueDescriptionDataTableRow
                Row.Value = "{0:N0}"
                Row.Description = "Únicamente valor numérico"
                Table.Rows.Add(Row)

                Row = Table.NewValueDescriptionDataTableRow
                Row.Value = "{0:C}"
                Row.Description = "Con símbolo monetario"
                Table.Rows.Add(Row)

                Row = Table.NewValueDescriptionDataTableRow
                ' Lowercase c0 is the currency format with zero decimals, so cents are dropped.
                Row.Value = "{0:c0}"
                Row.Description = "Con símbolo monetario (únicamente pesos)"
                Table.Rows.Add(Row)

                Return Table
            Catch ex As Exception
                Dim msgError As String = String.Format("Ocurrió un error al establecer el formato: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End Function

        Public Shared Function Justnum(ByVal Chars As Char) As String
            Try
                ' IsNumeric tests the single character; a digit comes back as a one-character
                ' String, anything else as empty.
                If IsNumeric(Chars) Then
                    Return Chars
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Shared Function JustnumC(ByVal Chars As String) As String
            Try
                ' A longer string that parses as a number, such as "12.5", is returned whole; a
                ' lone "." is also kept.
                If IsNumeric(Chars) Then
                    Return Chars
                ElseIf String.Compare(Chars, ".") = 0 Then
                    Return Chars
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Shared Function RoundToUp(ByVal Value As Decimal, ByVal Decimals As Integer, ByVal Round As Integer, ByVal mode As System.MidpointRounding) As Decimal
            Dim Result As Decimal = Value
            Dim Decimal1 As Integer = Decimals
            Dim Decimal2 As Integer = Round

            Try
                ' Rounding steps down one place at a time from Decimals to Round, so carries
                ' cascade: 1.2449 with Decimals 4, Round 2 and AwayFromZero goes 1.2449, 1.245,
                ' 1.25, where one Math.Round to 2 gives 1.24. If Decimals is below Round, Value
                ' comes back unchanged.
                While Decimal1 >= Decimal2
                    Result = Math.Round(Result, Decimal1, mode)
                    Decimal1 = Decimal1 - 1
                End While
                Return Result

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class

End Namespace
