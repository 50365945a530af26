' Cancels a booked event on a form passed in as Object and mails a notice of it, reaching the form
' only through late-bound CallByName reads and calls whose names come from StringLookup.dc.
' EventosNetCancelarEvento checks the form's type, rejects an end that is not after the start,
' and, when one field matches a looked-up value, gets a reason from a picker or an input box and
' writes it and the current time back to the form. EventosNetNotificarCancelacion repeats the type
' and field check and passes an id read from the form to EventosNETEnviarCorreoCancelacion. That
' method reads the recipient lists and an enable flag, validates the addresses with the user's
' help, loads the event's details through several queries, and sends one message. The keys used to
' write the reason and time on the form are the same keys the mail method later reads as column
' names.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public Class BookEventHandlers

    ''' <summary>
    ''' Returns True to let the cancellation go on and False to stop it. An end not after the
    ''' start, an empty reason, or a caught exception gives False. Any other path
    ''' returns True.
    ''' </summary>
    Public Shared Function EventosNetCancelarEvento(ByVal eBookForm As Object) As Boolean
        ' Starts as True, so a null form, a form of another type, or a missing nested object lets
        ' the cancellation go on without any check.
        Dim bParar As Boolean = True
        Dim drBook As DataTable
        Try
            If Not eBookForm Is Nothing Then
                ' Only a form whose runtime type name equals the looked-up string is examined. For
                ' any other type the method returns True.
                If eBookForm.GetType().Name = StringLookup.dc(1078668575) Then
                    If Not CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get) Is Nothing Then
                        ' Each of the four values is read from the nested object through a
                        ' parameterized Get with a different key. CDate throws on a value that is
                        ' not a date, and the Catch turns that into False.
                        Dim fechaInicio = CDate(CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078661798)))
                        Dim fechaFinal = CDate(CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078669180)))
                        Dim hInicio = CDate(CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078669169)))
                        Dim hFinal = CDate(CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078669153)))


                        Dim fechaMinutosInicio As DateTime
                        ' Joins the calendar day of one value with the time of day of the other.
                        ' Seconds are kept and fractions of a second are dropped.
                        fechaMinutosInicio = New DateTime(fechaInicio.Year, fechaInicio.Month, fechaInicio.Day, hInicio.Hour, hInicio.Minute, hInicio.Second)

                        Dim fechaMinutosFinal As DateTime
                        fechaMinutosFinal = New DateTime(fechaFinal.Year, fechaFinal.Month, fechaFinal.Day, hFinal.Hour, hFinal.Minute, hFinal.Second)

                        ' Equal instants count as invalid. On the same day, a start of 09:00:00
                        ' and an end of 09:00:00 are rejected, while an end of 09:00:01 passes.
                        If fechaMinutosFinal <= fechaMinutosInicio Then
                            MessageBox.Show(StringLookup.dc(1078669072), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            bParar = False
                            ' Exit Try jumps past End Try to the Return, so the method gives False
                            ' without showing the reason prompt.
                            Exit Try
                        End If


                        ' The reason prompt and the write-back run only when this field, trimmed,
                        ' equals the looked-up value. Any other value returns True with nothing
                        ' written.
                        If CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078669045)).ToString().Trim = StringLookup.dc(1078661684) Then

                            Dim objBLL As New CLS_MAESTRA
                            Dim sTableName As String = String.Empty

                            Dim sSQL As String = String.Empty
                            ' The table name is resolved from a key and then placed into the query
                            ' format on the next line.
                            sTableName = objBLL.GetHeaderTableName(StringLookup.dc(1078669031))

                            ' Runs against the system connection. The result decides between
                            ' choosing a reason from a list and typing one freely.
                            drBook = SqlHelper.ExecuteDatatable(sSQL & String.Format(StringLookup.dc(1078668944), sTableName), CONFIG.SystemConnectionString)

                            Dim eventoBorrarStr = String.Empty
                            If drBook IsNot Nothing AndAlso drBook.Rows.Count() > 0 Then
                                ' When ayudaF4x_ returns a row, the reason is taken from the
                                ' column named by the same key that is passed to it. A Nothing row
                                ' leaves the reason empty, which stops the cancellation below.
                                Dim dr = ayudaF4x_(drBook, String.Empty, StringLookup.dc(1078668893), StringLookup.dc(1078668865), StringLookup.dc(1078668911), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)

                                If dr IsNot Nothing Then
                                    eventoBorrarStr = dr(StringLookup.dc(1078668865)).ToString().Trim()
                                End If
                            Else 'si no existen motivos mostrar el campo en blanco
                                ' With no rows to pick from, the user types the reason. Pressing
                                ' Cancel in an InputBox returns an empty string.
                                eventoBorrarStr = InputBox(StringLookup.dc(1078668829), StringLookup.dc(1078668893))
                            End If


                            ' An empty reason, whether from Cancel, no pick, or an empty column,
                            ' makes the method return False, and nothing is written to the form.
                            If String.IsNullOrEmpty(eventoBorrarStr) Then
                                bParar = False
                                Exit Try
                            End If

                            CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078665723), eventoBorrarStr)
                            CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078665699), DateTime.Now)
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception jumps here and sets bParar to False, so the cancellation stops after
            ' the error message.
            MessageBox.Show(String.Format(StringLookup.dc(1078665610), ex.Message), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Information)
            bParar = False
        End Try

        ' True only when no check failed and no exception was caught.
        Return bParar

    End Function

    ''' <summary>
    ''' Sends the cancellation mail only for a form that passes the same type, nested-object and
    ''' field checks as EventosNetCancelarEvento. It returns nothing, so errors are only shown to
    ''' the user.
    ''' </summary>
    Public Shared Sub EventosNetNotificarCancelacion(ByVal eBookForm As Object)
        Try
            ' Stays False for a null form, another type, or a non-matching field, so no mail is
            ' attempted in those cases.
            Dim NotificarCancelacion As Boolean = False
            If Not eBookForm Is Nothing Then
                If eBookForm.GetType().Name = StringLookup.dc(1078668575) Then
                    If Not CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get) Is Nothing Then
                        If CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078669045)).ToString().Trim = StringLookup.dc(1078661684) Then
                            NotificarCancelacion = True
                        End If
                    End If
                End If
            End If

            If NotificarCancelacion Then
                ' The event id is read straight from the form and converted with CInt. A value
                ' that cannot be converted throws and is reported by the Catch below.
                EventosNETEnviarCorreoCancelacion(CInt(CallByName(eBookForm, StringLookup.dc(1078665638), CallType.Get)))
            End If

        Catch ex As Exception
            ' Only exceptions raised in this method reach this handler.
            ' EventosNETEnviarCorreoCancelacion catches its own errors.
            MessageBox.Show(String.Format(StringLookup.dc(1078665561), ex.Message), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Procedimiento que se encarga del envio de correo
    ''' </summary>
    Public Shared Sub EventosNETEnviarCorreoCancelacion(ByVal IdEvento As Integer)
        ' Every failure inside, including SQL and conversion errors, is caught below and shown as
        ' a message. The caller never sees an exception.
        Try

            'Generar correo
            Dim objBLL As New CLS_MAESTRA
            Dim sTableName As String = String.Empty
            Dim sSQL As String = String.Empty
            Dim sToEmails As String = String.Empty
            Dim sBodyDetail As String = String.Empty
            ' Despite its name, this holds the system connection string, and every query here uses
            ' it except the mail-settings query.
            Dim strMotivo As String = CONFIG.SystemConnectionString

            Dim ZonaEventoId As String = String.Empty
            Dim ZonaNombre As String = String.Empty
            Dim ServicioNombreCifrado As String = String.Empty
            Dim SalaEventoId As String = String.Empty
            Dim SalaNombre As String = String.Empty
            Dim CuentaCorreoId As String = String.Empty
            Dim Destinatarios As String = String.Empty
            Dim FechaInicio As String = String.Empty
            Dim DesMotive As String = String.Empty
            Dim FechaF As String = String.Empty
            Dim Monto As String = String.Empty
            Dim VRMot As String = String.Empty
            Dim VRNot As String = String.Empty

            Dim habilitado As Boolean
            Dim bFlagNotificaCancelacion As Boolean = False

            ' The first row of this table supplies the main address list, the second address list
            ' and the enable flag.
            sTableName = objBLL.GetHeaderTableName(StringLookup.dc(1078665583))
            sSQL = String.Format(StringLookup.dc(1078665497), sTableName)

            Dim dtBook = SqlHelper.ExecuteDatatable(sSQL, strMotivo)

            If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then

                sToEmails = dtBook.Rows(0)(StringLookup.dc(1078665450)).ToString().Trim()
                sBodyDetail = dtBook.Rows(0)(StringLookup.dc(1078665358)).ToString().Trim()
                ' An empty flag column leaves the flag False. Text that is neither a Boolean word
                ' nor a number makes CBool throw, and the Catch reports it.
                If Not String.IsNullOrEmpty(dtBook.Rows(0)(StringLookup.dc(1078665396)).ToString().Trim()) Then
                    bFlagNotificaCancelacion = CBool(dtBook.Rows(0)(StringLookup.dc(1078665396)).ToString().Trim())
                End If
            End If

            ' With no row, an empty flag or a False flag, the method returns quietly without
            ' sending and without showing a message.
            If Not bFlagNotificaCancelacion Then Exit Sub

            ' Mail settings come from a different connection, and only the first row is used. With
            ' no row the whole sending block is skipped silently.
            Dim dtCfgMail = SqlHelper.ExecuteDatatable(StringLookup.dc(1078661531), CONFIG.EstuderConnectionString)

            If Not dtCfgMail Is Nothing AndAlso dtCfgMail.Rows.Count > 0 Then
                Dim drcfg = dtCfgMail.Rows(0)

                ' These assignments reset fields that are already empty, so every detail the
                ' queries below do not find stays blank in the body.
                ZonaEventoId = String.Empty
                ZonaNombre = String.Empty
                ServicioNombreCifrado = String.Empty
                SalaEventoId = String.Empty
                SalaNombre = String.Empty
                CuentaCorreoId = String.Empty
                Destinatarios = String.Empty
                FechaInicio = String.Empty
                DesMotive = String.Empty
                FechaF = String.Empty
                Monto = String.Empty

                habilitado = True

                'validación de la cuenta los correos fuentes
                Dim lstDestinations_ = New List(Of String)
                ' Splits on semicolons, trims, and drops blank entries. For example, "a;  ;b"
                ' gives the two entries a and b.
                Dim listDestinations = sToEmails.Split(";"c)

                For Each email_ In listDestinations
                    If Not String.IsNullOrEmpty(email_.Trim) Then
                        lstDestinations_.Add(email_.Trim)
                    End If
                Next

                ' An empty main list counts as invalid and leads to the correction prompt.
                If lstDestinations_.Count <= 0 Then
                    habilitado = False
                End If

                ' A single address rejected by IsValidEmailAddress marks the whole list invalid.
                ' Invalid entries are not dropped here.
                For Each email_ In lstDestinations_
                    If String.IsNullOrEmpty(email_.Trim) Then
                        habilitado = False
                    ElseIf Not CLS_Email.IsValidEmailAddress(email_.Trim) Then
                        habilitado = False
                    End If
                Next

                ' The user gets exactly one chance to correct the list, in a box pre-filled with
                ' the current text. The edited text replaces the main list and is split and
                ' validated the same way.
                If Not habilitado Then
                    'aqui se modifica la cuenta de correos que no estan habilitado para poderlos rectivicar
                    sToEmails = InputBox(StringLookup.dc(1078665307), StringLookup.dc(1078666206), sToEmails)

                    lstDestinations_.Clear()
                    habilitado = True

                    listDestinations = sToEmails.Split(";"c)

                    For Each email_ In listDestinations
                        If Not String.IsNullOrEmpty(email_.Trim) Then
                            lstDestinations_.Add(email_.Trim)
                        End If
                    Next

                    If lstDestinations_.Count <= 0 Then
                        habilitado = False
                    End If

                    For Each email_ In lstDestinations_
                        If String.IsNullOrEmpty(email_.Trim) Then
                            habilitado = False
                        ElseIf Not CLS_Email.IsValidEmailAddress(email_.Trim) Then
                            habilitado = False
                        End If
                    Next

                    ' If the main list is still empty or has a bad address (Cancel also gives an
                    ' empty text), a message is shown and nothing is sent.
                    If Not habilitado Then
                        MessageBox.Show(StringLookup.dc(1078666178))
                        Exit Sub
                    End If
                End If


                ' The second list is checked separately. Unlike the main list, an empty second
                ' list is accepted.
                habilitado = True
                'validación de la cuenta los correos copias
                Dim lstDestinations2 = New List(Of String)
                Dim listDestinations2 = sBodyDetail.Split(";"c)

                For Each email2 In listDestinations2
                    If Not String.IsNullOrEmpty(email2.Trim) Then
                        lstDestinations2.Add(email2.Trim)
                    End If
                Next

                For Each email2 In lstDestinations2
                    If String.IsNullOrEmpty(email2.Trim) Then
                        habilitado = False
                    ElseIf Not CLS_Email.IsValidEmailAddress(email2.Trim) Then
                        habilitado = False
                    End If
                Next

                ' The edited text is stored in sToEmails but is split into the second list only.
                ' The main list built above stays as it is.
                If Not habilitado Then
                    'aqui se modifica la cuenta de correos que no estan habilitado para poderlos rectivicar
                    sToEmails = InputBox(StringLookup.dc(1078666127), StringLookup.dc(1078666090), sBodyDetail)
                    lstDestinations2.Clear()
                    habilitado = True
                    listDestinations2 = sToEmails.Split(";"c)

                    For Each email2 In listDestinations2
                        If Not String.IsNullOrEmpty(email2.Trim) Then
                            lstDestinations2.Add(email2.Trim)
                        End If
                    Next

                    For Each email2 In lstDestinations2
                        If String.IsNullOrEmpty(email2.Trim) Then
                            habilitado = False
                        ElseIf Not CLS_Email.IsValidEmailAddress(email2.Trim) Then
                            habilitado = False
                        End If
                    Next
                    ' If the edited second list is still invalid, the bad entries are removed
                    ' instead of aborting, so the mail goes out with the valid ones. For example,
                    ' "a;bad;c" leaves a and c.
                    If Not habilitado Then
                        'eliminar los correos que no lleno en la cadena
                        Dim drDeleteEmails2 = New List(Of String)
                        For Each email2 In lstDestinations2
                            If Not String.IsNullOrEmpty(email2.Trim) Then
                                If Not CLS_Email.IsValidEmailAddress(email2.Trim) Then
                                    drDeleteEmails2.Add(email2)
                                End If
                            End If
                        Next

                        ' Each rejected entry, including a repeated one, was added separately to
                        ' the delete list, so each Remove takes out one occurrence.
                        For Each email_delete In drDeleteEmails2
                            lstDestinations2.Remove(email_delete)
                        Next
                        drDeleteEmails2.Clear()
                    End If
                End If

                sTableName = objBLL.GetHeaderTableName(StringLookup.dc(1078661787))
                ' The integer id is placed straight into the query text. It also keys the two
                ' later queries through a placeholder.
                sSQL = String.Format(StringLookup.dc(1078666045), sTableName, IdEvento)
                dtBook = SqlHelper.ExecuteDatatable(sSQL, strMotivo)
                If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                    If Not String.IsNullOrEmpty(dtBook.Rows(0)(StringLookup.dc(1078661798)).ToString().Trim()) Then
                        ' Both dates are reformatted with the same looked-up format. A date column
                        ' left empty stays empty in the body.
                        FechaInicio = Format(CDate(dtBook.Rows(0)(StringLookup.dc(1078661798)).ToString().Trim()), StringLookup.dc(1078665894))
                    End If
                    If Not String.IsNullOrEmpty(dtBook.Rows(0)(StringLookup.dc(1078665699)).ToString().Trim()) Then
                        FechaF = Format(CDate(dtBook.Rows(0)(StringLookup.dc(1078665699)).ToString().Trim()), StringLookup.dc(1078665894))
                    End If
                    ' These columns use the keys that EventosNetCancelarEvento wrote the reason
                    ' and time under, so they show what was stored there.
                    DesMotive = dtBook.Rows(0)(StringLookup.dc(1078665723)).ToString().Trim()
                    VRMot = dtBook.Rows(0)(StringLookup.dc(1078665822)).ToString.Trim()
                    VRNot = dtBook.Rows(0)(StringLookup.dc(1078665803)).ToString.Trim()
                    ZonaEventoId = dtBook.Rows(0)(StringLookup.dc(1078665844)).ToString().Trim()
                    SalaEventoId = dtBook.Rows(0)(StringLookup.dc(1078665828)).ToString().Trim()
                End If

                sTableName = objBLL.GetHeaderTableName(StringLookup.dc(1078665750))
                ' Single quotes in the id are doubled before the id goes into the query text. For
                ' example, O'X becomes O''X. When the event query found no row, the id is empty
                ' and the lookup still runs.
                sSQL = String.Format(StringLookup.dc(1078665728), sTableName, ZonaEventoId.Replace("'", "''"))
                dtBook = SqlHelper.ExecuteDatatable(sSQL, strMotivo)
                If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                    ZonaNombre = dtBook.Rows(0)(StringLookup.dc(1078666749)).ToString().Trim()
                End If

                sTableName = objBLL.GetHeaderTableName(StringLookup.dc(1078666734))
                ' Quotes in the id are doubled the same way as for the zone lookup above. The name
                ' found here is also used in the subject.
                sSQL = String.Format(StringLookup.dc(1078666720), sTableName, SalaEventoId.Replace("'", "''"))
                dtBook = SqlHelper.ExecuteDatatable(sSQL, strMotivo)
                If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                    SalaNombre = dtBook.Rows(0)(StringLookup.dc(1078666581)).ToString().Trim()
                End If

                Dim subject = String.Format(StringLookup.dc(1078666623), SalaNombre.ToUpper)

                sTableName = objBLL.GetHeaderTableName(StringLookup.dc(1078666601))
                ' The query is built from nine formatted pieces that all take the same looked-up
                ' argument. Placeholder tokens are then replaced by the table name and the event
                ' id.
                sSQL = (String.Format(StringLookup.dc(1078666514), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078666477), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078666354), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078667240), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078667153), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078667033), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078667240), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078667019), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078667033), StringLookup.dc(1078664473))).Replace(StringLookup.dc(1078667006), sTableName).Replace(StringLookup.dc(1078666986), CStr(IdEvento))
                dtBook = SqlHelper.ExecuteDatatable(sSQL, strMotivo)
                If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                    ' Name, account and recipient details come from the first row only. With no
                    ' row they stay empty in the body.
                    ServicioNombreCifrado = CStr(dtBook.Rows(0)(StringLookup.dc(1078666749)))
                    CuentaCorreoId = dtBook.Rows(0)(StringLookup.dc(1078666907)).ToString().Trim()
                    Destinatarios = dtBook.Rows(0)(StringLookup.dc(1078666886)).ToString().Trim()
                End If

                ' Five table-name placeholders are replaced with names resolved through
                ' GetHeaderTableName, and the id placeholder with the event id. The one value read
                ' is the amount.
                sSQL = (String.Format(StringLookup.dc(1078666930), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078666915), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078666805), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078671803), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078671617), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078671497), StringLookup.dc(1078664473)) &
                    String.Format(StringLookup.dc(1078671418))).Replace(StringLookup.dc(1078671405), objBLL.GetHeaderTableName(StringLookup.dc(1078661787))).Replace(StringLookup.dc(1078672349), objBLL.GetHeaderTableName(StringLookup.dc(1078672324))).Replace(StringLookup.dc(1078672362), objBLL.GetHeaderTableName(StringLookup.dc(1078672277))).Replace(StringLookup.dc(1078672315), objBLL.GetHeaderTableName(StringLookup.dc(1078672292))).Replace(StringLookup.dc(1078672204), objBLL.GetHeaderTableName(StringLookup.dc(1078672244))).Replace(StringLookup.dc(1078666986), CStr(IdEvento))
                dtBook = SqlHelper.ExecuteDatatable(sSQL, strMotivo)
                If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                    Monto = dtBook.Rows(0)(StringLookup.dc(1078672155)).ToString().Trim()
                End If

                Dim body As String = String.Empty
                ' body_ is a two-slot format. Each line below appends one label and its value,
                ' with the value uppercased.
                Dim body_ As String = StringLookup.dc(1078672143)
                body &= String.Format(body_, StringLookup.dc(1078672166), ZonaNombre.ToUpper())
                body &= String.Format(body_, StringLookup.dc(1078672080), ServicioNombreCifrado.ToUpper())
                body &= String.Format(body_, StringLookup.dc(1078672126), SalaNombre.ToUpper())
                body &= String.Format(body_, StringLookup.dc(1078672111), CuentaCorreoId.ToUpper())
                body &= String.Format(body_, StringLookup.dc(1078672022), Destinatarios.ToUpper())
                body &= String.Format(body_, StringLookup.dc(1078672062), FechaInicio.ToUpper())
                body &= String.Format(body_, StringLookup.dc(1078672036), DesMotive.ToUpper())
                body &= String.Format(body_, StringLookup.dc(1078671938), FechaF.ToUpper())
                ' Monto is formatted when it parses as a number in the current culture. An empty or
                ' non-numeric amount is shown as it is.
                body &= String.Format(body_, StringLookup.dc(1078671971), If(IsNumeric(Monto), CDbl(Monto).ToString(StringLookup.dc(1078671876)), Monto))
                ' Server settings come from the first mail-settings row. The same settings column
                ' fills two argument positions. The validated main list and the filtered second
                ' list are passed as arrays.
                CLS_Email.SendEmailMessage(CStr(drcfg(StringLookup.dc(1078661363))), CInt(drcfg(StringLookup.dc(1078661344))), CStr(drcfg(StringLookup.dc(1078661267))), CStr(drcfg(StringLookup.dc(1078661251))), CStr(drcfg(StringLookup.dc(1078661267))), StringLookup.dc(1078661298), lstDestinations_.ToArray(), subject, body, True, True, Nothing, CBool(drcfg(StringLookup.dc(1078671933))), lstDestinations2.ToArray())
            End If 'fin correo 

        Catch ex As Exception
            ' The error is only shown. It is not rethrown, so EventosNetNotificarCancelacion
            ' carries on as if the mail step had finished.
            MessageBox.Show(String.Format(StringLookup.dc(1078671919), ex.Message), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
