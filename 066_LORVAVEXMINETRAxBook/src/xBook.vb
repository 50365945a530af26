' Routes a named validation request to one handler and returns that handler's Boolean verdict, so
' callers can trigger many different checks through a single entry point. The caller passes a book
' object, the object that raised the event and a validation name. The name is compared against
' strings produced by StringLookup.dc for fixed keys, and only the first matching case runs. Most
' handlers receive both the book and the sender, a few receive only the sender, and one receives
' neither. No state is kept between calls: each call runs at most one handler and returns.
Partial Public Class xBook

    ''' <summary>
    ''' Returns True when the matched handler returns True or when Validacion matches no case;
    ''' otherwise it returns False. String matching follows the Option Compare setting in effect, so
    ''' whether case matters depends on that setting.
    ''' </summary>
    Public Shared Function Validacion_Avanzada_(ByVal Book As Object, ByVal sender As Object, ByVal Validacion As String) As Boolean
        ' Starts as True so that an unrecognised validation name passes instead of blocking the
        ' caller.
        Dim FieldsOk As Boolean = True
        ' Case labels are checked in order and VB Select Case never falls through, so if the same
        ' label string appeared twice, only the first occurrence could ever run.
        Select Case Validacion
            ' ShowMessage is passed neither Book nor sender, so its result cannot depend on the
            ' arguments given to this call.
            Case StringLookup.dc(1078677481)
                FieldsOk = ShowMessage()

            ' This handler and the next two receive only the raising object; Book is not forwarded
            ' to them.
            Case StringLookup.dc(1078677395)
                FieldsOk = ValidateLimit(sender)

            Case StringLookup.dc(1078677437)
                FieldsOk = ValidateRegexField(sender)

            Case StringLookup.dc(1078677417)
                FieldsOk = ValidateRfc(sender)

            ' Unlike the sender-only RFC checks around it, this handler also receives Book.
            Case StringLookup.dc(1078677335)
                FieldsOk = PersonaFisica_RFC(Book, sender)

            ' This handler is sender-only again, like ValidateRfc above.
            Case StringLookup.dc(1078677375)
                FieldsOk = ValidatePersonaFisicaRfcWithHyphen(sender)

            Case StringLookup.dc(1078677344)
                FieldsOk = SaveRecordFromControls(Book, sender)

            Case StringLookup.dc(1078677254)
                FieldsOk = CheckDuplicateRecord(Book, sender)

            Case StringLookup.dc(1078677293)
                FieldsOk = SaveCurrentRow(Book, sender)

            Case StringLookup.dc(1078677199)
                FieldsOk = ValidateOutputStock(Book, sender)

            Case StringLookup.dc(1078677231)
                FieldsOk = UpdateInvoiceLineTotals(Book, sender)

            Case StringLookup.dc(1078677130)
                FieldsOk = SaveDocumentTotals(Book, sender)

            Case StringLookup.dc(1078677161)
                FieldsOk = FillDocumentHeader(Book, sender)

            Case StringLookup.dc(1078677060)
                FieldsOk = EnsureDocumentFields(Book, sender)

            Case StringLookup.dc(1078677022)
                FieldsOk = ValidateRowCode(Book, sender)

            Case StringLookup.dc(1078677049)
                FieldsOk = AlwaysAccept(Book, sender)

            Case StringLookup.dc(1078673879)
                FieldsOk = LoadRowDetails(Book, sender)

            Case StringLookup.dc(1078673905)
                FieldsOk = ValidateAmountAgainstLimit(Book, sender)

            Case StringLookup.dc(1078673800)
                FieldsOk = ProcessDocumentRow(Book, sender)

            Case StringLookup.dc(1078673825)
                FieldsOk = ValidateDocumentSequence2(Book, sender)

            Case StringLookup.dc(1078673780)
                FieldsOk = ConfirmDocumentChange(Book, sender)

            Case StringLookup.dc(1078673677)
                FieldsOk = ValidateGridRow(Book, sender)

            Case StringLookup.dc(1078673709)
                FieldsOk = ValidateAccountingEntry(Book, sender)

            Case StringLookup.dc(1078673615)
                FieldsOk = ValidateBookRelation(Book, sender)

            Case StringLookup.dc(1078673640)
                FieldsOk = ValidateCodeConsistency(Book, sender)

            Case StringLookup.dc(1078673541)
                FieldsOk = eFact_ValidaSerieFacturas(Book, sender)

            Case StringLookup.dc(1078673573)
                FieldsOk = eFact_ValidaIDAlmacen(Book, sender)

            ' Two different keys map to ValidateBookCounter with identical arguments, so either
            ' validation name produces the same check.
            Case StringLookup.dc(1078673481)
                FieldsOk = ValidateBookCounter(Book, sender)

            Case StringLookup.dc(1078673505)
                FieldsOk = ValidateBookCounter(Book, sender)

            Case StringLookup.dc(1078673464)
                FieldsOk = PRUEBA_ObtenerFecha(Book, sender)

            Case StringLookup.dc(1078674398)
                FieldsOk = SaveDocumentRow(Book, sender)

            Case StringLookup.dc(1078674372)
                FieldsOk = ValidateRowLimits2(Book, sender)

            Case StringLookup.dc(1078674408)
                FieldsOk = WriteDocumentTotals(Book, sender)

            Case StringLookup.dc(1078674315)
                FieldsOk = CalculateAndWriteTotals(Book, sender)

            Case StringLookup.dc(1078674346)
                FieldsOk = CanExecute(Book, sender)

            Case StringLookup.dc(1078674252)
                FieldsOk = SaveBookDocument(Book, sender)

            Case StringLookup.dc(1078674284)
                FieldsOk = ValidateQuantity(Book, sender)

            Case StringLookup.dc(1078674193)
                FieldsOk = CheckBookNumber(Book, sender)

            Case StringLookup.dc(1078674231)
                FieldsOk = ValidateGridEntry(Book, sender)

            Case StringLookup.dc(1078674137)
                FieldsOk = LoadRowSettings(Book, sender)

            Case StringLookup.dc(1078674169)
                FieldsOk = AddRoundedAmount(Book, sender)

            Case StringLookup.dc(1078674079)
                FieldsOk = ValidateRowAmount(Book, sender)

            Case StringLookup.dc(1078674107)
                FieldsOk = ValidateRowLimits(Book, sender)

            Case StringLookup.dc(1078674004)
                FieldsOk = ApplyAmountFromRow(Book, sender)

            Case StringLookup.dc(1078674034)
                FieldsOk = RefreshRowHeaderValue(Book, sender)

            Case StringLookup.dc(1078673940)
                FieldsOk = ValidateDocumentSequence(Book, sender)

            Case StringLookup.dc(1078673966)
                FieldsOk = ValidateRegistrationNumber(Book, sender)

            Case StringLookup.dc(1078674898)
                FieldsOk = ValidateRecordNumber(Book, sender)

            Case StringLookup.dc(1078674933)
                FieldsOk = ValidateRequiredKeyField(Book, sender)

            Case StringLookup.dc(1078674835)
                FieldsOk = ValidateSessionAndDates(Book, sender)

            Case StringLookup.dc(1078674860)
                FieldsOk = ValidateRecordAgainstDatabase(Book, sender)

            Case StringLookup.dc(1078674759)
                FieldsOk = CheckUserAuthorization(Book, sender)

            Case StringLookup.dc(1078674785)
                FieldsOk = Clinica_RegistroCivil_ValidaCedula(Book, sender)

            ' This is the last handled name. Any other value reaches End Select with FieldsOk
            ' still True.
            Case StringLookup.dc(1078674742)
                FieldsOk = ValidateBookingForm(Book, sender)

        End Select

        ' Holds either the initial True or the single handler's result; results from different
        ' handlers are never combined.
        Return FieldsOk
    End Function


End Class
