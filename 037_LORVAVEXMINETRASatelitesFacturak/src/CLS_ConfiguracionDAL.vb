' Maps one configuration row of a book table to a CLS_ConfiguracionInfo and back: directories,
' mail addresses, printer names, copy counts and on/off switches. The two read methods resolve the
' header table from the book prefix, select the first row whose num_doc is above zero and copy its
' columns into the object, putting defaults in place of nulls. Insert and Update go the other way.
' They build a list of column name, text value and field type and pass it, with the same prefix,
' to the book layer's insert and update functions. Switches travel as "SI"/"NO" text or as 1/0
' integers, and each reader decodes the form its writer produces. The only state the methods share
' is the prefix constant and the inherited ConnectionString.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
''' <summary>
''' ConnectionString and ExecuteDatatable come from CLS_BaseDataObject and are used by the read
''' methods. Insert and Update call the book functions without passing the connection string.
''' </summary>
Public Class CLS_ConfiguracionDAL : Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Book prefix that names this configuration in the book layer. Reads turn it into a table name
    ''' through CLS_MAESTRA, and writes pass it straight to InsertinBook and UpdateinBook, so
    ''' changing it moves reads and writes together.
    ''' </summary>
    Public Const m_BookNamePrefix = "eFact_ConfigInterfase"
#Region "Functions"
    ''' <summary>
    ''' Fills a fresh CLS_ConfiguracionInfo. When no row qualifies, the caller gets that fresh
    ''' object with its constructor values rather than Nothing.
    ''' </summary>
    Public Function GetConfiguracionInterfase() As CLS_ConfiguracionInfo
        Return GetConfiguracionInterfase(New CLS_ConfiguracionInfo())
    End Function
    ''' <summary>
    ''' Fills the object passed in and returns that same reference. With no qualifying row, every
    ''' property is left as it came in. With a row, each property set below is overwritten, except
    ''' FeedBackProcess, which keeps its incoming value when its column is null.
    ''' </summary>
    Public Function GetConfiguracionInterfase(ByVal ConfiguracionInfo As CLS_ConfiguracionInfo) As CLS_ConfiguracionInfo
        Dim bSQLSentence As String = ""
        Try
            ' A CLS_MAESTRA built on this object's connection string resolves the header table
            ' name, so the lookup runs against the same database as the select that follows.
            Dim Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strHeaderTable As String = Maestra.GetHeaderTableName(m_BookNamePrefix)
            ' The table name goes into the text exactly as the lookup returned it. The num_doc>0
            ' filter skips rows whose number is null, zero or negative. With no ORDER BY, if
            ' several rows pass, which one "top 1" returns is left to the database.
            bSQLSentence = "select top 1 * from " & strHeaderTable & " where (num_doc>0);"
            Dim dtData As DataTable = Me.ExecuteDatatable(bSQLSentence)
            ' Only the first row is read; an empty result skips the whole mapping and the object
            ' is returned as it came in.
            If dtData IsNot Nothing And dtData.Rows.Count > 0 Then
                Dim drRow As DataRow = dtData.Rows(0)
                With ConfiguracionInfo
                    ' A null num_doc gives Id 0. Id is what Update later sends both as num_doc and
                    ' as the row to change, so it must come from this column.
                    .Id = IIf(Not IsDBNull(drRow("num_doc")), drRow("num_doc"), 0)
                    ' Clave is exposed as SucursalPrefix and is the same column
                    ' GetConfiguracionInterfaseByClave filters on.
                    .SucursalPrefix = drRow("Clave").ToString.Trim
                    ' Text columns go through ToString, so a null becomes an empty string rather
                    ' than Nothing, and Trim drops padding: "  C:\In  " becomes "C:\In".
                    .InputDirectory = drRow("DirEntrada").ToString.Trim
                    .OutputDirectory = drRow("DirSalida").ToString.Trim
                    .TempDirectory = drRow("DirTemporal").ToString.Trim
                    .DefaultMail = drRow("EmailDefault").ToString.Trim
                    .ErrorMailAdmon = drRow("ErrorMailAdmon").ToString.Trim
                    'Agrega mensaje adicional para mostrar al cliente
                    .MessageToClient = drRow("MensajeCliente").ToString.Trim
                    ' A switch is on only when the trimmed, upper-cased text equals "SI". So " si
                    ' " and "Si" give True, while "S", "YES", an accented form or a null give
                    ' False. This matches the "SI"/"NO" text Insert and Update write.
                    .AutomaticSendToMailFactura = IIf(drRow("CorreoEnvioAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterFactura = IIf(drRow("ImpresionAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .PrinterNameFacturas = drRow("Impresora").ToString.Trim
                    .PrinterNameFacturasAux = drRow("ImpresoraAux").ToString.Trim
                    ' Copy counts are normalised in two steps: a null becomes 1, then the next
                    ' line turns any value of zero or less into 1. For example, NumCopias 3 stays
                    ' 3, 0 becomes 1, -2 becomes 1 and null becomes 1.
                    .NumberOfCopiesFactura = IIf(Not IsDBNull(drRow("NumCopias")), drRow("NumCopias"), 1)
                    .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)
                    ' Attemps defaults to 1 only when null. Unlike the copy counts, a stored 0 or
                    ' negative value is kept as is.
                    .Attemps = IIf(Not IsDBNull(drRow("Attemps")), drRow("Attemps"), 1)

                    'Obtener correo de factura (Primer Intento)
                    .AutomaticSendToMailNota = IIf(drRow("CorreoEnvioNotaAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterNota = IIf(drRow("ImpresionAutoNC").ToString.Trim.ToUpper = "SI", True, False)
                    .PrinterNameNotas = drRow("ImpresoraNC").ToString.Trim
                    ' Same two-step rule as the invoice copies: null or any value below 1 ends as
                    ' 1.
                    .NumberOfCopiesNotas = IIf(Not IsDBNull(drRow("NoCopiasNC")), drRow("NoCopiasNC"), 1)
                    .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)
                    'Datos del Servicio de Windows
                    Dim strAutoStart = drRow("AutoIniciar").ToString.ToUpper.Trim
                    ' AutoIniciar is upper-cased before trimming, which gives the same result as
                    ' the other switches: only "SI", in any case and with any padding, turns it
                    ' on.
                    .AutoStart = IIf(strAutoStart = "SI", True, False)
                    ' A null InterfaseType reads as 0. Insert and Update write the value back
                    ' through CInt, so it round-trips as the same number.
                    .InterfaseType = IIf(Not IsDBNull(drRow("InterfaseType")), drRow("InterfaseType"), 0)

                    'Leer Datos de Proceso de Importacion
                    .ImportProcess = IIf(Not IsDBNull(drRow("ImportProcess")), drRow("ImportProcess"), 0)
                    ' These three columns hold the 1 or 0 that Insert and Update write, and a null
                    ' reads as 0.
                    .AutoSaveClients = IIf(Not IsDBNull(drRow("AutoSaveClients")), drRow("AutoSaveClients"), 0)
                    .AutoSaveProducts = IIf(Not IsDBNull(drRow("AutoSaveProducts")), drRow("AutoSaveProducts"), 0)
                    .AutoPrintPreInvoice = IIf(Not IsDBNull(drRow("AutoPrintPreInvoice")), drRow("AutoPrintPreInvoice"), 0)

                    'Leer ubicacion de archivos de retroalimentacion
                    If (Not IsDBNull(drRow("FeedBackProcess"))) Then
                        ' The cast runs only for a non-null column. It turns the stored number
                        ' into the enum type without checking it against the named members, so an
                        ' unlisted number passes through unchanged.
                        .FeedBackProcess = CType(drRow("FeedBackProcess"), CLS_ConfiguracionInfo.eFeedBackProcess)
                    End If

                    'Leer tipo de encoding por default
                    .Encoding = IIf(Not IsDBNull(drRow("Encoding")), drRow("Encoding"), 0)

                    ' The payment switches follow the same "SI" rule as the invoice and note
                    ' switches.
                    .AutomaticSendToMailPagos = IIf(drRow("CorreoEnvioPagosAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterPagos = IIf(drRow("ImpresionAutoPagos").ToString.Trim.ToUpper = "SI", True, False)

                    ' A null column, or any value that does not convert to True, gives False. This
                    ' pairs with the 1/0 that Insert and Update write.
                    .SavePrepago = Not IsDBNull(drRow("SavePrePago")) AndAlso CBool(drRow("SavePrePago"))

                End With
            End If
            ' The same instance that came in is returned, so any other reference the caller holds
            ' to it already sees the new values.
            Return ConfiguracionInfo
        Catch ex As Exception
            ' Any failure is rethrown as the same exception object, including the error a missing
            ' column name raises in the DataRow indexer. Insert and Update wrap their errors; this
            ' method does not.
            Throw ex

        End Try
    End Function
    ''' <summary>
    ''' Always builds and returns a new object, never Nothing. When no row matches the key, or a
    ''' column left to its default is null, the values come from the CLS_ConfiguracionInfo
    ''' constructor.
    ''' </summary>
    Public Function GetConfiguracionInterfaseByClave(ByVal ClaveConfiguracion As String) As CLS_ConfiguracionInfo
        Dim bSQLSentence As String = ""
        Dim ConfiguracionInfo As New CLS_ConfiguracionInfo
        Try
            Dim Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strHeaderTable As String = Maestra.GetHeaderTableName(m_BookNamePrefix)
            ' The key is embedded as a quoted literal with every single quote doubled, so a key
            ' such as O'Brien becomes 'O''Brien' and stays one literal. A row must pass both the
            ' num_doc>0 filter and the key match.
            bSQLSentence = "select top 1 * from " & strHeaderTable & " where (num_doc>0) and (Clave='" & Replace(ClaveConfiguracion, "'", "''") & "');"
            Dim dtData As DataTable = Me.ExecuteDatatable(bSQLSentence)
            ' With no row for the key, nothing is copied, so the caller gets the object exactly as
            ' the constructor left it.
            If dtData IsNot Nothing And dtData.Rows.Count > 0 Then
                Dim drRow As DataRow = dtData.Rows(0)
                With ConfiguracionInfo
                    .Id = IIf(Not IsDBNull(drRow("num_doc")), drRow("num_doc"), 0)
                    .SucursalPrefix = drRow("Clave").ToString.Trim
                    .InputDirectory = drRow("DirEntrada").ToString.Trim
                    .OutputDirectory = drRow("DirSalida").ToString.Trim
                    .TempDirectory = drRow("DirTemporal").ToString.Trim
                    .DefaultMail = drRow("EmailDefault").ToString.Trim
                    .ErrorMailAdmon = drRow("ErrorMailAdmon").ToString.Trim
                    'Agrega mensaje adicional para mostrar al cliente
                    .MessageToClient = drRow("MensajeCliente").ToString.Trim
                    .AutomaticSendToMailFactura = IIf(drRow("CorreoEnvioAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterFactura = IIf(drRow("ImpresionAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .PrinterNameFacturas = drRow("Impresora").ToString.Trim
                    .PrinterNameFacturasAux = drRow("ImpresoraAux").ToString.Trim
                    .NumberOfCopiesFactura = IIf(Not IsDBNull(drRow("NumCopias")), drRow("NumCopias"), 1)
                    .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)

                    'Obtener correo de factura (Primer Intento)
                    .AutomaticSendToMailNota = IIf(drRow("CorreoEnvioNotaAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterNota = IIf(drRow("ImpresionAutoNC").ToString.Trim.ToUpper = "SI", True, False)
                    .PrinterNameNotas = drRow("ImpresoraNC").ToString.Trim
                    .NumberOfCopiesNotas = IIf(Not IsDBNull(drRow("NoCopiasNC")), drRow("NoCopiasNC"), 1)
                    .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)
                    'Datos del Servicio de Windows
                    Dim strAutoStart = drRow("AutoIniciar").ToString.ToUpper.Trim
                    .AutoStart = IIf(strAutoStart = "SI", True, False)
                    ' Attemps is read here after AutoStart rather than after the copy counts. This
                    ' changes nothing, because each assignment reads only its own column.
                    .Attemps = IIf(Not IsDBNull(drRow("Attemps")), drRow("Attemps"), 1)
                    .InterfaseType = IIf(Not IsDBNull(drRow("InterfaseType")), drRow("InterfaseType"), 0)

                    'Leer Datos de Proceso de Importacion
                    .ImportProcess = IIf(Not IsDBNull(drRow("ImportProcess")), drRow("ImportProcess"), 0)
                    .AutoSaveClients = IIf(Not IsDBNull(drRow("AutoSaveClients")), drRow("AutoSaveClients"), 0)
                    .AutoSaveProducts = IIf(Not IsDBNull(drRow("AutoSaveProducts")), drRow("AutoSaveProducts"), 0)
                    .AutoPrintPreInvoice = IIf(Not IsDBNull(drRow("AutoPrintPreInvoice")), drRow("AutoPrintPreInvoice"), 0)

                    'Leer ubicacion de archivos de retroalimentacion
                    If (Not IsDBNull(drRow("FeedBackProcess"))) Then
                        ' Skipped for a null column, so FeedBackProcess keeps the value the
                        ' constructor gave the new object.
                        .FeedBackProcess = CType(drRow("FeedBackProcess"), CLS_ConfiguracionInfo.eFeedBackProcess)
                    End If

                    'Leer tipo de encoding por default
                    .Encoding = IIf(Not IsDBNull(drRow("Encoding")), drRow("Encoding"), 0)

                    .AutomaticSendToMailPagos = IIf(drRow("CorreoEnvioPagosAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterPagos = IIf(drRow("ImpresionAutoPagos").ToString.Trim.ToUpper = "SI", True, False)

                    ' Same null-or-False rule as in GetConfiguracionInterfase: CBool on a stored 1
                    ' gives True and on 0 gives False.
                    .SavePrepago = Not IsDBNull(drRow("SavePrePago")) AndAlso CBool(drRow("SavePrePago"))

                End With
            End If
            Return ConfiguracionInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes a new configuration row through InsertinBook and returns the Integer it gives back.
    ''' No num_doc entry is placed in the field list.
    ''' </summary>
    Public Function Insert(ConfiguracionInfo As CLS_ConfiguracionInfo) As Integer
        Try
            If ConfiguracionInfo IsNot Nothing Then
                ' Each entry pairs a column name with its value as text and a FieldType. Integers
                ' and enums are turned into strings here, with the FieldType carried alongside
                ' them.
                Dim lstFields As New List(Of CLS_FieldValues)
                With ConfiguracionInfo
                    ' Switches are written as "SI" or "NO" with the CTUString type. This is the
                    ' form the Get methods test for with their trimmed, upper-case comparison.
                    lstFields.Add(New CLS_FieldValues("CorreoEnvioAuto",
                                                      CStr(IIf(.AutomaticSendToMailFactura, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("CorreoEnvioNotaAuto",
                                                      CStr(IIf(.AutomaticSendToMailNota, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("ImpresionAuto",
                                                      CStr(IIf(.AutomaticSendToPrinterFactura, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("ImpresionAutoNC",
                                                      CStr(IIf(.AutomaticSendToPrinterNota, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("AutoIniciar",
                                                      CStr(IIf(.AutoStart, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("Clave",
                                                      .SucursalPrefix,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("EmailDefault",
                                                      .DefaultMail,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))

                    ' Enum values are sent as their integer text, so a member whose value is 2
                    ' goes as "2", which the Get methods cast back into the enum.
                    lstFields.Add(New CLS_FieldValues("FeedBackProcess",
                                                      CStr(CInt(.FeedBackProcess)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("ImportProcess",
                                                      CStr(CInt(.ImportProcess)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("DirEntrada",
                                                      .InputDirectory,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("InterfaseType",
                                                      CStr(CInt(.InterfaseType)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))

                    ' Copy counts are written as held. A 0 saved here still reads back as 1,
                    ' because of the floor the Get methods apply.
                    lstFields.Add(New CLS_FieldValues("NumCopias",
                                                      CStr(.NumberOfCopiesFactura),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("NoCopiasNC",
                                                      CStr(.NumberOfCopiesNotas),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("DirSalida", .OutputDirectory,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("Impresora",
                                                      .PrinterNameFacturas,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("ImpresoraAux",
                                                      .PrinterNameFacturasAux,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("ImpresoraNC",
                                                      .PrinterNameNotas,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("DirTemporal", .TempDirectory,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))

                    ' The three auto flags go through IIf, so a value that converts to True
                    ' becomes 1 and anything else becomes 0. The Get methods read that 1 or 0
                    ' back, with null as 0.
                    lstFields.Add(New CLS_FieldValues("AutoSaveClients",
                                                      CStr(IIf(.AutoSaveClients, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("AutoSaveProducts",
                                                      CStr(IIf(.AutoSaveProducts, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("AutoPrintPreInvoice",
                                                      CStr(IIf(.AutoPrintPreInvoice, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("Encoding",
                                                      CStr(CInt(.Encoding)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("Attemps",
                                                      CStr(.Attemps),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("ImpresionAutoPagos",
                                                      CStr(IIf(.AutomaticSendToPrinterPagos, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("CorreoEnvioPagosAuto",
                                                      CStr(IIf(.AutomaticSendToMailPagos, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))

                    ' SavePrepago is stored as 1 or 0, which CBool in the readers turns back into
                    ' True or False.
                    lstFields.Add(New CLS_FieldValues("SavePrePago",
                                                      CStr(If(.SavePrepago = True, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                End With
                ' The prefix, not a resolved table name, goes to InsertinBook, and its Integer
                ' result is passed straight back to the caller.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, lstFields)
            Else
                ' A Nothing argument is reported by this exception, which the Catch below then
                ' wraps like any other failure.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Every failure becomes a new Exception whose message starts with the method name. For
            ' example, a Nothing argument surfaces as "CLS_ConfiguracionDAL.Insert: No recibí los
            ' parámetros necesarios para ejecutar esta función.". The message is written to the
            ' console before the throw, and only its text is carried over, not the original
            ' exception type.
            Dim strMsg = "CLS_ConfiguracionDAL.Insert: " & ex.Message
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites an existing configuration row chosen by Id. The Get methods fill Id from num_doc,
    ''' so an object that is read, changed and passed back updates the row it came from.
    ''' </summary>
    Public Function Update(ConfigurationInfo As CLS_ConfiguracionInfo) As Integer
        Try
            If ConfigurationInfo IsNot Nothing Then
                With ConfigurationInfo
                    Dim lstFields As New List(Of CLS_FieldValues)
                    ' Unlike in Insert, num_doc leads the list, taken from Id.
                    lstFields.Add(New CLS_FieldValues("num_doc", CStr(.Id),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("CorreoEnvioNotaAuto",
                                                      CStr(IIf(.AutomaticSendToMailNota, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("CorreoEnvioAuto",
                                                      CStr(IIf(.AutomaticSendToMailFactura, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("ImpresionAuto",
                                                      CStr(IIf(.AutomaticSendToPrinterFactura, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("ImpresionAutoNC",
                                                      CStr(IIf(.AutomaticSendToPrinterNota, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("AutoIniciar",
                                                      CStr(IIf(.AutoStart, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("Clave",
                                                      .SucursalPrefix,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("EmailDefault",
                                                      .DefaultMail,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))

                    lstFields.Add(New CLS_FieldValues("FeedBackProcess",
                                                      CStr(CInt(.FeedBackProcess)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("ImportProcess",
                                                      CStr(CInt(.ImportProcess)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("DirEntrada",
                                                      .InputDirectory,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("InterfaseType",
                                                      CStr(CInt(.InterfaseType)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))

                    lstFields.Add(New CLS_FieldValues("NumCopias",
                                                      CStr(.NumberOfCopiesFactura),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("NoCopiasNC",
                                                      CStr(.NumberOfCopiesNotas),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("DirSalida", .OutputDirectory,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("Impresora",
                                                      .PrinterNameFacturas,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("ImpresoraAux",
                                                      .PrinterNameFacturasAux,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("ImpresoraNC",
                                                      .PrinterNameNotas,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))
                    lstFields.Add(New CLS_FieldValues("DirTemporal", .TempDirectory,
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTString))

                    lstFields.Add(New CLS_FieldValues("AutoSaveClients",
                                                      CStr(IIf(.AutoSaveClients, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))
                    lstFields.Add(New CLS_FieldValues("AutoSaveProducts",
                                                      CStr(IIf(.AutoSaveProducts, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("AutoPrintPreInvoice",
                                                      CStr(IIf(.AutoPrintPreInvoice, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("Encoding",
                                                      CStr(CInt(.Encoding)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("Attemps",
                                                      CStr(.Attemps),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    lstFields.Add(New CLS_FieldValues("ImpresionAutoPagos",
                                                      CStr(IIf(.AutomaticSendToPrinterPagos, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))
                    lstFields.Add(New CLS_FieldValues("CorreoEnvioPagosAuto",
                                                      CStr(IIf(.AutomaticSendToMailPagos, "SI", "NO")),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTUString))

                    lstFields.Add(New CLS_FieldValues("SavePrePago",
                                                      CStr(If(.SavePrepago = True, 1, 0)),
                                                      CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.CTInteger))

                    ' Id is passed again as the last argument, after an omitted optional argument.
                    ' The Return sits inside the With block, so the Integer from UpdateinBook goes
                    ' straight to the caller.
                    Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, lstFields, , ConfigurationInfo.Id)
                End With
            Else
                ' Same Nothing check as Insert; the Catch below adds the Update prefix to this
                ' message.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            ' Same wrapping as Insert but with the Update prefix, so a console line shows which of
            ' the two write methods failed.
            Dim strMsg = "CLS_ConfiguracionDAL.Update: " & ex.Message
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)
        End Try
    End Function
#End Region
End Class
