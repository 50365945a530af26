' Runs the import step chosen by gSystemConfig.ImportProcess, writes feedback output chosen by
' gSystemConfig.FeedBackProcess, and assigns a stored folio series to an operation, while private
' helpers read a related invoice row into a string list and compute a paid amount as payment minus
' stored balance. VerifyInterfaseConnection fills GenericSQLConnectionString, and most import and
' feedback DAOs are built from that string, so it should run before ExecuteImportProcess or
' ExecuteFeedBackProcess. DAO fields are shared state on the class: some branches build their DAO
' once and reuse it, while others rebuild it on every call. SetFolioNumber calls
' ExecuteFeedBackProcess with a seven-entry string list when a series is missing under the
' TerraRegia import, and then throws.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.reports
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Tactica.ExportFormat
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.RecepcionPagos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace BusinessLayer.Interfase
Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements IFacturakGenericSQLInterfase

#Region "METODOS DE ACCESO A LA DAO PARA COMPLEMENTO PAGOS"
    ''' <summary>
    ''' Returns an empty list when the DAO finds no row, or nine entries otherwise; vImporte is not
    ''' read.
    ''' </summary>
    Private Function GetFacturaRel(ByVal vNoControl As String, ByVal vFolio As String, ByVal vImporte As String, ByVal vCon As String) As List(Of String)
        Dim oGenericSQLInterfaseDAO As New CLS_GenericSQLInterfaseDAO
        ' Implicit String-to-Integer conversion: "00125" becomes 125, while text such as "A12"
        ' throws before any query runs.
        Dim vFol As Integer = vFolio
        Dim vListData As New List(Of String)
        ' The connection string is set on the DAO and also passed to getFacturaRel.
        oGenericSQLInterfaseDAO.FacturakConnectionString = vCon
        Dim FacturasRel As DataRow = oGenericSQLInterfaseDAO.getFacturaRel(vNoControl, vFol, vCon)
        ' List layout by index: 0 Total (held in vUuid), 1 Serie, 2 vNoControl, 3 FolioFiscal, 4
        ' UUID, 5 ClaveFormaPago, 6 ClaveTipoRel, 7 TypeCambio (held in vMoneda), 8 Extra; callers
        ' read entries by these positions.
        If FacturasRel IsNot Nothing Then
            ' CType on a DBNull Total throws InvalidCastException, so the row must carry a total.
            Dim vUuid As Decimal = CType(FacturasRel(tags.Total), Decimal)
            Dim vSerie As String = FacturasRel(tags.Serie).ToString.Trim
            Dim vFolio_ As String = FacturasRel(tags.FolioFiscal).ToString.Trim
            Dim vUuid_ As String = FacturasRel(tags.UUID).ToString.Trim
            Dim vMoneda As Decimal = CType(IIf(Not IsDBNull(FacturasRel(tags.TypeCambio)), Convert.ToDecimal(FacturasRel(tags.TypeCambio)), 0), Decimal)
            Dim vMetodoPago As String = FacturasRel(tags.ClaveFormaPago).ToString.Trim
            Dim vTipoRel As String = FacturasRel(tags.ClaveTipoRel).ToString.Trim
            ' IIf evaluates both arguments, but DBNull.ToString gives an empty string, so a null
            ' Extra yields an empty entry either way.
            Dim vExtra As String = IIf(Not IsDBNull(FacturasRel(tags.Extra)), FacturasRel(tags.Extra).ToString.Trim, String.Empty)
            'llenamos lista de retorno
            vListData.Add(vUuid)
            vListData.Add(vSerie)
            'a cambio de Folio le mandamos el vNoControl.
            vListData.Add(vNoControl)
            vListData.Add(vFolio_)
            vListData.Add(vUuid_)
            vListData.Add(vMetodoPago)
            vListData.Add(vTipoRel)
            ' Decimal values added to a List(Of String) are converted to text with the current
            ' culture, e.g. 17.25 becomes "17.25" or "17,25".
            vListData.Add(vMoneda)
            vListData.Add(vExtra)

        End If

        ' Callers must check Count before indexing, since no row leaves the list empty.
        Return vListData
    End Function

    ''' <summary>
    ''' Paid amount is vImportePagado minus the stored balance for the UUID, e.g. 1000 paid with a
    ''' balance of 250 gives 750; a balance above the payment gives a negative result. DAO errors
    ''' propagate unwrapped.
    ''' </summary>
    Private Function ObtenerImpPagadoCpReferencia(ByVal vUUID As String, ByVal vImportePagado As Decimal) As Decimal
        Dim oGenericSQLInterfaseDAO As New CLS_GenericSQLInterfaseDAO
        Dim Saldo As Double = 0
        'insertamos el codigo para obtener el saldo de rel..QSR_saldprev y lo guardamos en la varible "saldo"
        Dim vRecepcionPagosDAO As New CLS_RecepcionPagosDAO

        ' Se encuentra en RecepcionPagosDAO
        Saldo = vRecepcionPagosDAO.GetSaldoByUUID(vUUID)

        ' imp - saldo 
        Dim vImpPagadIn As Decimal = Convert.ToDouble(vImportePagado) - Saldo
        ' The subtraction runs in Double and is converted back to Decimal on assignment and
        ' return.
        Return vImpPagadIn
    End Function
    ''' <summary>
    ''' Same nine-entry layout as GetFacturaRel, except index 2 holds the row's NumOrden instead of
    ''' vNoControl.
    ''' </summary>
    Private Function GetFacturaRelByNoControl(ByVal vNoControl As String, ByVal vFolio As String, ByVal vImporte As String, ByVal vCon As String) As List(Of String)
        Dim oGenericSQLInterfaseDAO As New CLS_GenericSQLInterfaseDAO
        Dim vFol As Integer = vFolio
        Dim vListData As New List(Of String)

        ' A null, empty or whitespace vCon falls back to the system connection string; unlike
        ' GetFacturaRel, the DAO's FacturakConnectionString is not set here.
        Dim FacturasRel As DataRow = oGenericSQLInterfaseDAO.getFacturaRelByNoControl(
                                            vNoControl,
                                            vFol,
                                            IIf(String.IsNullOrWhiteSpace(vCon), [GLOBAL].CONFIG.SystemConnectionString, vCon))

        If FacturasRel IsNot Nothing Then
            Dim vUuid As Decimal = CType(FacturasRel(tags.Total), Decimal)
            Dim vSerie As String = FacturasRel(tags.Serie).ToString.Trim
            Dim vNumOrden As String = FacturasRel(tags.NumOrden).ToString.Trim
            Dim vFolio_ As String = FacturasRel(tags.FolioFiscal).ToString.Trim
            Dim vUuid_ As String = FacturasRel(tags.UUID).ToString.Trim
            Dim vMoneda As Decimal = CType(IIf(Not IsDBNull(FacturasRel(tags.TypeCambio)), Convert.ToDecimal(FacturasRel(tags.TypeCambio)), 0), Decimal)
            Dim vMetodoPago As String = FacturasRel(tags.ClaveFormaPago).ToString.Trim
            Dim vTipoRel As String = FacturasRel(tags.ClaveTipoRel).ToString.Trim
            Dim vExtra As String = IIf(Not IsDBNull(FacturasRel(tags.Extra)), FacturasRel(tags.Extra).ToString.Trim, String.Empty)
            'llenamos lista de retorno
            vListData.Add(vUuid)
            vListData.Add(vSerie)
            vListData.Add(vNumOrden.Trim)
            vListData.Add(vFolio_.Trim)
            vListData.Add(vUuid_.Trim)
            vListData.Add(vMetodoPago)
            vListData.Add(vTipoRel)
            vListData.Add(vMoneda)
            vListData.Add(vExtra)

        End If

        Return vListData
    End Function

    ''' <summary>
    ''' Same calculation as ObtenerImpPagadoCpReferencia, e.g. 500 paid with a balance of 120 gives
    ''' 380, but any failure is rethrown with a prefixed message.
    ''' </summary>
    Private Function ObtenerImpPagadoCpRelContpaqi(ByVal vUUID As String, ByVal vSerie As String, ByVal vImportePagado As Decimal) As Decimal
        Dim Saldo As Double = 0

        Try
            Dim vRecepcionPagosDAO As New CLS_RecepcionPagosDAO
            Saldo = vRecepcionPagosDAO.GetSaldoByUUID(vUUID)

            ' imp - saldo 
            Dim vImpPagadIn As Decimal = Convert.ToDouble(vImportePagado) - Saldo
            ' Returning inside Try still returns the value normally; only exceptions reach the
            ' Catch.
            Return vImpPagadIn

        Catch ex As Exception
            'si cosume la  cosulta  sobre Nasacontapi la aplicacion, es mejor solo avisar el error suscitado
            Throw New Exception("Al calcular el saldo anterior para obtener el imp. pagado: " & ex.Message)
        End Try

    End Function
#End Region
    ''' <summary>
    ''' Obtiene el Mensaje de Nesecidad de la configuracion del Sistema
    ''' </summary>
    ''' <param name="ProgramCode">Codigo de Programacion de la Configuracion</param>
    Public Shared Function GetSatelliteAlert(ByVal ProgramCode As String) As String
        ' Returns Nothing when the configuration exists and is active, so callers treat Nothing as
        ' no alert and any text as the message to show.
        Try
            Dim vSatellite As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL()).GetSatellite(ProgramCode)

            ' Missing configuration is checked before IsActive, so a Nothing satellite never
            ' reaches the property access.
            If vSatellite Is Nothing Then Return String.Format("La Configuración {0} ya no Existe.", ProgramCode)
            If Not vSatellite.IsActive Then Return String.Format("La Configuración {0} ya no está Activa.", ProgramCode)

            Return Nothing

        Catch ex As Exception
            ' Any failure in the lookup, including a failing GetSatellite, yields this fixed
            ' message instead of an exception.
            Return "No Existe información para esta Configuración"
        End Try
    End Function

    Protected Sub VerifyInterfaseConnection()
        Try
            ' Runs only while the string is empty, so after the first successful build later calls
            ' reuse the stored connection without querying again.
            If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                Dim connectionBAL As New CLS_DatabaseConnection
                ' GenericSQLConn keeps the connection entity from which the string is built on the
                ' next line.
                GenericSQLConn = connectionBAL.GetEntityObject("ConecDBComplementBase", "172.16.63.223")
                GenericSQLConnectionString = connectionBAL.GetConnectionString(GenericSQLConn)
                ''Verificamos Cadena de Conexion a Sql
                SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Importar al Sistema Facturak
    ''' </summary>
    Protected Sub ExecuteImportProcess(
        Optional ByVal ListRFcsInterface As List(Of CLS_ConfiguracionInfo) = Nothing)
        Try
            ' Values with no Case fall through to Case Else and return without importing anything.
            Select Case gSystemConfig.ImportProcess
                Case CLS_ConfiguracionInfo.eImportProcess.SAPB1_To_Facturak
                    ' Branches guarded by "Is Nothing" reuse a DAO from an earlier call, keeping
                    ' the connection string it was built with; branches without the guard build a
                    ' new DAO on each call.
                    If SAPImportDAO Is Nothing Then SAPImportDAO = New CLS_SAPB1DAO(GenericSQLConnectionString)
                    SAPImportDAO.ImportDocuments()


                Case CLS_ConfiguracionInfo.eImportProcess.XMLBrisavanMerida_To_Facturak
                    XMLBrisavanMeridaDAO = New CLS_XMLBrisavanMeridaDAO(GenericSQLConnectionString)
                    XMLBrisavanMeridaDAO.ImportDocumentsEx()

                Case CLS_ConfiguracionInfo.eImportProcess.AgenciasSelnelia_To_Facturak
                    FileAgenciasSelneliaDAO = New CLS_FilesAgenciasSelneliaDAO(GenericSQLConnectionString)
                    FileAgenciasSelneliaDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.GenericFiles_To_Facturak

                    ' Shares the FileGenericDAO field with the TerraRegia branch, which replaces
                    ' it with a new instance and passes the RFC list; here no list is passed.
                    FileGenericDAO = New CLS_FilesGenericDAO(GenericSQLConnectionString)
                    FileGenericDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.DBFContpaqAdminPaq_To_Facturak
                    DBFContpaqAdminPaq = New CLS_DBFContpaqAdminPaq(GenericSQLConnectionString)
                    DBFContpaqAdminPaq.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.Tactica_To_Facturak
                    If TacticaImportDAO Is Nothing Then TacticaImportDAO = New CLS_TacticaDAO(GenericSQLConnectionString)
                    TacticaImportDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.AccessBrarara_To_Facturak
                    If BrararaImportDAO Is Nothing Then BrararaImportDAO = New CLS_InterfaseBrararaDAO(GenericSQLConnectionString)
                    BrararaImportDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.XMLOperaQR_To_Facturak
                    If XMLQRDAO Is Nothing Then XMLQRDAO = New CLS_XMLQRDAO(GenericSQLConnectionString)
                    XMLQRDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.JaltaNor_To_Facturak
                    If JaltaNorDAO Is Nothing Then JaltaNorDAO = New CLS_JaltaNorDAO(GenericSQLConnectionString)
                    JaltaNorDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.MelvaTra2012_To_Facturak
                    If MelvaTra2012DAO Is Nothing Then MelvaTra2012DAO = New CLS_MelvaTra2012DAO(GenericSQLConnectionString)
                    MelvaTra2012DAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.XMLDalmeLinDelCarmen_To_Facturak
                    If DalmeLinDelCarmenDAO Is Nothing Then DalmeLinDelCarmenDAO = New CLS_XMLDalmeLinDelCarmenDAO(GenericSQLConnectionString)
                    DalmeLinDelCarmenDAO.ImportDocuments()


                Case CLS_ConfiguracionInfo.eImportProcess.ZalviTor_To_Facturak
                    If ZalviTorDAO Is Nothing Then ZalviTorDAO = New CLS_ZalviTorDAO(GenericSQLConnectionString)
                    ZalviTorDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.DradaLins_To_Facturak
                    ' This DAO, like the ones for AlmacenDeDrogasSales and Veldavik, is built
                    ' without the generic connection string.
                    If DradaLinDAO Is Nothing Then DradaLinDAO = New CLS_InterfazDradaLinDAO()
                    DradaLinDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.PelriVia_To_Facturak
                    XMLPelriViaDAO = New CLS_XMLPelriViaDAO(GenericSQLConnectionString)
                    XMLPelriViaDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.AlmacenDeDrogasSales_To_Facturak
                    If SoldeniaInterfaseSalesDAO Is Nothing Then SoldeniaInterfaseSalesDAO = New CLS_SoldeniaInterfaseSalesDAO()
                    SoldeniaInterfaseSalesDAO.ImportDocuments()


                Case CLS_ConfiguracionInfo.eImportProcess.XmlCFD_To_Facturak
                    'Facturas SAT version 2.2
                    XMLCfd = New CLS_XmlCfdV22(GenericSQLConnectionString)
                    XMLCfd.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.XmlCFDI_To_Facturak
                    'Facturas SAT version 3.2
                    XMLCfdi = New CLS_XmlCfdV32(GenericSQLConnectionString)
                    XMLCfdi.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.GenericStoreProcedure_To_Facturak
                    If StoreProcedureDAO Is Nothing Then StoreProcedureDAO = New CLS_InterfazStoreProcedureDAO(GenericSQLConnectionString)
                    StoreProcedureDAO.ImportDocuments()

                ' This branch calls ImportDocuments_CFDIv33 rather than ImportDocuments.
                Case CLS_ConfiguracionInfo.eImportProcess.XMLOrthodontics_To_Facturak
                    XMLOrthopedicsDAO = New CLS_XMLOrthopedicsDAO(GenericSQLConnectionString)
                    XMLOrthopedicsDAO.ImportDocuments_CFDIv33()

                Case CLS_ConfiguracionInfo.eImportProcess.ZenroZo_To_Facturak
                    If ZenroZoDAO Is Nothing Then ZenroZoDAO = New CLS_ZenroZoDAO(GenericSQLConnectionString)
                    ZenroZoDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.GrupoVelbeRo_To_Facturak
                    If GrupoKelQDAO Is Nothing Then GrupoKelQDAO = New CLS_GrupoVelberoDAO(GenericSQLConnectionString)
                    GrupoKelQDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.Fenmeren_To_Facturak
                    FenmerenDAO = New CLS_InterfaseFenmerenDAO(GenericSQLConnectionString)
                    ' After the import, the DAO's conv value is read into a local.
                    FenmerenDAO.ImportDocuments()
                    Dim conv As String
                    conv = FenmerenDAO.conv

                Case CLS_ConfiguracionInfo.eImportProcess.VelrazoSAP_To_Facturak
                    If VelrazoSapDAO Is Nothing Then VelrazoSapDAO = New CLS_VelrazoDAO(GenericSQLConnectionString)
                    VelrazoSapDAO.ImportDocuments()


                Case CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak
                    VeldavikDAO = New CLS_VeldavikDAO()
                    VeldavikDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.TordeLix_To_Facturak
                    If TordeLixDAO Is Nothing Then TordeLixDAO = New CLS_TordeLixDAO(GenericSQLConnectionString)
                    TordeLixDAO.ImportDocuments()

                Case CLS_ConfiguracionInfo.eImportProcess.TerraRegia_To_Facturak
                    FileGenericDAO = New CLS_FilesGenericDAO(GenericSQLConnectionString)
                    FileGenericDAO.ImportDocuments(ListRFcsInterface)

                Case Else
                    Return
            End Select


        Catch ex As Exception
            ' The error is printed to the console and rethrown; the new exception carries only the
            ' "Error: " prefixed text, not the original as its inner exception.
            Console.WriteLine(String.Format("Error: {0}", ex.Message))
            Throw New Exception(String.Format("Error: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Crear el Archivo que Corresponde al Satelite
    ''' </summary>
    Protected Sub ExecuteFeedBackProcess(ByVal GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo,
                                         ByVal Comprobante As CLS_ComprobanteInfo,
                                         Optional ByVal ListFileRes As List(Of String) = Nothing)
        Try
            ' No Case Else, so a FeedBackProcess with no matching Case writes nothing and returns
            ' normally.
            Select Case gSystemConfig.FeedBackProcess
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SAPB1
                    If SAPImportDAO Is Nothing Then SAPImportDAO = New CLS_SAPB1DAO(GenericSQLConnectionString)
                    SAPImportDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)

                    'Nuevo archivo Fenrero
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Fenrero
                    ' These branches call Shared methods on their BAL classes, so no DAO field is
                    ' created or cached.
                    CLS_InterfazFenreroBAL.SaveFiles_PDF_XML_Repository(GenericSQLOperation, Comprobante)


                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_GrupoDalmelio
                    CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)

                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SimpleDirectory
                    CLS_InterfaseBetaBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)

                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_MsDynamicsGP
                    ' A new instance is built on each call, unlike the VelrazoSap DAO, which is
                    ' cached in a field.
                    Dim vMsDynamicsGPBAL As New CLS_InterfazMsDynamicsGPBAL()
                    vMsDynamicsGPBAL.Guardar_MsDynamicsGP_CLT(GenericSQLOperation, Comprobante)

                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_VelrazoSAP
                    If VelrazoSapDAO Is Nothing Then VelrazoSapDAO = New CLS_VelrazoDAO(GenericSQLConnectionString)
                    VelrazoSapDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)

                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Terra
                    Dim vFilesGeneric As New CLS_FilesGenericDAO(GenericSQLConnectionString)
                    ' Uses only ListFileRes, which needs at least seven entries; a Nothing or
                    ' shorter list throws and is wrapped below. The operation and comprobante are
                    ' not read here, which lets SetFolioNumber pass Nothing.
                    vFilesGeneric.CreateFileCodTerra(ListFileRes(0).ToString(), ListFileRes(1).ToString(), ListFileRes(2).ToString(), ListFileRes(3).ToString(), ListFileRes(4).ToString(), ListFileRes(5).ToString(), ListFileRes(6).ToString())
            End Select
        Catch ex As Exception
            ' Every failure surfaces with this prefix and only the original message text.
            Throw New Exception(String.Format("Al Crear el Archivo del Sistema: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Asigna la Serie del Folio a la Operacion
    ''' </summary>
    Protected Sub SetFolioNumber(
        ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo)

        Try
            Dim vSerieBal As New CLS_SerieBAL()
            ' The serie is trimmed only for the lookup; a Nothing FolioSerie throws
            ' NullReferenceException on Trim.
            Dim vSerieInfo As CLS_SerieInfo = vSerieBal.GetSeriesBySerie(SQLOperacionInfo.FolioSerie.Trim())

            If vSerieInfo IsNot Nothing Then
                ' FolioSerie is replaced with the stored Serie text, so " A " sent by the source
                ' becomes the stored value, and the series object is attached for later steps.
                SQLOperacionInfo.FolioSerie = vSerieInfo.Serie
                SQLOperacionInfo.Serie = vSerieInfo

            Else
                ' When the series is missing under the TerraRegia import, a feedback file is
                ' written before the exception below; the exception is raised for every import
                ' process.
                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.TerraRegia_To_Facturak Then

                    ' The seven entries follow the order CreateFileCodTerra receives them: file
                    ' name, empty, serie, folio, user, export message with date and time, empty.
                    ' The serie entry is the FolioSerie that was looked up.
                    Dim vListStr As New List(Of String) From {SQLOperacionInfo.FacturakFileNameTXT, _
                                                              String.Empty, _
                                                              SQLOperacionInfo.FolioSerie, _
                                                              SQLOperacionInfo.FacturakFolio, _
                                                              Environment.UserName, _
                                                              String.Format("Factura Exportada en {0} {1}", Now.ToShortDateString(), Now.ToShortTimeString()), _
                                                              String.Empty}

                    ' The feedback step chosen by FeedBackProcess runs with Nothing for the
                    ' operation and comprobante; only the Terra case reads the list, so any other
                    ' configured case receives Nothing arguments.
                    ExecuteFeedBackProcess(Nothing, Nothing, vListStr)
                End If

                ' Reached whenever the lookup returns Nothing, so callers never get an operation
                ' without a Serie attached.
                Throw New Exception(String.Format("No Existe la Serie [{0}] con Facturak.", SQLOperacionInfo.FolioSerie))
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

End Class
End Namespace
