' Reads and writes the interface configuration record kept in the book named by m_BookNamePrefix.
' Two loaders resolve the physical table through CLS_MAESTRA, run a select and copy the first
' returned row into a CLS_ConfiguracionInfo, one field at a time. On the way in they turn text
' flags, nullable numbers and enum codes into typed values, with fallbacks for nulls. Insert and
' Update work the other way: they flatten the same object into a list of CLS_FieldValues and pass
' it to Functions.InsertinBook or Functions.UpdateinBook under the same prefix. Column names and
' flag encodings must stay in step on both sides, because the loaders read a text flag as True
' only when it says VERDADERO, which is the text the writers store for True.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Public Class CLS_ConfiguracionDAL

    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' This name ties reads and writes to the same book. The loaders turn it into a table name with
    ''' GetHeaderTableName, while the writers pass it unchanged to InsertinBook and UpdateinBook, so
    ''' changing it moves both directions together.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_ConfigInterfase"



    ''' <summary>
    ''' Fills and returns a brand-new instance. When the table has no rows, the caller gets an
    ''' unfilled object rather than Nothing.
    ''' </summary>
    Public Function GetConfiguracionInterfase() As CLS_ConfiguracionInfo
        Return GetConfiguracionInterfase(New CLS_ConfiguracionInfo())
    End Function


    ''' <summary>
    ''' Fills the caller's object in place and returns that same reference. Only the first row of
    ''' the result is read, and any further rows are ignored. When there are no rows nothing is
    ''' assigned, and the object comes back exactly as it was passed in.
    ''' </summary>
    Public Function GetConfiguracionInterfase(ConfiguracionInfo As CLS_ConfiguracionInfo) As CLS_ConfiguracionInfo
        Dim sqlToSelect As String = String.Empty
        Try


            Dim drConfig As DataRow
            Dim tempConfig As CLS_ConfiguracionInfo
            Dim dtConfigurationResult As DataTable

            ' The table name is not fixed in this class; it is looked up from the prefix.
            ' CLS_MAESTRA gets the same connection string, so the name lookup and the select below
            ' run against the same database.
            Dim header As New CLS_MAESTRA()
            header.ConnectionString = ConnectionString
            Dim tableHeader As String = header.GetHeaderTableName(m_BookNamePrefix)

            Dim TableName As String = tableHeader
            Dim AutoStart As String = "AutoStart"
            ' There is no filter, so every row is returned, but only Rows(0) is used below.
            sqlToSelect = String.Format("select * from {0}", TableName)


            dtConfigurationResult = ExecuteDatatable(sqlToSelect, Nothing, Nothing)
            If dtConfigurationResult IsNot Nothing And dtConfigurationResult.Rows.Count > 0 Then

                drConfig = dtConfigurationResult.Rows(0)
                ' tempConfig is the same reference as the argument, so every assignment below
                ' lands on the caller's object, which is returned at the end.
                tempConfig = ConfiguracionInfo
                ' A null Id falls back to 0. IIf evaluates both branches, which does no harm here
                ' because each branch is just a cell read.
                tempConfig.Id = CInt(IIf(Not IsDBNull(drConfig("Id")), drConfig("Id"), 0))
                ' Text columns go through ToString, so a null cell becomes an empty string rather
                ' than Nothing, and Trim then removes padding.
                tempConfig.SucursalPrefix = drConfig("Nombre Empresa").ToString().Trim()
                tempConfig.InputDirectory = drConfig("ImportDirectorio").ToString().Trim()
                tempConfig.OutputDirectory = drConfig("ExportDirectorio").ToString().Trim()
                tempConfig.TempDirectory = drConfig("ImportTempDirectorio").ToString().Trim()
                tempConfig.DefaultMail = drConfig("MailEmisor").ToString().Trim()
                tempConfig.ErrorMailAdmon = drConfig("ErrorMailAdmon").ToString().Trim()
                tempConfig.MessageToClient = drConfig("MessageToClient").ToString().Trim()
                'Facturas
                tempConfig.AutomaticSendToMailFactura = CBool(IIf(drConfig("AutomaticAutomaticSendToMailFactura").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                ' Send flags are stored as text. After Trim and ToUpper only VERDADERO counts as
                ' True, so "verdadero " reads True, while a null cell, empty text or any other
                ' word reads False. These column names, including the doubled prefix, must match
                ' the ones written by Insert and Update.
                tempConfig.AutomaticSendToPrinterFactura = CBool(IIf(drConfig("AutomaticAutomaticSendToPrinterFactura").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                ' Printer names are plain text and become empty strings when the cell is null.
                tempConfig.PrinterNameFacturas = drConfig("CFDPrinterName").ToString().Trim()
                tempConfig.PrinterNameFacturasAux = drConfig("CFDPrinterNameAux").ToString().Trim()
                ' A null copy count defaults to 1, and the next line raises zero or negative
                ' values to 1. For example, a stored 0 or -2 both end up as 1, while a stored 3
                ' stays 3.
                tempConfig.NumberOfCopiesFactura = CInt(IIf(Not IsDBNull(drConfig("NumberOfCopiesFactura")), drConfig("NumberOfCopiesFactura"), 1))
                tempConfig.NumberOfCopiesFactura = CInt(IIf(tempConfig.NumberOfCopiesFactura <= 0, 1, tempConfig.NumberOfCopiesFactura))

                ' A null Attemps reads as 1. Unlike the copy counts, a stored 0 or negative value
                ' is kept as it is.
                tempConfig.Attemps = CInt(IIf(Not IsDBNull(drConfig("Attemps")), drConfig("Attemps"), 1))
                'Notas
                tempConfig.AutomaticSendToMailNota = CBool(IIf(drConfig("AutomaticSendToMailNotaCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                ' Note flags follow the same VERDADERO text rule, under the NotaCD column names.
                tempConfig.AutomaticSendToPrinterNota = CBool(IIf(drConfig("AutomaticSendToPrinterNotaCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.PrinterNameNotas = drConfig("CFDNotasPrinterName").ToString().Trim()
                ' Note copies get the same default of 1 and the same clamp as invoice copies, so a
                ' stored -1 becomes 1.
                tempConfig.NumberOfCopiesNotas = CInt(IIf(Not IsDBNull(drConfig("NumberOfCopiesNotas")), drConfig("NumberOfCopiesNotas"), 1))
                tempConfig.NumberOfCopiesNotas = CInt(IIf(tempConfig.NumberOfCopiesNotas <= 0, 1, tempConfig.NumberOfCopiesNotas))

                Dim tmpautoStart As String
                ' AutoStart uses the same VERDADERO test; a null cell gives an empty string and
                ' therefore reads False.
                tmpautoStart = drConfig(AutoStart).ToString.ToUpper.Trim()

                tempConfig.AutoStart = IIf(tmpautoStart = "VERDADERO", True, False)
                ' Enum columns hold numeric codes. A null cell becomes 0 before the cast, so the
                ' property receives the member whose value is 0, or a bare 0 if the enum has no
                ' such member.
                tempConfig.InterfaseType = CType(IIf(Not IsDBNull(drConfig("InterfaseType")), drConfig("InterfaseType"), 0), CLS_ConfiguracionInfo.eInterfaseType)
                tempConfig.ImportProcess = CType(IIf(Not IsDBNull(drConfig("ImportProcess")), drConfig("ImportProcess"), 0), CLS_ConfiguracionInfo.eImportProcess)
                ' These flags are stored as integers, not as VERDADERO text. A null reads as 0 and
                ' converts to False, and any nonzero number converts to True, so 1 and 2 both read
                ' True.
                tempConfig.AutoSaveClients = CType(IIf(Not IsDBNull(drConfig("AutoSaveClients")), drConfig("AutoSaveClients"), 0), Boolean)
                tempConfig.AutoSaveProducts = CType(IIf(Not IsDBNull(drConfig("AutoSaveProducts")), drConfig("AutoSaveProducts"), 0), Boolean)

                ' AutoPrintPreInvoice follows the same integer flag rule as the two lines above.
                tempConfig.AutoPrintPreInvoice = CType(IIf(Not IsDBNull(drConfig("AutoPrintPreInvoice")), drConfig("AutoPrintPreInvoice"), 0), Boolean)
                ' ProcessOption is copied only when present. On a null cell, FeedBackProcess keeps
                ' whatever value the passed-in object already held; for the parameterless
                ' overload, that is the fresh instance's initial value.
                If Not IsDBNull(drConfig("ProcessOption")) Then
                    tempConfig.FeedBackProcess = CType(drConfig("ProcessOption"), CLS_ConfiguracionInfo.eFeedBackProcess)
                End If
                ' Encoding uses the same null-to-0 rule as the other enum columns.
                tempConfig.Encoding = CType(IIf(Not IsDBNull(drConfig("Encoding")), drConfig("Encoding"), 0), CLS_ConfiguracionInfo.eEncodingType)
                ' Payment flags use the VERDADERO text rule and the PagosCD column names that
                ' Insert and Update write.
                tempConfig.AutomaticSendToMailPagos = CBool(IIf(drConfig("AutomaticSendToMailPagosCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.AutomaticSendToPrinterPagos = CBool(IIf(drConfig("AutomaticSendToPrinterPagosCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))



                ' A null SavePrepago reads as False. Otherwise the stored 1 or 0 is converted to
                ' a Boolean.
                tempConfig.SavePrepago = If(Not IsDBNull(drConfig("SavePrepago")), CBool(drConfig("SavePrepago")), 0)

            Else
                ' This only clears the local alias. The argument is untouched and is still
                ' returned below.
                tempConfig = Nothing

            End If


        Catch ex As Exception
            ' Any failure propagates to the caller, for example a column name that is missing from
            ' the row; nothing is handled in this method.
            Throw ex

        End Try
        ' Every path that does not throw returns the argument, whether or not it was filled.
        Return ConfiguracionInfo
    End Function

    ''' <summary>
    ''' Loads the row whose "Nombre Empresa" equals the key. On no match it returns a new, unfilled
    ''' instance rather than Nothing. A null Attemps reads as 1, as in the other loader.
    ''' </summary>
    Public Function GetConfiguracionInterfaseByClave(ClaveConfiguracion As String) As CLS_ConfiguracionInfo
        Dim sqlToSelect As String = String.Empty
        ' The result object is created up front, so every path that does not throw returns it,
        ' filled only when a row matched.
        Dim ConfiguracionInfo As New CLS_ConfiguracionInfo()
        Try


            Dim drConfig As DataRow
            Dim tempConfig As CLS_ConfiguracionInfo
            Dim dtConfigurationResult As DataTable

            Dim header As New CLS_MAESTRA()
            ' This is the same table-name lookup as in the other loader, using the same connection
            ' string.
            header.ConnectionString = ConnectionString
            Dim tableHeader As String = header.GetHeaderTableName(m_BookNamePrefix)

            Dim TableName As String = tableHeader
            Dim AutoStart As String = "AutoStart"
            ' The key is embedded in the SQL text with each single quote doubled, so a key like
            ' Suc'A becomes Suc''A and stays inside the literal. If several rows share the key,
            ' only the first one returned is used.
            sqlToSelect = String.Format("select * from {0} where {1}='{2}'", TableName, "Nombre Empresa", Replace(ClaveConfiguracion, "'", "''"))


            dtConfigurationResult = ExecuteDatatable(sqlToSelect, Nothing, Nothing)
            If dtConfigurationResult IsNot Nothing And dtConfigurationResult.Rows.Count > 0 Then

                drConfig = dtConfigurationResult.Rows(0)
                ' The field mapping is the same as in the first loader, except that Attemps is
                ' read last. Keep both lists in step when a column is added.
                tempConfig = ConfiguracionInfo
                tempConfig.Id = CInt(IIf(Not IsDBNull(drConfig("Id")), drConfig("Id"), 0))
                tempConfig.SucursalPrefix = drConfig("Nombre Empresa").ToString().Trim()
                tempConfig.InputDirectory = drConfig("ImportDirectorio").ToString().Trim()
                tempConfig.OutputDirectory = drConfig("ExportDirectorio").ToString().Trim()
                tempConfig.TempDirectory = drConfig("ImportTempDirectorio").ToString().Trim()
                tempConfig.DefaultMail = drConfig("MailEmisor").ToString().Trim()
                tempConfig.ErrorMailAdmon = drConfig("ErrorMailAdmon").ToString().Trim()
                tempConfig.MessageToClient = drConfig("MessageToClient").ToString().Trim()
                'Facturas
                tempConfig.AutomaticSendToMailFactura = CBool(IIf(drConfig("AutomaticAutomaticSendToMailFactura").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.AutomaticSendToPrinterFactura = CBool(IIf(drConfig("AutomaticAutomaticSendToPrinterFactura").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.PrinterNameFacturas = drConfig("CFDPrinterName").ToString().Trim()

                tempConfig.PrinterNameFacturasAux = drConfig("CFDPrinterNameAux").ToString().Trim()
                ' Copy counts get the same default of 1 and the same clamp as in the other loader,
                ' so a stored 0 becomes 1.
                tempConfig.NumberOfCopiesFactura = CInt(IIf(Not IsDBNull(drConfig("NumberOfCopiesFactura")), drConfig("NumberOfCopiesFactura"), 1))
                tempConfig.NumberOfCopiesFactura = CInt(IIf(tempConfig.NumberOfCopiesFactura <= 0, 1, tempConfig.NumberOfCopiesFactura))
                'Notas
                tempConfig.AutomaticSendToMailNota = CBool(IIf(drConfig("AutomaticSendToMailNotaCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.AutomaticSendToPrinterNota = CBool(IIf(drConfig("AutomaticSendToPrinterNotaCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.PrinterNameNotas = drConfig("CFDNotasPrinterName").ToString().Trim()
                tempConfig.NumberOfCopiesNotas = CInt(IIf(Not IsDBNull(drConfig("NumberOfCopiesNotas")), drConfig("NumberOfCopiesNotas"), 1))
                tempConfig.NumberOfCopiesNotas = CInt(IIf(tempConfig.NumberOfCopiesNotas <= 0, 1, tempConfig.NumberOfCopiesNotas))

                Dim tmpautoStart As String
                tmpautoStart = drConfig(AutoStart).ToString.ToUpper.Trim()

                tempConfig.AutoStart = IIf(tmpautoStart = "VERDADERO", True, False)
                ' Enum and integer flag columns use the same null-to-0 conversions as in the other
                ' loader.
                tempConfig.InterfaseType = CType(IIf(Not IsDBNull(drConfig("InterfaseType")), drConfig("InterfaseType"), 0), CLS_ConfiguracionInfo.eInterfaseType)
                tempConfig.ImportProcess = CType(IIf(Not IsDBNull(drConfig("ImportProcess")), drConfig("ImportProcess"), 0), CLS_ConfiguracionInfo.eImportProcess)
                tempConfig.AutoSaveClients = CType(IIf(Not IsDBNull(drConfig("AutoSaveClients")), drConfig("AutoSaveClients"), 0), Boolean)
                tempConfig.AutoSaveProducts = CType(IIf(Not IsDBNull(drConfig("AutoSaveProducts")), drConfig("AutoSaveProducts"), 0), Boolean)

                tempConfig.AutoPrintPreInvoice = CType(IIf(Not IsDBNull(drConfig("AutoPrintPreInvoice")), drConfig("AutoPrintPreInvoice"), 0), Boolean)
                If Not IsDBNull(drConfig("ProcessOption")) Then
                    ' As in the other loader, a null ProcessOption leaves FeedBackProcess at the
                    ' freshly created instance's value.
                    tempConfig.FeedBackProcess = CType(drConfig("ProcessOption"), CLS_ConfiguracionInfo.eFeedBackProcess)
                End If
                tempConfig.Encoding = CType(IIf(Not IsDBNull(drConfig("Encoding")), drConfig("Encoding"), 0), CLS_ConfiguracionInfo.eEncodingType)
                tempConfig.AutomaticSendToMailPagos = CBool(IIf(drConfig("AutomaticSendToMailPagosCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.AutomaticSendToPrinterPagos = CBool(IIf(drConfig("AutomaticSendToPrinterPagosCD").ToString().Trim().ToUpper() = "VERDADERO", True, False))
                tempConfig.SavePrepago = If(Not IsDBNull(drConfig("SavePrepago")), CBool(drConfig("SavePrepago")), 0)
                ' As in the other loader, non-positive values are kept; only null is replaced.
                tempConfig.Attemps = CInt(IIf(Not IsDBNull(drConfig("Attemps")), drConfig("Attemps"), 1))
            Else
                ' When no row matches the key, only the local alias is cleared, and the empty
                ' instance created above is returned.
                tempConfig = Nothing

            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return ConfiguracionInfo
    End Function

    ''' <summary>
    ''' Builds one column/value pair per setting and appends a record to the book. Id is not sent,
    ''' and the method returns whatever Functions.InsertinBook gives back. A Nothing argument is
    ''' rejected with an exception.
    ''' </summary>
    Public Function Insert(ByVal ConfiguracionInfo As CLS_ConfiguracionInfo) As Integer
        Dim LastInsertId As Integer
        Dim fieldValues As List(Of CLS_FieldValues)
        Dim config As CLS_ConfiguracionInfo
        Try

            If Not ConfiguracionInfo Is Nothing Then

                fieldValues = New List(Of CLS_FieldValues)()

                config = ConfiguracionInfo

                ' True flags are written as VERDADERO, the only text the loaders read as True, and
                ' false flags as eFalse. Every value is passed as a string, and the field type
                ' tells the book how to store it.
                fieldValues.Add(New CLS_FieldValues("AutomaticAutomaticSendToMailFactura", CStr(IIf(config.AutomaticSendToMailFactura, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToMailNotaCD", CStr(IIf(config.AutomaticSendToMailNota, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutomaticAutomaticSendToPrinterFactura", CStr(IIf(config.AutomaticSendToPrinterFactura, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToPrinterNotaCD", CStr(IIf(config.AutomaticSendToPrinterNota, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutoStart", CStr(IIf(config.AutoStart, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                ' Nombre Empresa is also the lookup key for GetConfiguracionInterfaseByClave, so
                ' this value decides which key finds the record later.
                fieldValues.Add(New CLS_FieldValues("Nombre Empresa", config.SucursalPrefix, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("MailEmisor", config.DefaultMail, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' CStr of an enum yields its numeric code, which matches the Integer field type
                ' and the numeric cast the loaders apply on read.
                fieldValues.Add(New CLS_FieldValues("ProcessOption", CStr(config.FeedBackProcess), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("ImportProcess", CStr(config.ImportProcess), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("ImportDirectorio", config.InputDirectory, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("InterfaseType", CStr(config.InterfaseType), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("MessageToClient", config.MessageToClient, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' Copy counts are written as given, without the minimum of 1 that the loaders
                ' enforce, so a 0 stored here reads back as 1.
                fieldValues.Add(New CLS_FieldValues("NumberOfCopiesFactura", CStr(config.NumberOfCopiesFactura), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("NumberOfCopiesNotas", CStr(config.NumberOfCopiesNotas), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("ExportDirectorio", config.OutputDirectory, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("CFDPrinterName", config.PrinterNameFacturas, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("CFDNotasPrinterName", config.PrinterNameNotas, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("CFDPrinterNameAux", config.PrinterNameFacturasAux, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("ImportTempDirectorio", config.TempDirectory, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' These flags go out as 1 or 0, the integer form that the loaders convert back to
                ' Boolean, not the VERDADERO text used for the send flags.
                fieldValues.Add(New CLS_FieldValues("AutoSaveClients", CStr(IIf(config.AutoSaveClients, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("AutoSaveProducts", CStr(IIf(config.AutoSaveProducts, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("AutoPrintPreInvoice", CStr(IIf(config.AutoPrintPreInvoice, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("Encoding", CStr(config.Encoding), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("Attemps", CStr(config.Attemps), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToPrinterPagosCD", CStr(IIf(config.AutomaticSendToPrinterPagos, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToMailPagosCD", CStr(IIf(config.AutomaticSendToMailPagos, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                ' SavePrepago also goes out as 1 or 0, which matches the CBool conversion the
                ' loaders apply.
                fieldValues.Add(New CLS_FieldValues("SavePrepago", CStr(If(config.SavePrepago, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))

                ' This only clears the local alias; the caller's object is not changed.
                config = Nothing

                ' InsertinBook receives the prefix, not a resolved table name; only the loaders do
                ' the name lookup through CLS_MAESTRA.
                LastInsertId = Functions.InsertinBook(m_BookNamePrefix, fieldValues, Nothing)

                Return LastInsertId
            Else
                ' This is thrown inside the Try, so the Catch below wraps it, and the caller sees
                ' this text after the insert error prefix.
                Throw New Exception("No fue posible insertar en la base de datos. El objeto no puede ser nulo.")
            End If

        Catch ex As Exception
            ' Every failure is echoed to the console and raised again as a plain Exception that
            ' carries only the combined message. The original exception is not attached as an
            ' inner exception.
            Dim msj = String.Format("Error al tratar de insertar en la base de datos: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)

        End Try
        Return LastInsertId
    End Function

    ''' <summary>
    ''' Writes every setting back to the record identified by ConfigurationInfo.Id and returns
    ''' whatever Functions.UpdateinBook returns. The field list is Insert's plus Id, so a column
    ''' added to one writer must also be added to the other and to both loaders.
    ''' </summary>
    Public Function Update(ConfigurationInfo As CLS_ConfiguracionInfo) As Integer
        Dim fieldValues As List(Of CLS_FieldValues)
        Dim config As CLS_ConfiguracionInfo
        Try

            If Not ConfigurationInfo Is Nothing Then

                config = ConfigurationInfo


                fieldValues = New List(Of CLS_FieldValues)()

                ' Unlike Insert, Id is sent as a field as well as passed as the record key below.
                ' It normally comes from a loader, which sets 0 when the Id cell is null.
                fieldValues.Add(New CLS_FieldValues("Id", CStr(config.Id), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToMailNotaCD", CStr(IIf(config.AutomaticSendToMailNota, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutomaticAutomaticSendToMailFactura", CStr(IIf(config.AutomaticSendToMailFactura, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))

                fieldValues.Add(New CLS_FieldValues("AutomaticAutomaticSendToPrinterFactura", CStr(IIf(config.AutomaticSendToPrinterFactura, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToPrinterNotaCD", CStr(IIf(config.AutomaticSendToPrinterNota, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutoStart", CStr(IIf(config.AutoStart, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("Nombre Empresa", config.SucursalPrefix, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("MailEmisor", config.DefaultMail, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("ProcessOption", CStr(config.FeedBackProcess), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("ImportProcess", CStr(config.ImportProcess), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("ImportDirectorio", config.InputDirectory, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("InterfaseType", CStr(config.InterfaseType), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("MessageToClient", config.MessageToClient, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                ' As in Insert, copy counts are sent without any clamp.
                fieldValues.Add(New CLS_FieldValues("NumberOfCopiesFactura", CStr(config.NumberOfCopiesFactura), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("NumberOfCopiesNotas", CStr(config.NumberOfCopiesNotas), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("ExportDirectorio", config.OutputDirectory, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("CFDPrinterName", config.PrinterNameFacturas, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("CFDNotasPrinterName", config.PrinterNameNotas, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                fieldValues.Add(New CLS_FieldValues("CFDPrinterNameAux", config.PrinterNameFacturasAux, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                fieldValues.Add(New CLS_FieldValues("ImportTempDirectorio", config.TempDirectory, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))

                fieldValues.Add(New CLS_FieldValues("AutoSaveClients", CStr(IIf(config.AutoSaveClients, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("AutoSaveProducts", CStr(IIf(config.AutoSaveProducts, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("AutoPrintPreInvoice", CStr(IIf(config.AutoPrintPreInvoice, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("Encoding", CStr(config.Encoding), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))
                fieldValues.Add(New CLS_FieldValues("Attemps", CStr(config.Attemps), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))

                ' The payment flag columns must match the PagosCD names that both loaders read.
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToPrinterPagosCD", CStr(IIf(config.AutomaticSendToPrinterPagos, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))
                fieldValues.Add(New CLS_FieldValues("AutomaticSendToMailPagosCD", CStr(IIf(config.AutomaticSendToMailPagos, "VERDADERO", eFalse)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[String]))

                fieldValues.Add(New CLS_FieldValues("SavePrepago", CStr(If(config.SavePrepago, 1, 0)), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.[Integer]))

                ' The prefix and Id select the record, and the Nothing argument mirrors the one
                ' passed to InsertinBook.
                Dim result = Functions.UpdateinBook(m_BookNamePrefix, fieldValues, Nothing, ConfigurationInfo.Id)

                Return result
            Else
                ' This is thrown inside the Try, so the Catch wraps it with the update error
                ' prefix.
                Throw New Exception("No fue posible actualizar en la base de datos. El objeto no puede ser nulo.")
            End If

        Catch ex As Exception
            ' Update failures are wrapped the same way as in Insert, keeping only the message
            ' text.
            Dim msj = String.Format("Error al tratar de actualizar en la base de datos: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)

        End Try
    End Function
End Class
