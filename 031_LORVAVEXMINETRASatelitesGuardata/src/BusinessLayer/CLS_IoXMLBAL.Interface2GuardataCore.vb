' Moves CFDI comprobantes into Guardata: it saves payment complements, builds the gMaestra master
' record and its log entry from a source comprobante, stores payroll receipts and processes
' batches of cancelled documents. Save_Pago_Guardata and StartCancelacion are the entry points.
' Each opens a CLS_SqlCommandWithTransaction, reads the source comprobante through
' GetComprobanteInfo, marks it as sent with UpdateComprobanteTable, and saves a CLS_BitacoraInfo
' on both success and failure, built by FillBitacoraObject where possible. FillgMaestraObject
' calls FillReciboObject for payroll and reads payment data from the downloaded XML. Several steps
' pass XML through temporary files in the current directory and delete them right after use.
Imports System.Xml
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cartapoarte
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.nomina12
Imports LORVAVEX.NOTARIO.Core.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Utils

Namespace BusinessLayer
Partial Public Class CLS_IoXMLBAL

#Region "CLS_Interface2GuardataCore"
    Partial Public Class CLS_Interface2GuardataCore

#Region "Save_Pago_Guardata"

        ''' <summary>
        ''' Saves a payment complement identified by UUID unless Guardata already holds it. In that
        ''' case it only flags the source comprobante and logs the duplicate. Errors are caught,
        ''' rolled back and written to the log instead of being thrown.
        ''' </summary>
        Public Function Save_Pago_Guardata(ByVal Origen As String, ByVal GuardataonnectionString As String, ByVal Num_Doc As String, ByVal UUID As String, ByVal XML As String) As Integer
            Dim result As Integer = 0
            Dim Seriefolio As String = ""
            Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
            Dim Transaction As New CLS_SqlCommandWithTransaction(GuardataonnectionString)
            Dim BitacoraBAL As New CLS_BitacoraBAL With {.ConnectionString = GuardataonnectionString}
            Dim BitacoraInfo As New CLS_BitacoraInfo
            Try
                Dim gComprobanteBAL As New CLS_gComprobanteBAL
                Dim gComprobanteInfo As New CLS_gComprobanteInfo
                Dim ReciboBal As New CLS_ReciboBAL
                ComprobanteInfo = New CLS_ComprobanteInfo
                Dim ComprobanteDT As DataTable = Nothing
                Dim cRecepcionPagoBAL As New CLS_RecepcionPagosBAL()
                Dim CLS_ComplementosPagosBAL_ As New CLS_ComplementosPagosBAL()
                Dim DoctsRelacionados As New List(Of CLS_DoctoRelacionado)
                Dim MontoTotalRelacion As Double = 0
                Dim gMaestraBAL As New CLS_gMaestraBAL
                BitacoraInfo = New CLS_BitacoraInfo
                ' The transaction created in the declarations is disposed and replaced here, so
                ' every step below uses this second instance on the same connection string.
                Transaction.Dispose()
                Transaction = New CLS_SqlCommandWithTransaction(GuardataonnectionString)
                ' A null or empty UUID skips all work: nothing is logged and the method returns 0.
                If String.IsNullOrEmpty(UUID) = False Then
                    'IF DOESN'T EXISTS YET ON COMPLEMENTOS PAGOS GUARDATA.
                    If CLS_ComplementosPagosBAL_.GetCompPagoByOperationID(UUID, GuardataonnectionString) = False OrElse CLS_ComplementosPagosBAL_.GetComprobantesByUUID(UUID, GuardataonnectionString).Rows.Count = 0 Then

                        ' The commit happens before Save3_3Pagos, which gets the connection string
                        ' rather than this transaction, so the receipt save is not covered by it.
                        Transaction.CommitTransaction()

                        ' Num_Doc must parse as Int32. A value such as "abc" raises a
                        ' FormatException, which the Catch logs, and the method returns 0.
                        ReciboBal.Save3_3Pagos(XML, Convert.ToInt32(Num_Doc), GuardataonnectionString, False)
                        result = 1
                    Else
                        ' The duplicate branch loads the existing master record so the log entry
                        ' can carry its ID, file name and XML.
                        Dim gMaestraInfo As CLS_gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, Transaction)
                        ComprobanteInfo = GetComprobanteInfo(Origen, UUID)

                        ' Only Clientes and Proveedores comprobantes are written back with
                        ' IsInGuardata set; other origins only change the in-memory object.
                        UpdateComprobanteTable(ComprobanteInfo, Origen, Transaction)

                        BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                        BitacoraInfo.Message = "Ya existe el complemento pago"
                        ' The transaction is committed before the log save, so the log row is
                        ' written outside it.
                        Transaction.CommitTransaction()
                        BitacoraBAL.Save(BitacoraInfo)

                    End If
                End If
            Catch ex As Exception
                Transaction.RollBackTransaction()
                ' Fills generic log fields when no step built the entry, for example when the
                ' failure happened before FillBitacoraObject ran. In that case the file name is
                ' the comprobante's series, if one was loaded.
                If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                    BitacoraInfo.Evento = "Envío a Guardata"
                    BitacoraInfo.FechaDeEvento = Now.Date
                    BitacoraInfo.FechaImportacion = Now.Date
                    If Not ComprobanteInfo Is Nothing Then
                        BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                    End If
                    BitacoraInfo.IdgMaestra = 0
                    BitacoraInfo.Origen = Origen
                    BitacoraInfo.Usuario = gUsuario.Login
                    BitacoraInfo.XML = "0"
                End If
                BitacoraInfo.Message = ex.Message
                BitacoraBAL.Save(BitacoraInfo)
            Finally
                If Transaction IsNot Nothing Then
                    Transaction.Dispose()
                End If
            End Try
            ' 1 means a new complement was saved. 0 covers an empty UUID, an existing complement,
            ' or a caught error.
            Return result

        End Function

#End Region

#Region "Metodos genericos"
        ''' <summary>
        ''' Builds a success log entry from a master record. Callers replace Message when the
        ''' outcome differs, as the duplicate paths do.
        ''' </summary>
        Public Function FillBitacoraObject(ByVal gMaestraInfo As CLS_gMaestraInfo) As CLS_BitacoraInfo
            Dim BitacoraInfo As New CLS_BitacoraInfo
            With BitacoraInfo
                .FechaImportacion = Now.Date
                .FechaDeEvento = Now.Date
                ' The file name is Serie followed by Folio, so Serie "A" and Folio "15" give
                ' "A15.xml".
                .FileName = $"{gMaestraInfo.Serie}{gMaestraInfo.Folio}.xml"
                .IdgMaestra = gMaestraInfo.ID
                .Message = "Importado ok"
                .Origen = gMaestraInfo.Origen
                .Usuario = gUsuario.Login
                .XML = gMaestraInfo.XML
                ' Any origin other than the three listed leaves FullFileName unset.
                Select Case .Origen
                    Case "Clientes"
                        .FullFileName = "Importado desde Facturak"
                    Case "Recibos de Nómina"
                        .FullFileName = "Importado desde ReciboNet"
                    Case "Proveedores"
                        .FullFileName = "Importado desde ValidaNet"
                End Select
                .Evento = "Envío a Guardata"
                ' Replaces the date-only value set above with the current date and time, so the
                ' saved event time includes the hour.
                .FechaDeEvento = Now
            End With
            Return BitacoraInfo
        End Function

        ''' <summary>
        ''' Turns a source comprobante into a gMaestra record. It picks the date to file it under,
        ''' sets validity, copies amounts, adds payroll or payment details parsed from the XML, and
        ''' assigns the origin's "Sin Clasificar" grouping. Any failure throws to the caller.
        ''' </summary>
        Public Function FillgMaestraObject(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String, ByVal GuardataonnectionString As String) As CLS_gMaestraInfo
            Try
                Dim gMaestraInfo As New CLS_gMaestraInfo
                Dim IoXml = New CLS_IoXMLBAL
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim AgrupacionesBal As New CLS_AgrupacionesBAL With {.ConnectionString = GuardataonnectionString}
                Dim GeneralConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = GuardataonnectionString}
                Dim GeneralConfigInfo As CLS_GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfig()
                Dim fecha As Date = Nothing
                ' The general configuration decides whether the stamping date or the invoice date
                ' drives the month and year below. Only the exact text "Fecha de Timbrado" selects
                ' the stamping date.
                If String.Compare(GeneralConfigInfo.TipoFecha, "Fecha de Timbrado") = 0 Then
                    fecha = ComprobanteInfo.FechaTimbrado
                Else
                    fecha = ComprobanteInfo.InvoiceDate
                End If
                ' Dates before 2009 are rejected, including an unset Date (year 1). The message
                ' names the date type so the user can change it in the configuration.
                If fecha.Year < 2009 Then
                    Throw New Exception($"La ""{GeneralConfigInfo.TipoFecha} : {fecha}"" del comprobante {ComprobanteInfo.FolioNumber} es invalida favor de modificar el tipo de fecha de importación en Guardata.{vbNewLine}No se importará este comprobante.")
                End If
                '-- validation ---------------------------------------
                Select Case Origen
                    ' Clientes and payroll records are marked valid outright, Proveedores copies
                    ' the comprobante's own IsValid, and any other Origen leaves both fields at
                    ' their defaults.
                    Case "Clientes"
                        gMaestraInfo.Informacion = "Documento valido."
                        gMaestraInfo.IsValid = True
                    Case "Proveedores"
                        gMaestraInfo.IsValid = ComprobanteInfo.IsValid
                        If ComprobanteInfo.IsValid = True Then
                            gMaestraInfo.Informacion = "Documento Valido."
                        Else
                            gMaestraInfo.Informacion = "No se ha validado el documento."
                        End If
                    Case "Recibos de Nómina"
                        gMaestraInfo.Informacion = "Documento Valido."
                        gMaestraInfo.IsValid = True
                End Select

                '-- Basic information ---------------------------------------------------
                gMaestraInfo.VersionCFDI = ComprobanteInfo.Version
                gMaestraInfo.FechaFacturacion = ComprobanteInfo.InvoiceDate
                gMaestraInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                gMaestraInfo.Origen = Origen
                gMaestraInfo.uuid = ComprobanteInfo.UUID
                gMaestraInfo.Serie = ComprobanteInfo.FolioSeries
                gMaestraInfo.Folio = ComprobanteInfo.FolioNumber
                gMaestraInfo.RFCEmisor = ComprobanteInfo.EmisorRFC
                gMaestraInfo.RFCReceptor = ComprobanteInfo.ReceptorRfc
                gMaestraInfo.RazonSocialEmisor = ComprobanteInfo.EmisorName
                gMaestraInfo.RazonSocialReceptor = ComprobanteInfo.ReceptorName
                ' Foreign-currency amounts are divided by the exchange rate: Total 2000 with
                ' Paridad 20 stores 100. A rate of 1 or less, including 0, copies the amounts
                ' unchanged, so there is no division by zero.
                If ComprobanteInfo.Paridad > 1 Then
                    gMaestraInfo.Total = ComprobanteInfo.Total / ComprobanteInfo.Paridad
                    gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal / ComprobanteInfo.Paridad
                    gMaestraInfo.Iva = ComprobanteInfo.Iva / ComprobanteInfo.Paridad
                Else
                    gMaestraInfo.Total = ComprobanteInfo.Total
                    gMaestraInfo.Subtotal = ComprobanteInfo.SubTotal
                    gMaestraInfo.Iva = ComprobanteInfo.Iva
                End If
                gMaestraInfo.XML = ComprobanteInfo.CFDXML
                gMaestraInfo.Mes = IoXml.GetMonthName(fecha)
                gMaestraInfo.Año = fecha.Year
                gMaestraInfo.Moneda = ComprobanteInfo.Moneda
                gMaestraInfo.TipoDeCambio = ComprobanteInfo.Paridad
                gMaestraInfo.Cancelado = ComprobanteInfo.IsCancelled
                ' A cancelled comprobante overrides the validation text set above with "Cancelado"
                ' and keeps its cancellation acknowledgement.
                If ComprobanteInfo.IsCancelled Then
                    gMaestraInfo.Informacion = "Cancelado"
                    gMaestraInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                    gMaestraInfo.Cancelado = True
                End If
                If gMaestraInfo.Origen = "Recibos de Nómina" Then
                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim ReciboBal As New CLS_ReciboBAL
                    ' DownloadXml returns a file path, which ReadXml loads into a DataSet whose
                    ' tables are named after the XML elements.
                    Dim files As String = gMaestraBAL.DownloadXml(gMaestraInfo.XML)
                    ' ClaveNomina receives the key returned by ReciboBal.Save for the stored
                    ' receipt.
                    gMaestraInfo.ClaveNomina = FillReciboObject(gMaestraInfo.XML, GuardataonnectionString, gMaestraInfo.uuid)

                    Dim ds As New DataSet
                    ds.ReadXml(files)
                    If ds IsNot Nothing Then
                        If ds.Tables.Contains("Nomina") Then
                            If ds.Tables("Nomina").Rows.Count > 0 Then
                                If ds.Tables("Nomina").Columns.Contains("Version") Then
                                    ' Only the first Nomina row is checked. Version "1.2" uses the
                                    ' 1.2 filler and any other value uses the older one. If there
                                    ' is no Version column, neither runs.
                                    If ds.Tables("Nomina").Rows(0)("Version").ToString() = "1.2" Then
                                        ReciboBal.FillgMaestraObjectWithRecibo12(gMaestraInfo, files)
                                    Else
                                        ReciboBal.FillgMaestraObjectWithRecibo(gMaestraInfo, files)
                                    End If

                                End If
                            End If
                        End If
                    End If

                    ' Delete failures are ignored so a leftover temporary file does not abort the
                    ' import.
                    Try
                        File.Delete(files)
                    Catch ep As Exception

                    End Try

                End If

                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                ' The type is stored in lower case, which is why the payment check below compares
                ' in upper case.
                gMaestraInfo.TipoComprobante = TipoComprobanteInfo.TipoCfd.ToString.ToLower
                '------------------------------------------------------------------
                ' Agrupaciones
                Dim AgrupacionInfo As CLS_AgrupacionesInfo = AgrupacionesBal.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante)


                ' For payments, the first Pago row supplies date, amount and form of payment. Only
                ' the FechaPago column is checked, and Monto and FormaDePagoP are read directly.
                If gMaestraInfo.TipoComprobante.ToUpper = "PAGO" Then
                    Dim gMaestraBAL As New CLS_gMaestraBAL
                    Dim files As String = gMaestraBAL.DownloadXml(gMaestraInfo.XML)

                    Dim gComplementosPagosBAL As New CLS_ComplementosPagosBAL()
                    Dim ds As New DataSet
                    ds.ReadXml(files)
                    If ds IsNot Nothing Then
                        If ds.Tables.Contains("Pago") Then
                            If ds.Tables("Pago").Rows.Count > 0 Then
                                If ds.Tables("Pago").Columns.Contains("FechaPago") Then
                                    gMaestraInfo.FechaPago = ds.Tables("Pago").Rows(0)("FechaPago")
                                    gMaestraInfo.MontoPago = ds.Tables("Pago").Rows(0)("Monto")
                                    gMaestraInfo.FormaDePago = ds.Tables("Pago").Rows(0)("FormaDePagoP")

                                End If
                            End If
                        End If
                    End If
                    Try
                        File.Delete(files)
                    Catch ep As Exception

                    End Try

                End If

                ' A missing grouping, or one whose Id equals its type's default value, stops the
                ' import with a message asking the user to create it.
                If Not AgrupacionInfo Is Nothing AndAlso AgrupacionInfo.Id <> Nothing Then
                    gMaestraInfo.AgrupacionId = AgrupacionInfo.Id
                Else
                    Throw New Exception($"No pude encontrar la agrupación 'Sin Clasificar' del Origen [{gMaestraInfo.Origen}] del TipoComprobante [{gMaestraInfo.TipoComprobante}]. Darla de alta en la configuracion de agrupaciones.")
                End If

                Return gMaestraInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up the source comprobante in the system database. Proveedores reads the
        ''' eFact_ReceivedCFD table, Clientes and payroll use the default lookup, and any other
        ''' Origen returns Nothing.
        ''' </summary>
        Public Function GetComprobanteInfo(ByVal Origen As String, ByVal uuid As String) As CLS_ComprobanteInfo
            Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
            Select Case Origen
                Case "Clientes"
                    Return ComprobanteBAL.GetComprobante(uuid)
                Case "Proveedores"
                    Return ComprobanteBAL.GetComprobante(uuid, "eFact_ReceivedCFD")
                Case "Recibos de Nómina"
                    'No existe tabla de recibos en Facturak
                    Return ComprobanteBAL.GetComprobante(uuid)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Same lookups as the two-argument overload, chosen by Origen in the same way.
        ''' </summary>
        Public Function GetComprobanteInfo(ByVal Origen As String, ByVal uuid As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_ComprobanteInfo
            Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
            Select Case Origen
                Case "Clientes"
                    Return ComprobanteBAL.GetComprobante(uuid)
                Case "Proveedores"
                    Return ComprobanteBAL.GetComprobante(uuid, "eFact_ReceivedCFD")
                Case "Recibos de Nómina"
                    'No existe tabla de recibos en Facturak
                    Return ComprobanteBAL.GetComprobante(uuid)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets IsInGuardata on the object for every origin but saves it only for Clientes and
        ''' Proveedores, each to its own table.
        ''' </summary>
        Public Sub UpdateComprobanteTable(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String)
            Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
            ComprobanteInfo.IsInGuardata = True
            Select Case Origen
                Case "Clientes"
                    ComprobanteBAL.Save(ComprobanteInfo)
                Case "Proveedores"
                    ComprobanteBAL.Save(ComprobanteInfo, "eFact_ReceivedCFD")
            End Select
        End Sub

        ''' <summary>
        ''' Same as the overload above, but the save runs inside the caller's transaction and
        ''' commits or rolls back with it.
        ''' </summary>
        Public Sub UpdateComprobanteTable(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Origen As String, ByVal Transaction As CLS_SqlCommandWithTransaction)
            ComprobanteInfo.IsInGuardata = True
            Select Case Origen
                Case "Clientes"
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                    ComprobanteBAL.Save(ComprobanteInfo, Transaction)
                Case "Proveedores"
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL()
                    ComprobanteBAL.Save(ComprobanteInfo, "eFact_ReceivedCFD", Transaction)
            End Select
        End Sub

#End Region

#Region "Tratamiento de Recibos"

        ''' <summary>
        ''' Stores a payroll receipt from raw XML and returns the key that ReciboBal.Save gives
        ''' back, which FillgMaestraObject keeps as ClaveNomina.
        ''' </summary>
        Public Function FillReciboObject(ByVal xml As String, ByVal GuardataonnectionString As String, ByVal UUID As String) As String
            Try
                Dim xmlDoc As New XmlDocument
                xmlDoc.LoadXml(xml)
                ' The XML goes through a fixed file, Recibo.xml, in the current directory because
                ' the Comprobante type and ReciboBal.Save both read from a path.
                Dim xmlPath As String = $"{Path.Combine(Environment.CurrentDirectory, "Recibo")}.xml"
                xmlDoc.Save(xmlPath)
                ' The file is parsed with the CFDI 3.2 Comprobante model before being saved.
                Dim Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(xmlPath)

                Dim ReciboBal As New CLS_ReciboBAL With {.ConnectionString = GuardataonnectionString}
                Dim ClaveNomina As String = ""
                Dim Pk As String = ReciboBal.Save(xmlPath, Comprobante, ClaveNomina, UUID)
                Try
                    File.Delete(xmlPath)
                Catch ex As Exception

                End Try
                Return Pk
            Catch ex As Exception
                ' Only the message is kept; the new exception carries no inner exception.
                Throw New Exception(ex.Message)

            End Try

        End Function

#End Region

#Region "Tratamiento de Cancelaciones"

        ''' <summary>
        ''' Marks a semicolon-separated list of UUIDs as cancelled in Guardata and processes each
        ''' one in its own transaction. A failure only rolls back that UUID and records it in the
        ''' returned table.
        ''' </summary>
        Public Function StartCancelacion(ListUUID As String, ConnectionString As String, splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager, Origen As String, ByRef Counter As Integer) As Hashtable
            Try
                Dim ItemNotTransfer As New Hashtable
                Dim UUIDs() As String
                ' "u1;u2" gives two entries, and a trailing semicolon adds an empty entry that
                ' goes through the same steps.
                UUIDs = ListUUID.Split(";")
                Dim gMaestraBAL As New CLS_gMaestraBAL
                Dim gMaestraInfo As CLS_gMaestraInfo
                Dim BitacoraBAL As New CLS_BitacoraBAL
                Dim BitacoraInfo As New CLS_BitacoraInfo
                Dim gComprobanteBAL As New CLS_gComprobanteBAL
                Dim gComprobanteInfo As New CLS_gComprobanteInfo
                For Each UUID As String In UUIDs

                    Dim ComprobanteInfo As New CLS_ComprobanteInfo
                    BitacoraInfo = New CLS_BitacoraInfo
                    ' One transaction per UUID lets earlier successes stay committed when a later
                    ' item fails.
                    Dim Transaction As New CLS_SqlCommandWithTransaction(ConnectionString)
                    Try
                        ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                        If ComprobanteInfo IsNot Nothing Then
                            gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID, Transaction)
                            ' The cancelled flag is set before branching, so both the update path
                            ' and the insert path persist it.
                            ComprobanteInfo.IsCancelledInGuardata = True
                            If gMaestraInfo IsNot Nothing AndAlso gMaestraInfo.ID > 0 Then
                                'UPDATE RECORD
                                UpdateComprobanteTable(ComprobanteInfo, Origen, Transaction)
                                ' FillgMaestraObject returns a new object, so the existing ID is
                                ' copied back before Save receives it.
                                Dim gMaestraID As Integer = gMaestraInfo.ID
                                gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                                gMaestraInfo.ID = gMaestraID
                                gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction)
                                BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                BitacoraInfo.Message = "Ya existe el comprobante"
                                Transaction.CommitTransaction()
                                ' DoEvents lets the Windows Forms UI repaint between items of a
                                ' long batch.
                                System.Windows.Forms.Application.DoEvents()
                            Else
                                ' With no existing master record, the comprobante is flagged, a
                                ' new master row is saved, and a gComprobante row linked to the
                                ' new ID stores the XML.
                                UpdateComprobanteTable(ComprobanteInfo, Origen, Transaction)
                                gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                                gMaestraInfo.ID = gMaestraBAL.Save(gMaestraInfo, Nothing, Transaction)
                                BitacoraInfo = FillBitacoraObject(gMaestraInfo)
                                gComprobanteInfo = CreategComprobanteObject(gMaestraInfo.ID, gMaestraInfo.XML)
                                gComprobanteBAL.Save(gComprobanteInfo, Transaction)
                                BitacoraInfo = FillBitacoraObject(gMaestraInfo)

                                Transaction.CommitTransaction()
                                'DOWNLOAD XML IS NECESSARY IN ORDER TO buildtheMODELData
                                Dim xDoc As New XmlDocument
                                xDoc.LoadXml(gMaestraInfo.XML)
                                ' FillAdditionalBooks reads the XML from FacturaPDF.xml. This work
                                ' happens after the commit, so it is not part of the transaction.
                                xDoc.Save(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                Dim CLS_AdditionalComponentsBAL_ As New CLS_AdditionalComponentsBAL With {.ConnectionString = ConnectionString}
                                CLS_AdditionalComponentsBAL_.FillAdditionalBooks(Origen, Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)
                                Try
                                    System.IO.File.Delete(Path.Combine(Environment.CurrentDirectory, "FacturaPDF.xml"))
                                Catch ex As Exception
                                    ' A delete failure here is rethrown to the per-UUID Catch,
                                    ' which lists the UUID as not transferred even though its data
                                    ' was already committed.
                                    Throw ex
                                End Try

                                ' Counter counts only newly inserted records; UUIDs that already
                                ' had a master record are updated but not counted.
                                Counter += 1
                                System.Windows.Forms.Application.DoEvents()
                            End If
                        Else
                            ' A comprobante that cannot be found is treated as a failure, so it is
                            ' logged and appears in the returned table.
                            Throw New Exception("No se ha podido obtener la información del comprobante.")

                        End If
                    Catch ex As Exception
                        Transaction.RollBackTransaction()
                        ' ItemNotTransfer is keyed by UUID, so if the same UUID appears twice in
                        ' the list and fails both times, the later message replaces the earlier.
                        ItemNotTransfer(UUID) = ex.Message
                        If BitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(BitacoraInfo.Evento) Then
                            BitacoraInfo.Evento = "Envío a Guardata"
                            BitacoraInfo.FechaDeEvento = Now.Date
                            BitacoraInfo.FechaImportacion = Now.Date
                            If Not ComprobanteInfo Is Nothing Then
                                BitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                            End If
                            BitacoraInfo.IdgMaestra = 0
                            BitacoraInfo.Origen = Origen
                            BitacoraInfo.Usuario = gUsuario.Login
                            BitacoraInfo.XML = "0"
                        End If
                        BitacoraInfo.Message = ex.Message
                    Finally
                        ' The log entry is saved for every UUID, including failures. Each UUID
                        ' starts a new BitacoraInfo, which the Catch fills when no step has.
                        BitacoraBAL.Save(BitacoraInfo)
                        If Transaction IsNot Nothing Then
                            Transaction.Dispose()
                        End If
                    End Try
                Next
                ' The table maps each failed UUID to its error message; an empty table means every
                ' entry went through.
                Return ItemNotTransfer
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

#End Region

    End Class
#End Region

End Class
End Namespace
