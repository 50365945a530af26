' Pattern checks for RFC strings and file names, plus a cleaner that strips diacritics. Each check
' trims its input, returns True for null or empty, and otherwise reports whether the whole trimmed
' string matches its pattern. No RegexOptions are passed, so letters must be uppercase unless the
' pattern says otherwise.
Namespace BusinessLayer

    Public Class CLS_RegEx

#Region "Comprobar formatos"

        Public Shared Function IsRFCValid(Value As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(Value) Then
                    ' Three or four characters from A-Z or ampersand (\x26), six digits, then
                    ' three uppercase letters or digits: "ABC123456XY1" and "ABCD123456XY1" both
                    ' match.
                    Dim RegEx As String = "^([A-Z\x26]{3,4}[0-9]{6}[A-Z0-9]{3})$"
                    If Text.RegularExpressions.Regex.Match(Value.Trim, RegEx).Success Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrión el siguiente error al validar la cadena: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function IsRFCValidPersonaFisica(Value As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(Value) Then
                    ' Exactly four leading letters are required, so "ABC123456XY1" fails here.
                    Dim RegEx As String = "^([A-Z\x26]{4}[0-9]{6}[A-Z0-9]{3})$"
                    If Text.RegularExpressions.Regex.Match(Value.Trim, RegEx).Success Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrión el siguiente error al validar la cadena: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function IsRFCValidPersonaFisica_Guion(Value As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(Value) Then
                    ' The six digits are read as a two-digit year, month and day: day 31 only in
                    ' 31-day months, February up to 29 in any year. An optional hyphen comes
                    ' before a word character and one character from [A,0-9].
                    Dim RegEx As String = "^(([A-ZÑ&]{3,4})\d{2}(([0][13578]|[1][02])(([0][1-9]|[12][\d])|[3][01])|([0][13456789]|[1][012])(([0][1-9]|[12][\d])|[3][0])|[0][2](([0][1-9]|[12][\d]))))-?(\w[A,0-9]))$"
                    If Text.RegularExpressions.Regex.Match(Value.Trim, RegEx).Success Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrión el siguiente error al validar la cadena: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function FileNameIsValid(FileName As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(FileName) Then
                    ' (?i) ignores case. True means a reserved device name (CON, PRN, AUX, NUL,
                    ' COM1-9, LPT1-9) with or without an extension, a leading or trailing dot, or
                    ' one of | * ? + [ ( ) { } ^ $: "con.txt" gives True, "report.pdf" and
                    ' "console.txt" give False.
                    Dim RegEx As String = "(?i)^(CON|PRN|AUX|NUL|COM[1-9]|LPT[1-9]|\..*|.*\.|.*[\|\*\?\+\[\(\)\{\}\^\$].*)(\..*)?$"
                    If Text.RegularExpressions.Regex.Match(FileName.Trim, RegEx).Success Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("Ocurrió el siguiente erro al validar el nombre de la imágen: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Shared Function CleanDiacritics(Value As String, Optional Regex As String = "[^&^_@|a-zA-Z0-9 ,./-]") As String
            Try
                If Not String.IsNullOrEmpty(Value) Then
                    ' FormD splits an accented letter into its base letter and a combining mark;
                    ' the negated class then deletes the marks and every other character outside
                    ' it, so "Peña" becomes "Pena".
                    Dim NormalizedValue As String = Value.Normalize(System.Text.NormalizationForm.FormD)
                    Dim RegularExpression = New Text.RegularExpressions.Regex(Regex)
                    Return RegularExpression.Replace(NormalizedValue, String.Empty)
                Else
                    Return Value
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Shared Function IsRFCValid2(Value As String) As Boolean '//RFC Con Guion
            Try
                If Not String.IsNullOrEmpty(Value) Then
                    ' February 29 passes only when the two-digit year is a multiple of 4, and the
                    ' ending is an optional hyphen, two word characters, one from [A,0-9] and a
                    ' digit: "ABCD000229-XY12" matches, "ABCD010229XY12" does not.
                    Dim RegEx As String = "^([A-ZÑ&]{3,4})(\d{2}((0[1-9]|1[012])(0[1-9]|1\d|2[0-8])|(0[13456789]|1[012])(29|30)|(0[13578]|1[02])31)|([02468][048]|[13579][26])0229)-?(\w{2}[A,0-9])\d{1}$"
                    If Text.RegularExpressions.Regex.Match(Value.Trim, RegEx).Success Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrión el siguiente error al validar la cadena: {0}", ex.Message))
            End Try
        End Function


#End Region

    End Class

End Namespace
