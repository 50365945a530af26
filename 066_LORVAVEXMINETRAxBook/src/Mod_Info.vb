''' <summary>
''' Column and field names, query pieces and messages of the cost list, event list, record-code,
''' age, registration-XML, payment-schedule and accounts-table handlers. Written from their
''' callers.
''' </summary>
Public Module Mod_Info

    ' Columns of the master and detail rows
    Public Const CN_MASTERFIELDNAME As String = "MASTERFIELDNAME"
    Public Const CN_MASTERFIELDVALUE As String = "MASTERFIELDVALUE"
    Public Const CN_SQLTEXT As String = "SQLTEXT"
    Public Const CN_CDCODIGO As String = "CDCODIGO"
    Public Const CN_NRBENLST As String = "NRBENLST"
    Public Const CN_NRREQUI As String = "NRREQUI"
    Public Const CN_NRDOCSL As String = "NRDOCSL"
    Public Const CN_INDCOPIA As String = "INDCOPIA"
    Public Const CN_CODIGO1 As String = "CODIGO1"
    Public Const CN_CODIGO2 As String = "CODIGO2"
    Public Const CN_DESTINO1 As String = "DESTINO1"
    Public Const CN_DESTINO2 As String = "DESTINO2"
    Public Const CN_DTNASC As String = "DTNASC"
    Public Const CN_IDADE As String = "IDADE"

    ' Master field names the cost list may ask for
    Public Const XSELNB As String = "XSELNB"
    Public Const NRREQUI As String = "NRREQUI"
    Public Const NRDOCSL As String = "NRDOCSL"

    ' Screen fields
    Public Const XFILNAM As String = "XFILNAM"
    Public Const XCPFCGC As String = "XCPFCGC"
    Public Const XNRSEIOS As String = "XNRSEIOS"
    Public Const XNRSEQOS As String = "XNRSEQOS"
    Public Const XSELCTN As String = "XSELCTN"
    Public Const NRSEQOS As String = "NRSEQOS"
    ''' <summary>The registration XML's element that holds the CPF/CGC number.</summary>
    Public Const crCPFCGC As String = "CPFCGC"

    ' Query pieces
    Public Const Str_SelCusto As String = "SELECT TOP 1 * FROM "
    Public Const Str_SelEvento As String = "SELECT * FROM EVENTO WHERE CDCODIGO = '"
    Public Const Str_EndEvento As String = "'"
    Public Const Str_SelBook As String = "SELECT B.NRSEQOS FROM PROGPAGO AS B"
    Public Const ConstSql As String = " ORDER BY B.NRSEQOS"

    ''' <summary>Shortcut of the accounts program started with the user's credentials.</summary>
    Public Const LNKACSPG2 As String = "ACSPG2.lnk"

    ' Messages
    Public Const RS08279 As String = "Seleccione una entidad."
    Public Const RS08287 As String = "No existe el archivo: "
    Public Const MSG_ERRO_RSK010 As String = "RSK010: {0}"
    Public Const MSG_ERRO_RSK011 As String = "RSK011: {0}"
    Public Const MSG_ERRO_RSK012 As String = "RSK012: {0}"
    Public Const MSG_ERRO_RSK013 As String = "RSK013: {0}"
    Public Const MSG_ERRO_RSK014 As String = "RSK014: {0}"
    Public Const MSG_ERRO_RSK015 As String = "RSK015: {0}"
    Public Const MSG_ERRO_RSK016 As String = "RSK016: {0}"

End Module
