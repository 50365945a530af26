' Validates entity fields that are read through late-bound CallByName. Each validator reaches a
' data object through properties of sender, reads fields by passing a field key to an indexed
' property get, and at the first failed rule shows a MessageBox and returns False. Three
' validators require a field when the VALOR_ID_PAIS field holds a given value, and two of them
' also check digit count and a checksum through the private helpers. The last validator compares a
' database value with a session value and keeps a number and a date within stored limits. Each
' method catches any exception, shows it with MsgBox, then returns False by running off its end.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Partial Public Class xBook

#Region "Validação de Entidades"

    ''' <summary>
    ''' Returns True when the data object is Nothing, when the registration is empty and not
    ''' required, or when a 13-character numeric value passes every check below. The checks run in
    ''' order and the first failure ends the call.
    ''' </summary>
    Private Shared Function ValidateRegistrationNumber(ByVal sender As System.Object, ByVal servico As System.Object) As Boolean

        Try

            ' The two properties are read again on each field access below, so this test only
            ' guards the data object itself. If a field get returns Nothing, the ToString call
            ' throws and the Catch makes the result False.
            If CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                Dim VALOR_REGISTRO As String = CallByName(CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078702477)).ToString.Trim
                Dim VALOR_ID_PAIS As String = CallByName(CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078702467)).ToString.Trim

                ' VALOR_ID_PAIS only decides whether an empty registration is allowed. When it is
                ' empty or holds any other value, an empty registration passes.
                If Not String.IsNullOrEmpty(VALOR_ID_PAIS) Then
                    If VALOR_ID_PAIS = StringLookup.dc(1078702504) AndAlso String.IsNullOrEmpty(VALOR_REGISTRO) Then
                        MessageBox.Show(StringLookup.dc(1078702497), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If

                ' Everything below runs only for a non-empty value, so the format rules never
                ' reject a blank field.
                If Not String.IsNullOrEmpty(VALOR_REGISTRO) Then

                    ' IsNumeric accepts more than bare digits, for example a sign or a decimal
                    ' point. A non-digit character later makes a CDbl or CInt conversion throw,
                    ' which ends in False.
                    If Not IsNumeric(VALOR_REGISTRO) Then
                        MessageBox.Show(StringLookup.dc(1078702356), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                    ' Exactly 13 characters are required, because the checks below read fixed
                    ' positions: the third character and the first nine or ten.
                    If VALOR_REGISTRO.Trim.Length <> 13 Then
                        MessageBox.Show(StringLookup.dc(1078702293), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                    Dim TERCEIRO_DIGITO As String = String.Empty
                    ' Mid is 1-based, so this is the third character; for 1234567897123 it is 3.
                    TERCEIRO_DIGITO = Mid(VALOR_REGISTRO, 3, 1)

                    ' For a third digit from 0 to 5, the first ten characters must pass the
                    ' prefix-range and doubled-digit check. For 1234567897123 the third digit is 3
                    ' and 1234567897 passes, since its prefix 12 lies in 1 to 22 and its check
                    ' digit works out to 7.
                    If CDbl(TERCEIRO_DIGITO) < 6 AndAlso Not IsValidRegionAndCheckDigit(Mid(VALOR_REGISTRO, 1, 10)) Then
                        MessageBox.Show(StringLookup.dc(1078702308), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                    ' Two specific third-digit values each select an extra mod-11 check. One
                    ' checks position 9 against the first eight digits, the other checks position
                    ' 10 against the first nine, and any other third digit skips both.
                    If TERCEIRO_DIGITO = StringLookup.dc(1078701277) Then
                        If Not IsValidNineDigitCheck(VALOR_REGISTRO) Then
                            MessageBox.Show(StringLookup.dc(1078702163), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If
                    ElseIf TERCEIRO_DIGITO = StringLookup.dc(1078702171) Then
                        If Not IsValidTenDigitCheck(VALOR_REGISTRO) Then
                            MessageBox.Show(StringLookup.dc(1078702086), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If
                    End If

                    ' When the third character is a digit, only 7 and 8 fail this rule. Digits 0
                    ' to 5 have already been through the region check above.
                    If Not (CDbl(TERCEIRO_DIGITO) < 6 Or CDbl(TERCEIRO_DIGITO) = 6 Or CDbl(TERCEIRO_DIGITO) = 9) Then
                        MessageBox.Show(StringLookup.dc(1078703101), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                End If
            End If

            ' Also reached when the data object is Nothing, so a missing object counts as valid.
            Return True

        Catch ex As Exception
            ' After the message the function ends without a Return, so it yields the Boolean
            ' default False.
            MsgBox(StringLookup.dc(1078703012) & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' The weights 3,2,7,6,5,4,3,2 apply to digits 1 to 8, and digit 9 must equal 11 minus the sum
    ''' mod 11. For 12345678 the sum is 138, 138 mod 11 is 6, so digit 9 must be 5. Remainder
    ''' 0 gives 11, which maps to 0; remainder 1 gives 10, which no single digit equals.
    ''' </summary>
    Private Shared Function IsValidNineDigitCheck(ByVal RG As String) As Boolean
        ' Every position is converted on its own, so a missing or non-digit character throws. The
        ' Catch then shows the error and the result is False instead of a plain mismatch.
        Try
            Dim PESO_PRIMEIRO_DIGITO As Integer = CInt(CDbl(Mid(RG, 1, 1)) * 3)
            Dim PESO_SEGUNDO_DIGITO As Integer = CInt(CDbl(Mid(RG, 2, 1)) * 2)
            Dim PESO_TERCEIRO_DIGITO As Integer = CInt(CDbl(Mid(RG, 3, 1)) * 7)
            Dim PESO_QUARTO_DIGITO As Integer = CInt(CDbl(Mid(RG, 4, 1)) * 6)
            Dim PESO_QUINTO_DIGITO As Integer = CInt(CDbl(Mid(RG, 5, 1)) * 5)
            Dim PESO_SEXTO_DIGITO As Integer = CInt(CDbl(Mid(RG, 6, 1)) * 4)
            Dim PESO_SETIMO_DIGITO As Integer = CInt(CDbl(Mid(RG, 7, 1)) * 3)
            Dim PESO_OITAVO_DIGITO As Integer = CInt(CDbl(Mid(RG, 8, 1)) * 2)
            ' Holds the ninth character, the digit that the weighted sum must reproduce.
            Dim OITAVO_DIGITO As Integer = CType(Mid(RG, 9, 1), Integer)

            ' Mod is applied to the total, so this variable holds the remainder 0 to 10, not the
            ' sum.
            Dim SOMATORIO_DAS_MULTIPLICACOES As Integer = (PESO_PRIMEIRO_DIGITO + PESO_SEGUNDO_DIGITO + PESO_TERCEIRO_DIGITO + PESO_QUARTO_DIGITO + PESO_QUINTO_DIGITO + PESO_SEXTO_DIGITO + PESO_SETIMO_DIGITO + PESO_OITAVO_DIGITO) Mod 11
            Dim NONO_DIGITO As Integer = 11 - SOMATORIO_DAS_MULTIPLICACOES
            If NONO_DIGITO = 11 Then NONO_DIGITO = 0

            ' Only the ninth character is compared. Characters after it, such as the last four of
            ' a 13-character registration, are never read.
            If OITAVO_DIGITO = NONO_DIGITO Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Falling out of the Catch returns False, so the user sees this error and then the
            ' caller's own rejection message.
            MsgBox(StringLookup.dc(1078702918) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The weights 4,3,2,7,6,5,4,3,2 apply to digits 1 to 9, and digit 10 must equal 11 minus the
    ''' sum mod 11. For 123456789 the sum is 174, 174 mod 11 is 9, so digit 10 must be 2. Remainder
    ''' 0 gives a check digit of 0; remainder 1 gives 10, which no single digit equals.
    ''' </summary>
    Private Shared Function IsValidTenDigitCheck(ByVal NUMERO As String) As Boolean
        ' Same conversion rules as the nine-digit check: each of the first ten characters is
        ' converted separately, and a non-digit throws into the Catch.
        Try
            Dim PESO_PRIMEIRO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 1, 1)) * 4)
            Dim PESO_SEGUNDO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 2, 1)) * 3)
            Dim PESO_TERCEIRO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 3, 1)) * 2)
            Dim PESO_QUARTO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 4, 1)) * 7)
            Dim PESO_QUINTO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 5, 1)) * 6)
            Dim PESO_SEXTO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 6, 1)) * 5)
            Dim PESO_SETIMO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 7, 1)) * 4)
            Dim PESO_OITAVO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 8, 1)) * 3)
            Dim PESO_NONO_DIGITO As Integer = CInt(CDbl(Mid(NUMERO, 9, 1)) * 2)
            Dim DECIMO_DIGITO As Integer = CType(Mid(NUMERO, 10, 1), Integer)

            ' As in the nine-digit check, this holds the remainder 0 to 10 after Mod, not the sum.
            Dim SOMATORIO_DAS_MULTIPLICACOES As Integer = (PESO_PRIMEIRO_DIGITO + PESO_SEGUNDO_DIGITO + PESO_TERCEIRO_DIGITO + PESO_QUARTO_DIGITO + PESO_QUINTO_DIGITO + PESO_SEXTO_DIGITO + PESO_SETIMO_DIGITO + PESO_OITAVO_DIGITO + PESO_NONO_DIGITO) Mod 11
            Dim DIGITO_CALCULADO As Integer = 11 - SOMATORIO_DAS_MULTIPLICACOES
            If DIGITO_CALCULADO = 11 Then DIGITO_CALCULADO = 0

            ' Characters 11 to 13 of a registration are never read here.
            If DECIMO_DIGITO = DIGITO_CALCULADO Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Falling out of the Catch returns False, so the caller also shows its rejection
            ' message.
            MsgBox(StringLookup.dc(1078702948) & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as ValidateRegistrationNumber for another field. The field is required only when
    ''' VALOR_ID_PAIS holds this validator's lookup value. Otherwise a non-empty value must be
    ''' numeric, exactly 10 characters and pass the prefix and doubled-digit check.
    ''' </summary>
    Private Shared Function ValidateRecordNumber(ByVal sender As System.Object, ByVal servico As System.Object) As Boolean

        Try

            If CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                Dim VALOR_IE As String = CallByName(CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078702850)).ToString.Trim
                Dim VALOR_ID_PAIS As String = CallByName(CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078702467)).ToString.Trim

                If Not String.IsNullOrEmpty(VALOR_ID_PAIS) Then
                    ' The value that makes this field required comes from a different lookup key
                    ' than the one in the registration validator.
                    If VALOR_ID_PAIS = StringLookup.dc(1078702903) AndAlso String.IsNullOrEmpty(VALOR_IE) Then
                        MessageBox.Show(StringLookup.dc(1078702892), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If

                If Not String.IsNullOrEmpty(VALOR_IE) Then

                    If Not IsNumeric(VALOR_IE) Then
                        MessageBox.Show(StringLookup.dc(1078702750), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                    ' IsValidRegionAndCheckDigit also rejects any length other than 10, but
                    ' checking here first lets the user see the specific length message.
                    If VALOR_IE.Trim.Length <> 10 Then
                        MessageBox.Show(StringLookup.dc(1078702682), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                    ' For 1234567897 this passes: the prefix 12 is within 1 to 22 and the computed
                    ' check digit is 7.
                    If Not (IsValidRegionAndCheckDigit(VALOR_IE)) Then
                        MessageBox.Show(StringLookup.dc(1078702694), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                End If

            End If

            Return True

        Catch ex As Exception
            ' The function ends without a Return after this message, so an exception yields False.
            MsgBox(StringLookup.dc(1078702635) & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Accepts a string whose trimmed length is 10 and whose first two characters read as a number
    ''' from 1 to 22. It then checks the tenth character against a check digit computed from the
    ''' first nine.
    ''' </summary>
    Private Shared Function IsValidRegionAndCheckDigit(ByVal IE As String) As Boolean

        Try

            If Len(Trim(IE)) = 10 Then

                Dim contador As Integer
                Dim SomaDigitos As Integer
                Dim produtoDigitos As Integer
                Dim somaFinal As Integer
                Dim digitoVerificador As Integer
                ' Val yields 0 for non-numeric text rather than throwing, so a letter prefix
                ' simply fails the range test below.
                Dim IEPORCHAR As Integer = CInt(Val(Mid(IE, 1, 2)))

                somaFinal = 0
                SomaDigitos = 0
                If IEPORCHAR > 0 And IEPORCHAR < 23 Then

                    contador = 1
                    ' Positions 1, 3, 5, 7 and 9 are doubled, and a product above 9 has 9
                    ' subtracted, which equals the sum of its two digits (7 gives 14, then 5).
                    Do While contador <= 9

                        produtoDigitos = CInt(Val(Mid(IE, contador, 1))) * 2

                        If produtoDigitos > 9 Then

                            produtoDigitos = produtoDigitos - 9

                        End If

                        somaFinal = somaFinal + produtoDigitos
                        contador = contador + 2

                    Loop

                    ' Positions 2, 4, 6 and 8 are added unchanged. Position 10 is the check digit
                    ' and is left out of both sums.
                    contador = 2

                    Do While contador <= 8

                        ' Val reads a letter here as 0 instead of raising an error.
                        SomaDigitos = SomaDigitos + Val(Mid(IE, contador, 1))
                        contador = contador + 2

                    Loop

                    Dim somaDosDois As Integer = SomaDigitos + somaFinal
                    ' Rounds the sum down to a multiple of ten, adds ten and subtracts the sum,
                    ' giving 10 minus its last digit. For 1234567897 the doubled odd positions
                    ' give 2+6+1+5+9=23 and the even positions give 20, so the total of 43 leads
                    ' to 50-43=7.
                    digitoVerificador = ((Fix(somaDosDois / 10) * 10) + 10) - somaDosDois

                    ' A sum that is already a multiple of ten gives 10, which maps to check digit
                    ' 0.
                    If digitoVerificador = 10 Then

                        digitoVerificador = 0

                    End If

                    ' Mid works on the untrimmed argument, so positions line up only because both
                    ' callers pass values that are already trimmed.
                    If digitoVerificador = Val(Mid(IE, 10, 1)) Then
                        Return True
                    Else
                        Return False
                    End If

                Else
                    Return False
                End If

            Else
                ' Any length other than 10 after trimming fails without reading a digit.
                Return False
            End If

        Catch ex As Exception
            ' An exception ends here without a Return, so the result is False.
            MsgBox(StringLookup.dc(1078703560) & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Only enforces presence. When VALOR_ID_PAIS holds this validator's lookup value the field
    ''' must be non-empty; its content is never checked, and every other case returns True.
    ''' </summary>
    Private Shared Function ValidateRequiredKeyField(ByVal sender As System.Object, ByVal servico As System.Object) As Boolean

        Try

            ' Same Nothing guard as the other validators; a Nothing field value would throw in
            ' ToString and end in the Catch.
            If CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                Dim VALOR_CREA As String = CallByName(CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703593)).ToString.Trim
                Dim VALOR_ID_PAIS As String = CallByName(CallByName(CallByName(sender, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078702467)).ToString.Trim

                If Not String.IsNullOrEmpty(VALOR_ID_PAIS) Then
                    If VALOR_ID_PAIS = StringLookup.dc(1078703513) AndAlso String.IsNullOrEmpty(VALOR_CREA) Then
                        MessageBox.Show(StringLookup.dc(1078703502), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If

            End If

            Return True

        Catch ex As Exception
            ' Falls off the end after the message, returning False.
            MsgBox(StringLookup.dc(1078703487) & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Runs two checks in order. The first compares a value stored in the database with a value
    ''' taken from sender's session chain. The second keeps an entered number and date within limits
    ''' held on the data object. Either check can reject, and on a rejection it passes a field key
    ''' and a new value to a method on the data object.
    ''' </summary>
    Private Shared Function ValidateSessionAndDates(ByVal sender As System.Object, ByVal servico As System.Object) As Boolean

        Try

            Dim dataInformada As Date
            Dim tabela As DataTable
            Dim valorInformado, valorChave, valorCodigo As String
            Dim dataInicial, dataFinal As Date
            Dim valorRegistrado As String
            Dim limiteInicial, limiteFinal As Integer

            ' Unlike the other validators, this reads the data object from sender directly, not
            ' through the intermediate property.
            If CallByName(sender, StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                ' CStr is applied to the last property of the three-step chain, and the result is
                ' compared as text with the stored value below.
                Dim valorSessao As String = CStr(CallByName(CallByName(CallByName(sender, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get))
                valorChave = CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703387)).ToString.Trim
                valorCodigo = CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703369)).ToString.Trim

                ' The lookup needs both key and code to be non-empty; otherwise this check is
                ' skipped and only the range and date checks apply.
                If valorChave <> String.Empty And valorCodigo <> String.Empty Then
                    tabela = Nothing
                    ' Single quotes in both values are doubled so each stays inside its quoted
                    ' literal when concatenated into the query text.
                    tabela = SqlHelper.ExecuteDatatable(StringLookup.dc(1078703414) & valorChave.Replace("'", "''") & StringLookup.dc(1078703358) & valorCodigo.Replace("'", "''") & StringLookup.dc(1078703335), CONFIG.SystemConnectionString)

                    ' A missing table or no rows skips the comparison, so a key and code pair with
                    ' no stored row passes this check.
                    If tabela IsNot Nothing AndAlso tabela.Rows.Count > 0 Then
                        ' Only the first row's column is read; any further rows are ignored.
                        valorRegistrado = tabela.Rows(0).Item(StringLookup.dc(1078701730)).ToString.Trim

                        If valorSessao <> valorRegistrado Then
                            MessageBox.Show(StringLookup.dc(1078703249) & valorCodigo & StringLookup.dc(1078703293) & valorChave & StringLookup.dc(1078703190) & valorRegistrado, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Passes the code field's key and String.Empty to a method on the data
                            ' object. The date checks below make the same call with the date
                            ' field's key and Now.Date.
                            CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078703369), String.Empty)
                            Return False
                        End If
                    End If
                End If
            End If

            ' valorInformado reads the same field key as valorCodigo above.
            If CallByName(sender, StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                valorInformado = CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703369)).ToString.Trim
                ' CDate runs only on a non-empty date field. One that cannot be parsed throws,
                ' and the Catch makes the result False.
                Dim textoData As String = CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703209)).ToString.Trim
                If textoData <> String.Empty Then dataInformada = CDate(textoData)

                ' The range and date checks run only when both the code and the date text are
                ' present.
                If valorInformado <> String.Empty And Not String.IsNullOrEmpty(textoData) Then
                    ' The limits go through CInt and the dates through CDate, so an empty or
                    ' non-numeric limit or an unparsable date throws and ends in the Catch with
                    ' False.
                    limiteInicial = CInt(CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703124)).ToString.Trim)
                    limiteFinal = CInt(CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703111)).ToString.Trim)
                    dataInicial = CDate(CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703158)).ToString.Trim)
                    dataFinal = CDate(CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078703141)).ToString.Trim)

                    ' Both limits are inclusive: with limits 1 and 50, the value 50 passes and 51
                    ' fails. CDbl throws on non-numeric entered text, which also ends in the
                    ' Catch.
                    If CDbl(valorInformado) < limiteInicial Or CDbl(valorInformado) > limiteFinal Then
                        MessageBox.Show(StringLookup.dc(1078704080) & valorInformado & StringLookup.dc(1078704119) & CStr(limiteInicial) & StringLookup.dc(1078704061) & CStr(limiteFinal) & StringLookup.dc(1078701056), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                    ' The start and end dates are inclusive as well. A date earlier than the start
                    ' is rejected, and the date field is then given today's date with no time
                    ' part.
                    If dataInformada < dataInicial Then
                        MessageBox.Show(StringLookup.dc(1078704053) & CStr(dataInformada) & StringLookup.dc(1078703962) & CStr(dataInicial) & StringLookup.dc(1078704061) & CStr(dataFinal) & StringLookup.dc(1078701056), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078703209), Now.Date)
                        Return False
                    End If

                    ' A date after the end gets the same Now.Date call; the two messages differ
                    ' only in the lookup key placed between the entered date and the limits.
                    If dataInformada > dataFinal Then
                        MessageBox.Show(StringLookup.dc(1078704053) & CStr(dataInformada) & StringLookup.dc(1078703973) & CStr(dataInicial) & StringLookup.dc(1078704061) & CStr(dataFinal) & StringLookup.dc(1078701056), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CallByName(CallByName(sender, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078703209), Now.Date)
                        Return False
                    End If
                End If
            End If

            Return True

        Catch ex As Exception
            ' Falls off the end after the message, so the result is False.
            MsgBox(StringLookup.dc(1078703916) & ex.Message)
        End Try

    End Function

#End Region

End Class
