' Routes a named advanced function for a book to its handler and returns that handler's success
' flag. The caller passes the book, the control that raised the call, and a function name. The
' name is compared with strings returned by LookupString, and the matching handler gets the book,
' the sender, or both, depending on its signature. Before any comparison, each call copies
' PROCNASA's global config into the shared gConfig.
Imports LORVAVEX.MINETRA.xBook.StringLookup, LORVAVEX.MINETRA.xBook.Fechas, LORVAVEX.MINETRA.xBook.Mat, LORVAVEX.MINETRA.xBook.Mod_Almac, LORVAVEX.MINETRA.xBook.Mod_Formas, LORVAVEX.MINETRA.xBook.Mod_Global, LORVAVEX.MINETRA.xBook.Mod_Info, LORVAVEX.MINETRA.xBook.Str, LORVAVEX.EVRERA
Imports System.Data.SqlClient

Partial Public Class xBook
    ''' <summary>
    ''' Book and sender are typed Object and passed through untouched, so each handler must
    ''' interpret them itself; Funcion alone chooses the handler.
    ''' </summary>
    Public Shared Function Funcion_Avanzada_(ByVal Book As Object, ByVal sender As Object, ByVal Funcion As String) As Boolean
        ' Starting at True means a name that matches no case returns True, and so does
        ' ApplyTokenFilters, whose result is never kept.
        Dim bCorrecto As Boolean : bCorrecto = True

        ' gConfig is reassigned on every call, before any case is tested, so even a name that
        ' matches nothing still updates it.
        gConfig = PROCNASA.[GLOBAL].CONFIG
        ' Only the first Case whose lookup string equals Funcion runs; if two lookups produced the
        ' same text, the later handler would never be reached.
        Select Case Funcion
            ' ShowWelcomeMessage is given neither book nor sender, and InitializeControl and
            ' SetControlText below are given only sender.
            Case LookupString(1078689772) : bCorrecto = ShowWelcomeMessage()
            Case LookupString(1078689681) : bCorrecto = InitializeControl(sender)
            Case LookupString(1078689714) : bCorrecto = DuracionEvento(Book, sender)
            Case LookupString(1078689631) : bCorrecto = RentaSalon(Book, sender)
            Case LookupString(1078689612) : bCorrecto = EventoDuracPrecio(Book, sender)
            Case LookupString(1078689652) : bCorrecto = TecmEventoDuracPrecio(Book, sender)
            Case LookupString(1078689560) : bCorrecto = CamBanqEventoDuracPrecio(Book, sender)
            Case LookupString(1078689595) : bCorrecto = VillBanqEventoDuracPrecio(Book, sender)
            Case LookupString(1078689499) : bCorrecto = SetControlText(sender)
            Case LookupString(1078689534) : bCorrecto = Totales(Book, sender)
            Case LookupString(1078689520) : bCorrecto = Aldevia_NoFacturar(Book, sender)
            Case LookupString(1078689430) : bCorrecto = RefreshGridCellFromQuery(Book, sender)
            Case LookupString(1078689414) : bCorrecto = TotalAPagarALetra(Book, sender)
            Case LookupString(1078689454) : bCorrecto = NumeroALetra(Book, sender)
            Case LookupString(1078689373) : bCorrecto = ObtenPaisEstadoDePrefactura(Book, sender)
            Case LookupString(1078689391) : bCorrecto = ObtenerCuentasReferenciadas(Book, sender)
            Case LookupString(1078689293) : bCorrecto = GetProjectOrderDescription(Book, sender)
            Case LookupString(1078689322) : bCorrecto = cxcObtenerFacturasDelCliente(Book, sender)
            Case LookupString(1078686153) : bCorrecto = UpdateNextNumber(Book, sender)
            Case LookupString(1078686192) : bCorrecto = CopyDocumentDetailsToGrid(Book, sender)
            Case LookupString(1078686088) : bCorrecto = ApplyPaymentRows(Book, sender)
            Case LookupString(1078686127) : bCorrecto = ReadFieldAndInvoke(Book, sender)
            Case LookupString(1078686039) : bCorrecto = OpenPaymentInvoices(Book, sender)
            Case LookupString(1078686068) : bCorrecto = FillGridRowAmounts(Book, sender)
            Case LookupString(1078685976) : bCorrecto = SyncNumericFromDatabase(Book, sender)
            Case LookupString(1078686004) : bCorrecto = ApplyRecordCodes(Book, sender)
            Case LookupString(1078685902) : bCorrecto = SetAgeInYears(Book, sender)
            Case LookupString(1078685941) : bCorrecto = LoadXmlSettingValue(Book, sender)
            Case LookupString(1078685830) : bCorrecto = LoadTextFromDatabase(Book, sender)
            Case LookupString(1078685771) : bCorrecto = LaunchWithCredentials(Book, sender)
            Case LookupString(1078685801) : bCorrecto = LoadValueFromCode(Book, sender)
            Case LookupString(1078685697) : bCorrecto = LoadBookInfo(Book, sender)
            Case LookupString(1078686686) : bCorrecto = SyncSelectionFlags(Book, sender)
            Case LookupString(1078686718) : bCorrecto = CalculateAmount(Book, sender)
            Case LookupString(1078686615) : bCorrecto = CopyRecordFields(Book, sender)
            ' The result is discarded here, so this case always reports success.
            Case LookupString(1078686635) : ApplyTokenFilters(Book, sender)
            ' ValidatePattern also receives just sender, with no book argument.
            Case LookupString(1078686535) : bCorrecto = ValidatePattern(sender)
        End Select
        ' False comes back only when a matched handler, other than ApplyTokenFilters, returns
        ' False itself; for example, a False from Totales is passed straight to the caller.
        Return bCorrecto
    End Function
End Class
