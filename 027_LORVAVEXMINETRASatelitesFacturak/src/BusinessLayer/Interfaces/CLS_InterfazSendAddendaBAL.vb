' Runs an endless polling loop that, every five seconds, pulls pending invoices from a generic SQL
' interface database, imports each invoice's CFD file, sends an addenda to a receptor web service
' when the CFD calls for one, and writes the outcome back to the source rows. ProcessFacturas
' drives the loop. VerifyInterfaseConnection resolves the connection string and caches it in a
' field, and ExecuteImportProcess and the invoice DAO both read that field, so it must run first
' in each cycle. SetConnectionFacturak tags each invoice's import row with an origin code taken
' from its file name, and PerformAddendaAction acts on the addenda type code found for the loaded
' CFD. The remaining helpers copy interface data onto an operation, resolve its series, and add
' the interface's columns beyond a fixed set to the operation's book and template.
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports System.Xml
Imports LORVAVEX.MINETRA.Operation.MinetraLogic.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace BusinessLayer.Interfaces

    ''' <summary>
    ''' Keeps connection state across polling cycles, so one instance holds its resolved connection
    ''' string and import DAO for as long as ProcessFacturas runs.
    ''' </summary>
    Public Class CLS_InterfazSendAddendaBAL
        Implements IFacturakGenericSQLInterfase

#Region "Variables, Properties"

        ''' <summary>
        ''' ProgramName and SectionName are the keys VerifyInterfaseConnection passes to
        ''' GetEntityObject to find this interface's database connection settings.
        ''' </summary>
        Public Const ProgramName As String = "InterfaseAlpha"
        Public Const SectionName As String = "ProcessFacturas"

        ''' <summary>
        ''' The connection settings entity returned for the ProgramName and SectionName pair; the
        ''' connection string below is built from it.
        ''' </summary>
        Protected GenericSQLConn As CLS_DatabaseConnectionInfo
        ''' <summary>
        ''' An empty string means the connection has not been resolved yet;
        ''' VerifyInterfaseConnection fills it once, and later calls skip the lookup.
        ''' </summary>
        Protected GenericSQLConnectionString As String = String.Empty
        ''' <summary>
        ''' Created lazily by ExecuteImportProcess on first use and then reused by every later
        ''' cycle.
        ''' </summary>
        Protected BrirorelDAO As CLS_BrirorelDAO

#End Region

#Region "IFacturakGenericSQLInterfase Implementation"

        ''' <summary>
        ''' Does not return on its own: after each pass it sleeps and jumps back to DoExecution, so
        ''' only an exception that reaches the outer Catch ends it, for example a failed connection
        ''' check or invoice query. Each invoice gets its own Try, so a failing invoice is logged
        ''' and marked without stopping the rest.
        ''' </summary>
        Public Sub ProcessFacturas() Implements IFacturakGenericSQLInterfase.ProcessFacturas

            Dim lcComprobanteBAL As CLS_ComprobanteBAL
            Dim lcClienteBAL As CLS_ClienteBAL
            Dim lcOperacionBAL As CLS_OperacionBAL
            Dim lcProductoBAL As CLS_ProductoBAL
            Dim lcOperacionInfo As CLS_OperacionInfo

            Dim lcGenericOperationInfo As CLS_InterfaseGenericOperationInfo = Nothing

            Dim lcImportCFDBAL As CLS_ImportCFDBAL
            Dim lcCFDBAL As CLS_ComprobanteBAL
            Dim lcCFDInfo As CLS_ComprobanteInfo
            Dim lcImportCFDAddendaTypeBAL As CLS_AddendaTypeBAL
            Dim lsAddendaTypeCode As String
            Dim lsSourceSQL As String = String.Empty

            Dim liConnection As DataRow

            Try

                ' Sets the thread culture to the selected language code and ISO suffix joined by a
                ' hyphen, so a code "es" with ISO "MX" gives "es-MX". Culture-dependent
                ' conversions on this thread, such as the values copied from the rows below, use
                ' that setting.
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(MOD_Translation.GetLanguageCode(MOD_Language.eLanguage.SelectedLanguage) & "-" & MOD_Language.eLanguage.SelectedISO)

                lcOperacionBAL = New CLS_OperacionBAL()
                lcComprobanteBAL = New CLS_ComprobanteBAL()
                lcCFDBAL = New CLS_ComprobanteBAL()
                lcClienteBAL = New CLS_ClienteBAL()
                lcProductoBAL = New CLS_ProductoBAL()

                lcImportCFDAddendaTypeBAL = New CLS_AddendaTypeBAL()

                lcImportCFDBAL = New CLS_ImportCFDBAL()
                lcImportCFDBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, MOD_General.gSystemConfig.TempDirectory)
                ' Prepares the shared XML import table whose NewRow supplies the per-invoice
                ' import rows; it is called once, before the loop starts.
                CLS_ImportCFDBAL.CreateImportCFDXMLTable()
                ' A fresh row is created again for each invoice below, so FacturadoEn,
                ' FolioFiscal and XMLComprobante do not carry over between iterations.
                liConnection = lcImportCFDBAL.ImportCFDXMLTable.NewRow()
' Target of the GoTo at the end of the cycle. Everything from here down repeats on every pass,
' while the business objects built above are reused.
DoExecution:
                ' Called on every cycle, but it only queries the configuration while the cached
                ' connection string is still empty.
                VerifyInterfaseConnection()

                Try

                    ' An import failure is only logged, so the invoice pass below still runs in
                    ' the same cycle.
                    ExecuteImportProcess()

                Catch lcEx As Exception
                    SetNewMensaje(String.Format("Isten error al tratar de Importar documentos : {0}", lcEx.Message))
                End Try

                ' A new DAO is built on each pass from the cached connection string.
                Dim liGenericSQLInterfaseDAO As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                Dim ldtFacturas As DataTable = liGenericSQLInterfaseDAO.GetInvoicesToProcess()

                Dim lcInterfaseMsg As DataRow = Nothing

                For Each liRow As DataRow In ldtFacturas.Rows

                    Try


                        ' A fresh info object per invoice keeps the previous row's values out of
                        ' this one, and each DBNull column becomes an empty string.
                        lcGenericOperationInfo = New CLS_InterfaseGenericOperationInfo()
                        lcOperacionInfo = New CLS_OperacionInfo()
                        lcGenericOperationInfo.Id = IIf(Not IsDBNull(liRow("id")), liRow("id"), String.Empty)
                        lcGenericOperationInfo.NumeroControl = IIf(Not IsDBNull(liRow("NumeroControl")), liRow("NumeroControl"), String.Empty)
                        lcGenericOperationInfo.NumeroOrden = IIf(Not IsDBNull(liRow("NumeroOrden")), liRow("NumeroOrden"), String.Empty)
                        lcGenericOperationInfo.NumeroRemision = IIf(Not IsDBNull(liRow("NumeroRemision")), liRow("NumeroRemision"), String.Empty)
                        lcGenericOperationInfo.Serie.Serie = IIf(Not IsDBNull(liRow("SerieFactura")), liRow("SerieFactura"), String.Empty)
                        lcGenericOperationInfo.FechaFactura = IIf(Not IsDBNull(liRow("FechaFactura")), liRow("FechaFactura"), String.Empty)

                        ' The returned message row is handed to every later SetNewMensaje call for
                        ' this invoice, with code 888 for progress and 999 for errors.
                        lcInterfaseMsg = SetNewMensaje(lcGenericOperationInfo, 0, False, "Comienza proceso de facturas para una Factura id : " & lcGenericOperationInfo.Id)

                        SetNewMensaje(lcInterfaseMsg, 888, True, "Comienza proceso de importacion para la operacion")

                        ' Replaces the info object with the full operation the DAO loads for these
                        ' keys; the FacturakFileNameTXT used below comes from this result.
                        lcGenericOperationInfo = liGenericSQLInterfaseDAO.GetGenericSQLOperation(lcGenericOperationInfo)

                        ' A new row per invoice. SetConnectionFacturak writes FacturadoEn into it,
                        ' and FolioFiscal and XMLComprobante are read from it after it has passed
                        ' through IsValidForImport and ImportCFD.
                        liConnection = lcImportCFDBAL.ImportCFDXMLTable.NewRow()
                        liConnection = SetConnectionFacturak(lcGenericOperationInfo.FacturakFileNameTXT, liConnection)


                        Dim liCFDResultado As Integer = 0

                        ' The CFD is imported only when validation passes. When validation fails,
                        ' the steps below still run against whatever values the row holds.
                        If lcImportCFDBAL.IsValidForImport(lcImportCFDBAL.LoadComprobante(lcGenericOperationInfo.FacturakFileNameTXT, liConnection("FacturadoEn").ToString), liConnection, liCFDResultado, False) Then

                            lcImportCFDBAL.ImportCFD(lcGenericOperationInfo.FacturakFileNameTXT, liConnection("FacturadoEn"), liConnection, "FacturaFacturak.txt")

                        End If


                        ' Looks up the stored CFD by the row's FolioFiscal value. When none is
                        ' found, lcCFDInfo is Nothing and the XML override below is skipped.
                        lcCFDInfo = lcCFDBAL.LoadCFDById(liConnection("FolioFiscal"))

                        If lcCFDInfo IsNot Nothing Then

                            ' Prefers the XML carried in the import row over the stored XML
                            ' whenever the row holds a value.
                            lcCFDInfo.CFDXML = IIf(Not IsDBNull(liConnection("XMLComprobante")), liConnection("XMLComprobante"), lcCFDInfo.CFDXML)

                        End If

                        ' The addenda type code decides whether PerformAddendaAction runs; an
                        ' empty or Nothing code skips it.
                        lsAddendaTypeCode = lcImportCFDAddendaTypeBAL.GetAddendaTypeCode(lcCFDInfo)

                        If Not String.IsNullOrEmpty(lsAddendaTypeCode) Then PerformAddendaAction(lsAddendaTypeCode, lcCFDInfo)

                        ' Reached only when the import and addenda steps did not throw; these
                        ' three values are passed to UpdateFeedBackInfo below.
                        lcGenericOperationInfo.IsError = False
                        lcGenericOperationInfo.FacturakProcesado = True
                        lcGenericOperationInfo.FacturakErrorMessage = String.Empty

                        ' The addenda suffix is added only when the loaded CFD's NumeroControl
                        ' contains a period, and that check is separate from whether an addenda
                        ' was actually sent.
                        SetNewMensaje(lcInterfaseMsg, 888, False, String.Format("Termina de procesar Factura : {0} [{1}]", lsSourceSQL, IIf(lcCFDInfo IsNot Nothing AndAlso InStr(lcCFDInfo.NumeroControl, ".") <> 0, " Se realiza Addenda", String.Empty)))

                    Catch lcEx As Exception

                        ' Builds the context text used both for the wrapped exception and for the
                        ' error mail, from the invoice's Id, FolioSerie and NumeroControl.
                        Dim lsContextoError As String = "Isten durante proceso de Generador de Facturas. [" & "Folio de la factura en base introduccion : " & lcGenericOperationInfo.Id & ", Serie : " & lcGenericOperationInfo.FolioSerie & ", Folio : " & lcGenericOperationInfo.NumeroControl & "]"

                        ' Wraps the exception with that context only when the operation is not
                        ' already flagged as an error.
                        If lcGenericOperationInfo.IsError = False Then
                            lcEx = New CoreException(lcEx.Message, lsContextoError)
                        End If

                        lcGenericOperationInfo.IsError = True

                        SetNewMensaje(lcInterfaseMsg, 999, True, lcEx.Message)

                        ' The invoice is marked processed even on failure, with the error message
                        ' kept, so the feedback update below carries the failure.
                        lcGenericOperationInfo.FacturakProcesado = True
                        lcGenericOperationInfo.IsError = True
                        lcGenericOperationInfo.FacturakErrorMessage = lcEx.Message

                        CoreException.CoreException_MoverArchivosProcesados_AError(lcGenericOperationInfo)

                        CoreException.CoreException_EnviarCorreoError(lsContextoError, lcEx.Message)

                    End Try

                    ' Runs for both successful and failed invoices. If the full feedback update
                    ' fails, SimpleUpdate on the Id is the fallback, and the error is logged under
                    ' code 999.
                    Try

                        liGenericSQLInterfaseDAO.UpdateFeedBackInfo(lcGenericOperationInfo)

                    Catch lcEx As Exception

                        liGenericSQLInterfaseDAO.SimpleUpdate(lcGenericOperationInfo.Id)

                        SetNewMensaje(lcInterfaseMsg, 999, True, lcEx.Message)

                    End Try

                Next

                ' Waits five seconds (5000 ms) between polling cycles.
                Threading.Thread.Sleep(5000)

                GoTo DoExecution

            Catch lcEx As Exception
                ' The only exit from the loop: the message is shown in a dialog box and the method
                ' returns.
                MessageBox.Show(lcEx.Message)
            End Try

        End Sub

        Public Sub ProcessFacturasMultiEmpresa() Implements IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa

        End Sub

#End Region

#Region "Functions"


#Region "AddendaCode"

        ''' <summary>
        ''' Acts only on the code DALVOLIO_VENTAS_WELRITIX_VENEZOLANA, compared after trimming and
        ''' upper-casing; any other code falls through the Select with no effect. For that code, it
        ''' sends the CFD XML to the receptor web service and saves the response on the CFD. Every
        ''' rejection is raised as an exception, so the caller logs the invoice as failed.
        ''' </summary>
        Private Function PerformAddendaAction(ByVal psAddendaCode As String, ByVal pcCFDInfo As CLS_ComprobanteInfo) As Boolean

            Dim lcCFDBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL

            Try

                Select Case psAddendaCode.Trim().ToUpper()

                    Case "DALVOLIO_VENTAS_WELRITIX_VENEZOLANA"
                        ' A cancelled or already sent document is rejected before any service
                        ' call, so a document flagged as sent is not sent again through this path.
                        If pcCFDInfo.IsCancelled Then
                            Throw New Exception("El documento se encuentra cancelado")
                        End If

                        If pcCFDInfo.IsSent Then
                            Throw New Exception("El documento ya se encuentra enviado")
                        End If

                        Dim lsResponse As String
                        Dim lsErrorMsg As String = String.Empty
                        ' CFDIEnProduccion picks the production or the test endpoint; both proxies
                        ' expose the same RecibeCFD call, which takes the XML text.
                        If gGeneralConfig.CFDIEnProduccion Then
                            Dim lcService As New Facturak.WsDalvolioProduccion.wseDocRecibo
                            lsResponse = lcService.RecibeCFD(pcCFDInfo.CFDXML)
                        Else
                            Dim lcService As New Facturak.WsDalvolioTest.wseDocRecibo
                            lsResponse = lcService.RecibeCFD(pcCFDInfo.CFDXML)
                        End If

                        ' An empty response saves nothing and fails the invoice.
                        If Not String.IsNullOrEmpty(lsResponse) Then        'La respuesta contiene un CFD

                            Dim lcReceptorResponse As XmlDocument = New XmlDocument
                            ' LoadXml throws on a response that is not well-formed XML, which
                            ' fails the invoice without saving the response.
                            lcReceptorResponse.LoadXml(lsResponse.Trim())

                            ' The root element's STATUS attribute is compared trimmed and
                            ' case-insensitively, so "success" or " Success " both count as
                            ' success.
                            If lcReceptorResponse.DocumentElement.Attributes.GetNamedItem("STATUS").InnerText.Trim().ToUpper = "SUCCESS".Trim().ToUpper Then
                                ' Only a success sets IsSent; the trimmed response text is stored
                                ' and saved in both branches.
                                pcCFDInfo.IsSent = True
                                pcCFDInfo.ReceptorResponse = lsResponse.Trim()
                                lcCFDBAL.Save(pcCFDInfo)

                            Else : 'La respuesta no contiene un CFD
                                pcCFDInfo.ReceptorResponse = lsResponse.Trim()
                                lcCFDBAL.Save(pcCFDInfo)

                                ' Looks for a SOAP Fault's faultstring anywhere in the response.
                                ' Fault is matched by local name, so any namespace prefix works,
                                ' but faultstring itself must be unprefixed.
                                Dim lcFault As XmlNode = lcReceptorResponse.DocumentElement.SelectSingleNode("//*[local-name()='Fault']/faultstring")
                                If lcFault IsNot Nothing AndAlso lcFault.InnerText.Any Then lsErrorMsg = lcFault.InnerText
                                ' Throws even when no faultstring was found; in that case the
                                ' exception message is empty.
                                Throw New Exception(lsErrorMsg)
                            End If

                        Else
                            Throw New Exception("No se recibio respuesta del servicio de addenda")
                        End If

                End Select

            Catch ex As Exception
                Throw ex
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Writes the origin code into the given row, which is both changed in place and returned.
        ''' For example, a name ending in "FACTURA_EI2.TXT" fails the ERM, EI1.2 and EI1 tests and
        ''' matches EI2, so FacturadoEn becomes "EI2". The order of the tests only matters for a
        ''' name that contains two of the markers.
        ''' </summary>
        Private Function SetConnectionFacturak(ByVal psSourceSQL As String, ByRef piConnection As DataRow) As DataRow

            ' Select Case True runs the first Case whose test is True. Contains is case-sensitive,
            ' so a name ending in ".txt" matches nothing, and a Nothing name throws. When nothing
            ' matches, FacturadoEn keeps the value the row already held.
            Select Case True

                Case psSourceSQL.Contains("ERM.TXT")
                    piConnection("FacturadoEn") = "ERM"
                Case psSourceSQL.Contains("EI1.2.TXT")
                    piConnection("FacturadoEn") = "EI1.2"
                Case psSourceSQL.Contains("EI1.TXT")
                    piConnection("FacturadoEn") = "EI1"
                Case psSourceSQL.Contains("EI2.TXT")
                    piConnection("FacturadoEn") = "EI2"
                Case psSourceSQL.Contains("EI.TXT")
                    piConnection("FacturadoEn") = "EI"
                Case psSourceSQL.Contains("EI3.TXT")
                    piConnection("FacturadoEn") = "EI3"

                Case psSourceSQL.Contains("FPM.TXT")
                    piConnection("FacturadoEn") = "FPM"

                Case psSourceSQL.Contains("FPP.TXT")
                    piConnection("FacturadoEn") = "FPP"

                ' In these two cases the stored code differs from the marker: FPM.2.TXT becomes
                ' PRODUCCION, and FPM.QLN.TXT becomes EIQ.
                Case psSourceSQL.Contains("FPM.2.TXT")
                    piConnection("FacturadoEn") = "PRODUCCION"

                Case psSourceSQL.Contains("FPM.QLN.TXT")
                    piConnection("FacturadoEn") = "EIQ"

            End Select

            Return piConnection

        End Function


        ''' <summary>
        ''' Resolves the connection only while GenericSQLConnectionString is empty. It loads the
        ''' settings for ProgramName and SectionName, builds the string from them, and checks that
        ''' the database can be reached; any failure propagates to the caller.
        ''' </summary>
        Protected Sub VerifyInterfaseConnection()

            Try
                'Verificamos si existe la conexion o la esta definiendo. 

                If String.IsNullOrEmpty(GenericSQLConnectionString) Then

                    Dim liDatabaseConnectionBAL As New CLS_DatabaseConnection

                    GenericSQLConn = liDatabaseConnectionBAL.GetEntityObject(ProgramName, SectionName)

                    GenericSQLConnectionString = liDatabaseConnectionBAL.GetConnectionString(GenericSQLConn)

                    LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)

                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Only the BriroRel_To_Facturak process does anything. The DAO is created once, with the
        ''' connection string resolved by VerifyInterfaseConnection, so this must run after that
        ''' call.
        ''' </summary>
        Protected Sub ExecuteImportProcess()

            Try

                ' The import process is read from the global configuration on every call, so the
                ' choice is made afresh in each cycle.
                Dim leImportProcess As CLS_ConfiguracionInfo.eImportProcess

                With MOD_General.gSystemConfig

                    leImportProcess = .ImportProcess

                End With

                Select Case leImportProcess

                    Case CLS_ConfiguracionInfo.eImportProcess.BriroRel_To_Facturak

                        If BrirorelDAO Is Nothing Then BrirorelDAO = New CLS_BrirorelDAO(GenericSQLConnectionString)

                        BrirorelDAO.ImportDocuments()

                End Select

            Catch ex As Exception
                ' The caller in ProcessFacturas logs this prefixed message, which keeps only the
                ' inner exception's text.
                Throw New Exception(String.Format("Error al Importar Documentos : {0}", ex.Message))
            End Try

        End Sub


#End Region


#Region "SQL Interfase"
        ''' <summary>
        ''' Resolves the series named in FolioSerie after trimming it, then replaces both FolioSerie
        ''' and Serie on the passed object with the stored values. Later code, such as
        ''' SetValuesToOperation, reads Serie.BookId from that object. A series that is not found
        ''' raises an exception that names the untrimmed FolioSerie.
        ''' </summary>
        Protected Sub SetFolioNumber(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo)

            Try

                Dim lcSerieBAL As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo = lcSerieBAL.GetSeriesBySerie(SQLOperacionInfo.FolioSerie.Trim)

                If SerieInfo IsNot Nothing Then

                    SQLOperacionInfo.FolioSerie = SerieInfo.Serie
                    SQLOperacionInfo.Serie = SerieInfo

                Else

                    Throw New Exception(String.Format("No se encontro la serie : {0} ", SQLOperacionInfo.FolioSerie))

                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

#End Region

#Region "Setting values"

        ''' <summary>
        ''' Copies the interface header, totals, observation and extra fields onto the operation one
        ''' to one; ExpedidoEn takes Sucursal, and FechaFactura feeds both InvoiceDate and
        ''' FechaFactura. Both arguments must be non-Nothing, and so must SQLOperacionInfo.Serie and
        ''' Receptor, since both are dereferenced below.
        ''' </summary>
        Public Sub SetValuesToOperation(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo)


            With OperationInfo

                .FolioSerie = SQLOperacionInfo.FolioSerie
                .FolioNumber = SQLOperacionInfo.FolioNumber
                .InvoiceDate = SQLOperacionInfo.FechaFactura
                .FechaFactura = SQLOperacionInfo.FechaFactura
                .FormaPago = SQLOperacionInfo.FormaPago
                .CondicionesPago = SQLOperacionInfo.CondicionesPago
                .MetodoPago = SQLOperacionInfo.MetodoPago
                .MotivoDescuento = SQLOperacionInfo.MotivoDescuento
                .Moneda = SQLOperacionInfo.Moneda
                .Paridad = SQLOperacionInfo.Paridad
                .NumeroOrden = SQLOperacionInfo.NumeroOrden
                .NumeroControl = SQLOperacionInfo.NumeroControl
                .NumeroRemision = SQLOperacionInfo.NumeroRemision
                .ExpedidoEn = SQLOperacionInfo.Sucursal
                .Receptor = SQLOperacionInfo.Receptor
                .EntregarA = SQLOperacionInfo.EntregarA
                .Impresiones = SQLOperacionInfo.Impresiones


                .Subtotal = SQLOperacionInfo.Subtotal
                .DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento
                .DescuentoImporte = SQLOperacionInfo.DescuentoImporte
                .IvaRetenido = SQLOperacionInfo.IvaRetenido
                .IsrRetenido = SQLOperacionInfo.IsrRetenido
                .IepsImporte = SQLOperacionInfo.IepsImporte
                .IepsPorciento = SQLOperacionInfo.IepsPorciento
                .TasaIva = SQLOperacionInfo.TasaIva
                .TotalIva = SQLOperacionInfo.TotalIva
                .TotalImporte = SQLOperacionInfo.TotalImporte
                .ISHPorciento = SQLOperacionInfo.ISHPorciento
                .ISHImporte = SQLOperacionInfo.ISHImporte

                .Observaciones1 = SQLOperacionInfo.Observaciones1
                .Observaciones2 = SQLOperacionInfo.Observaciones2
                .Observaciones3 = SQLOperacionInfo.Observaciones3
                .Observaciones4 = SQLOperacionInfo.Observaciones4
                .Observaciones5 = SQLOperacionInfo.Observaciones5
                .Observaciones6 = SQLOperacionInfo.Observaciones6
                .Observaciones7 = SQLOperacionInfo.Observaciones7
                .Observaciones8 = SQLOperacionInfo.Observaciones8
                .Observaciones9 = SQLOperacionInfo.Observaciones9
                .Observaciones10 = SQLOperacionInfo.Observaciones10

                .ExtraNumerico1 = SQLOperacionInfo.ExtraNumerico1
                .ExtraNumerico2 = SQLOperacionInfo.ExtraNumerico2
                .ExtraNumerico3 = SQLOperacionInfo.ExtraNumerico3
                .ExtraNumerico4 = SQLOperacionInfo.ExtraNumerico4
                .ExtraNumerico5 = SQLOperacionInfo.ExtraNumerico5
                .ExtraNumerico6 = SQLOperacionInfo.ExtraNumerico6
                .ExtraNumerico7 = SQLOperacionInfo.ExtraNumerico7
                .ExtraNumerico8 = SQLOperacionInfo.ExtraNumerico8
                .ExtraNumerico9 = SQLOperacionInfo.ExtraNumerico9
                .ExtraNumerico10 = SQLOperacionInfo.ExtraNumerico10

                .Detalle = SQLOperacionInfo.Detalle
                .TipoComprobante = SQLOperacionInfo.TipoComprobante

            End With

            ' One tax entry is built from TasaIva and TotalIva and appended to Impuestos, so
            ' calling this twice on the same operation adds two entries.
            Dim ImpuestoInfo As New CLS_ImpuestoInfo

            ImpuestoInfo.Tasa = SQLOperacionInfo.TasaIva
            ImpuestoInfo.Importe = SQLOperacionInfo.TotalIva

            OperationInfo.Impuestos.Add(ImpuestoInfo)

            OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago
            OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
            OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
            OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
            OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal

            ' BookId comes from SQLOperacionInfo.Serie, which SetFolioNumber fills with the stored
            ' series.
            OperationInfo.BookId = SQLOperacionInfo.Serie.BookId

            ' DefaultMail is always included. An empty receptor email becomes just DefaultMail,
            ' and an existing email E becomes "E,D", with D the default, comma-separated without a
            ' space.
            If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then

                OperationInfo.Receptor.Email = MOD_General.gSystemConfig.DefaultMail

            Else

                OperationInfo.Receptor.Email = String.Format("{0}" + ",{1}", OperationInfo.Receptor.Email, MOD_General.gSystemConfig.DefaultMail)

            End If


        End Sub

        ''' <summary>
        ''' Finds the columns of the interface header and detail tables that are not among the fixed
        ''' field names and makes sure the operation's book template has them. It then copies their
        ''' values into the book document for OperationInfo.Id and saves it. Nothing is loaded or
        ''' saved when neither table has extra columns. Both arguments must be non-Nothing, and any
        ''' failure is rethrown with a prefixed message.
        ''' </summary>
        Protected Sub AddAditionalFieldsToOperacion(ByVal GenericOperation As CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo)

            Try

                If GenericOperation IsNot Nothing AndAlso OperationInfo IsNot Nothing Then

                    If GenericOperation.dtFacturaDetalle IsNot Nothing AndAlso GenericOperation.dtFacturaDetalle IsNot Nothing Then


                        ' The fixed names are the string constants of the nested Header and Detail
                        ' types, collected through CLS_Reflection.
                        Dim FixedHeaderCollection As StringCollection = PROCNASA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Header))
                        Dim FixedDetailCollection As StringCollection = PROCNASA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Detail))

                        Dim AdditionalHeaderFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaEncabezado, FixedHeaderCollection)
                        Dim AdditionalDetailFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaDetalle, FixedDetailCollection)

                        If AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0 OrElse (AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0) Then

                            Dim lcOperationBook As CLS_BookInfo = (New CLS_Book).GetBook(OperationInfo.BookId)

                            ' Runs before the document is opened, so any template fields it adds
                            ' are checked against the book before the values are written.
                            VerifyPrefacturaStructure(lcOperationBook, GenericOperation, AdditionalHeaderFields, AdditionalDetailFields)

                            Dim lcBookDocument As New CLS_Book_Document(lcOperationBook)

                            lcBookDocument.SetNumDocto(OperationInfo.Id)

                            For Each lsFieldName As String In AdditionalHeaderFields

                                ' Header values come only from row 0 of the source. A column the
                                ' document lacks makes that assignment throw, and the empty Catch
                                ' skips just that field.
                                Try
                                    lcBookDocument.dtEnc.Rows(0)(lsFieldName) = GenericOperation.dtFacturaEncabezado.Rows(0)(lsFieldName)
                                Catch
                                End Try

                            Next

                            ' Detail rows are paired by index with the source detail table. If the
                            ' document has 3 rows and the source has 2, every field at index 2
                            ' throws and is skipped, while rows 0 and 1 are still copied.
                            For liRowIndex = 0 To lcBookDocument.dtDet.Rows.Count - 1

                                For Each lsFieldName As String In AdditionalDetailFields

                                    Try
                                        lcBookDocument.dtDet.Rows(liRowIndex)(lsFieldName) = GenericOperation.dtFacturaDetalle.Rows(liRowIndex)(lsFieldName)
                                    Catch

                                    End Try

                                Next

                            Next

                            lcBookDocument.Save()

                        End If

                    End If

                Else
                    Throw New Exception("El objeto de tipo CLS_InterfaseGenericOperationInfo se encuentra nulo")
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("Error al tratar de agregar los campos adicionales. Error : {0}", ex.Message))
            End Try

        End Sub

        ''' <summary>
        ''' Returns, in column order and with their original case, the columns of dtSource whose
        ''' lower-cased names are not in FixedFieldCollection. StringCollection.Contains compares
        ''' exactly, so a fixed entry only matches when it is written in lower case: with "folio" in
        ''' the collection, a column "Folio" is skipped, while "Extra1" is returned as "Extra1". An
        ''' empty table yields an empty collection, and a Nothing argument raises an exception.
        ''' </summary>
        Protected Function GetAdditionalFields(ByVal dtSource As DataTable, ByVal FixedFieldCollection As StringCollection) As StringCollection

            Try

                If dtSource IsNot Nothing AndAlso FixedFieldCollection IsNot Nothing Then

                    Dim AdditionalFields As New StringCollection

                    For Each lcFieldName As DataColumn In dtSource.Columns

                        If FixedFieldCollection.Contains(lcFieldName.ColumnName.ToLower) Then Continue For

                        AdditionalFields.Add(lcFieldName.ColumnName)

                    Next

                    Return AdditionalFields

                Else
                    Throw New Exception("El objeto de tipo CLS_InterfaseGenericOperationInfo se encuentra nulo")
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("Error al tratar de agregar los campos adicionales. Error : {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Adds to the book's template each additional header or detail field that the template
        ''' lacks and the source table has, as a hidden field of length 200. Only when at least one
        ''' field was added does it call VerifyBookStruct to reconcile the book with the extended
        ''' template. A Nothing book or operation raises an exception.
        ''' </summary>
        Protected Sub VerifyPrefacturaStructure(ByVal Book As CLS_BookInfo, ByVal GenericOperation As CLS_InterfaseGenericOperationInfo, ByVal AdditionalHeaderFields As StringCollection, ByVal AdditionalDetailFields As StringCollection)

            Try

                If Book IsNot Nothing AndAlso GenericOperation IsNot Nothing Then


                    Dim lcBookTemplate As New CLS_Template(Book.TemplateId)

                    Dim lbAddFields As Boolean = False

                    If AdditionalHeaderFields IsNot Nothing Then

                        If AdditionalHeaderFields.Count > 0 Then

                            For Each lsFieldName As String In AdditionalHeaderFields

                                If lcBookTemplate.Fields.Contains(lsFieldName) Then Continue For

                                If GenericOperation.dtFacturaEncabezado.Columns.Contains(lsFieldName) Then

                                    Dim lcTemplateField As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaEncabezado.Columns(lsFieldName))

                                    lcTemplateField.Length = 200
                                    lcTemplateField.Hide = True
                                    lcBookTemplate.Fields.Add(lcTemplateField)

                                    lbAddFields = True

                                End If

                            Next

                        End If

                    End If

                    If AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0 Then

                        For Each lsFieldName As String In AdditionalDetailFields

                            If lcBookTemplate.Fields.Contains(lsFieldName) Then Continue For

                            If GenericOperation.dtFacturaDetalle.Columns.Contains(lsFieldName) Then

                                ' Detail fields are configured with the Detail section type and 0,
                                ' while header fields use the single-argument form of
                                ' GetFieldConfiguration.
                                Dim lcTemplateField As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaDetalle.Columns(lsFieldName), Mod_Enums.eSectionType.Detail, 0)

                                lcTemplateField.Length = 200
                                lcTemplateField.Hide = True
                                lcBookTemplate.Fields.Add(lcTemplateField)

                                lbAddFields = True

                            End If

                        Next

                    End If

                    If lbAddFields Then
                        Dim liBook As New CLS_Book

                        'Verificamos estructura de la pre-factura y el book
                        liBook.VerifyBookStruct(Book, lcBookTemplate, False)

                    End If

                Else
                    Throw New Exception("El objeto de tipo CLS_InterfaseGenericOperationInfo se encuentra nulo")
                End If


            Catch ex As Exception
                Throw New Exception(String.Format("Error al tratar de verificar los campos adicionales. Error : {0}", ex.Message))

            End Try

        End Sub


#End Region

    End Class

End Namespace
