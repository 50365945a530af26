' Helpers on the partial interface class that resolve which company configuration a data row
' belongs to by RFC, pick the addenda for an operation, link a used-vehicle complement, post an
' operation's accounting policy to eBook, post the policy for a cancelled payment and build
' interface log entries. They share module-level state: gSystemConfig is the fallback company,
' gGeneralConfig holds the project id and is loaded on demand, and InsertOperacionToEbook
' overwrites gSinfConnectionString with the project's eBook connection before it creates any eBook
' book objects. Errors are mostly rethrown wrapped in Spanish messages, while the payment posting
' reports its outcome through message boxes.
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Configuration.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Configuration.EntityObjects
Imports LORVAVEX.EVRERA.GENERALES.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Backing store for the conv property; nothing in this file reads or writes it directly.
        ''' </summary>
        Private m_DsDetails As DataTable


        ''' <summary>
        ''' Plain get/set over m_DsDetails with no copying or validation, so callers share the same
        ''' DataTable instance.
        ''' </summary>
        Public Property conv As DataTable
            Get
                Return Me.m_DsDetails
            End Get
            Set(value As DataTable)
                Me.m_DsDetails = value
            End Set
        End Property

        ''' <summary>
        ''' Resolves the configuration whose RfcCompany matches the row's Cliente_Proveedor_RFC
        ''' column, and returns Nothing when no entry matches.
        ''' </summary>
        Protected Function GetCompanyFacturakDatabase(row As DataRow, ProjectList As List(Of CLS_ConfiguracionInfo)) As CLS_ConfiguracionInfo
            Dim company As CLS_ConfiguracionInfo = Nothing
            Dim RfcTxt As String
            Try
                ' A missing row or list is not an error: the global system configuration is
                ' returned instead of Nothing.
                If row Is Nothing OrElse ProjectList Is Nothing Then
                    Return MOD_General.gSystemConfig
                End If
                RfcTxt = row("Cliente_Proveedor_RFC").ToString
                ' Hyphens and spaces are stripped before comparing, so a cell value of "ABC-010101
                ' XY1" is compared as "ABC010101XY1"; a DBNull cell becomes an empty string and
                ' only matches an entry whose trimmed RFC is also empty.
                RfcTxt = Replace(RfcTxt, "-", String.Empty)
                RfcTxt = Replace(RfcTxt, " ", String.Empty)
                ' The first matching entry wins, so duplicate RFCs in the list resolve to the
                ' earliest one.
                For Each item As CLS_ConfiguracionInfo In ProjectList
                    If RfcTxt.Trim = item.RfcCompany.Trim Then
                        company = item
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ' Any failure, for example a row without the RFC column or an entry with a Nothing
                ' RfcCompany, is wrapped with the original kept as the inner exception.
                Throw New Exception("ERROR: durante la busqueda de la compañía.", ex)
            End Try
            Return company
        End Function

        ''' <summary>
        ''' Looks up addenda by the receiver's RFC and falls back to the company's general addenda
        ''' for the operation's voucher type, returning Nothing when neither lookup yields a result.
        ''' </summary>
        Protected Function GetAddendaToOperacion(OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
            Dim addendaTipoComprobante As CLS_AddendaInfo = Nothing
            Dim addenda As New CLS_AddendaInfo

            addenda.Rfc = OperacionInfo.Receptor.Rfc

            Dim bal As New CLS_AddendaBAL

            ' The search object only has Rfc set here, so every addenda for that receiver comes
            ' back regardless of voucher type.
            Dim addendas As List(Of CLS_AddendaInfo) = bal.FindBy(addenda)

            If addendas IsNot Nothing AndAlso addendas.Count >= 1 Then
                ' With several addenda, the first one whose voucher type equals the operation's
                ' type is chosen; if none matches, the result stays Nothing and no general addenda
                ' is tried.
                If addendas.Count > 1 Then
                    For Each item As CLS_AddendaInfo In addendas
                        ' TipoComprobante is converted with CDbl before comparing, so a stored "2"
                        ' matches a type Id of 2, and a non-numeric value throws out of this
                        ' method.
                        If CDbl(item.TipoComprobante) = OperacionInfo.TipoComprobante.Id Then
                            addendaTipoComprobante = item
                            Exit For
                        End If
                    Next
                Else
                    ' A single addenda is used as is, without checking its voucher type against
                    ' the operation.
                    addendaTipoComprobante = addendas(0)
                End If
            Else 'NO SE ENCONTRO ADDENDA ASOCIADA CON EL RFC RECEPTOR DE LA OPERACION,  SE IMPLEMENTA ADDENDA GENERAL
                ' The same search object is reused, so its receiver RFC is overwritten by the
                ' company's RFC and the query is narrowed by voucher type and the general flag.
                Dim Compania = (New CLS_CompaniaBAL).GetCompaniaInfo
                addenda.Rfc = Compania.Rfc
                addenda.TipoComprobante = OperacionInfo.TipoComprobante.Id
                addenda.IsAddendaGeneral = True
                addendas = bal.FindBy(addenda)
                If addendas IsNot Nothing AndAlso addendas.Count > 0 Then
                    addendaTipoComprobante = addendas(0)
                Else
                    addendaTipoComprobante = Nothing
                End If
            End If
            Return addendaTipoComprobante
        End Function

        ''' <summary>
        ''' Stamps the operation's Id on its used-vehicle complement and persists it; operations
        ''' without a complement or vehicle are left untouched.
        ''' </summary>
        Protected Function SetRelationOperationWithComplemento(m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo,
                                                      OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                If OperacionInfo.Complemento IsNot Nothing AndAlso OperacionInfo.Complemento.VehiculoUsado IsNot Nothing Then
                    Dim VehiculoDao As New DataLayer.Complementos.CLS_VehiculosUsadosDAO
                    ' The Id must already be assigned, since the update stores whatever value
                    ' OperacionInfo.Id holds at this point.
                    OperacionInfo.Complemento.VehiculoUsado.OperacionId = OperacionInfo.Id
                    VehiculoDao.Update(OperacionInfo.Complemento.VehiculoUsado)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        'Metodo creado para parametrizar el provider customer info de 
        'acuerdo al origen_operacion_sistema_IdSiste asociado 
        Private Sub InsertOperacionToEbook(ByVal systemOrigen As String, ByVal systemId As Integer)

            ' Every failure inside, including the validation errors thrown below, reaches the
            ' outer handler and is rethrown with only its message kept after a common prefix.
            Try
                Dim cuenta As String = String.Empty
                Dim idSinfProject As Integer = 0
                ' A project id of zero is replaced by the global project code, and the result is
                ' written back into the shared configuration for later calls.
                If gGeneralConfig.IdSINFProject = 0 Then
                    gGeneralConfig.IdSINFProject = EVRERA.GLOBAL.CONFIG.ProjectCode
                End If

                If gGeneralConfig.IdSINFProject > 0 Then
                    idSinfProject = gGeneralConfig.IdSINFProject
                    'PARAMETROS DE SESSION EBOOK, TRAIDOS DE LA BASE DE DATOS DE EVRERA7, (ABRE)
                    Dim sysInfo = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()).GetProjectFromSys(idSinfProject)
                    ' When the local project lookup gives nothing, the license service is
                    ' activated and queried instead; the eBook server, user, password and database
                    ' all come from this project record.
                    If sysInfo Is Nothing Then
                        Dim chksvc = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        chksvc.LicenseServiceActive()
                        sysInfo = chksvc.GetProject(idSinfProject)
                    End If 'PARAMETROS DE SESSION EBOOK, TRAIDOS DE LA BASE DE DATOS DE EVRERA7, (CIERRA)
                    ' The connection string is built and published globally before CLS_Book and
                    ' CLS_Book_Document are created below.
                    Dim evreraEBookConnStr As String = SqlHelper.BuildSQLConnectionString(sysInfo.EbookServer, sysInfo.EbookUser, sysInfo.EbookPassword, sysInfo.EbookDatabase)

                    'TOMA CONEXION EBOOK ASOCIADA A LA EMPRESA SELECCIONADA, DESDE LA VARIABLE GLOBAL gSinfConnectionString
                    gSinfConnectionString = evreraEBookConnStr
                    ' Document number 1 of book "POSIB1" is loaded only to read its header table,
                    ' whose first row supplies the three candidate account values.
                    Dim bookTest = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("POSIB1"))
                    bookTest.SetNumDocto(1)
                    ' Without a header row there is no account source, so processing stops here.
                    If bookTest.dtEnc Is Nothing OrElse bookTest.dtEnc.Rows.Count <= 0 Then
                        Throw New Exception("ERROR: No se pudo recuperar el id de la poliza para la alta en Ebook.")
                    End If
                    ' A DBNull column reads as an empty string. Only the column used by the selected
                    ' origin must hold a value in row 0.
                    Dim m_ValorCTaCompraPoliza As String = bookTest.dtEnc.Rows(0)(CLS_DAO_Definition.STR_ETIQUETA_DEFAULT_CTA_POLIZA).ToString
                    Dim valueProveedor As String = bookTest.dtEnc.Rows(0)(CLS_DAO_Definition.PROVEEDOR_RFC_FACTURA_COMPRA).ToString
                    Dim valueCuentaProveedor As String = bookTest.dtEnc.Rows(0)(CLS_DAO_Definition.CTA_CONTABLE_PROVEEDOR_FACT_COM).ToString
                    Dim tipoPoliza As String = String.Empty
                    Dim tipoCargo As String = String.Empty
                    Dim tipoAbono As String = String.Empty
                    ' Defaults to "4"; each origin branch below assigns its own value, and unknown
                    ' origins throw before it is used.
                    Dim segmentoOrigen As String = "4"
                    Dim etiquetaSeparadorCuentas As String = String.Empty

                    ' The origin picks which header column supplies the account and which policy
                    ' type, debit and credit labels, origin segment and account separator label
                    ' are passed to the automatic posting.
                    Select Case systemOrigen
                        Case CLS_DAO_Definition.ORIGEN_OPERACION_CONSUMO_DEPARTAMENTO_MONEDA_NACIONAL
                            If String.IsNullOrEmpty(m_ValorCTaCompraPoliza) Then
                                Throw New Exception("No se puede revisar la informacion de la cuenta contable asociada a la operación.")
                            End If

                            'Si la operación es nacional, se obtiene la cuenta del datarow, y se asignan valores a variables locales
                            cuenta = m_ValorCTaCompraPoliza
                            tipoPoliza = CLS_DAO_Definition.CTAS_GENERAL_TIPO_CAMBIO_1_0
                            tipoCargo = CLS_ConstantesEbook.strCargo
                            tipoAbono = CLS_ConstantesEbook.strAbono
                            segmentoOrigen = CLS_DAO_Definition.ORIGEN_OPERACION_CONSUMO_DEPARTAMENTO_MONEDA_NACIONAL
                            etiquetaSeparadorCuentas = CLS_DAO_Definition.STR_ETIQUETA_SEPARADOR_PROVEEDORES_CTA_CONTABLE


                        ' Foreign supplier purchases take the account from the supplier account
                        ' column and pass literal column names as the debit and credit labels
                        ' instead of the eBook constants.
                        Case CLS_DAO_Definition.ORIGEN_OPERACION_CONSUMO_PROVEEDORES_EXTRANJEROS

                            If String.IsNullOrEmpty(valueCuentaProveedor) Then
                                Throw New Exception("No se puede revisar la informacion de la cuenta contable asociada a la operación.")
                            End If
                            'Si la operación es Extrangera, se obtiene la cuenta del datarow, y se asignan valores a variables locales
                            cuenta = valueCuentaProveedor
                            tipoPoliza = CLS_DAO_Definition.CARGO_DOC_COMPRA_TIPO_CAMBIO
                            tipoCargo = "PROVEEDOR_RFC_FACTURA_COMPRA"
                            tipoAbono = "FACTURA_COMPRA_CUENTA_CONTABLE"
                            segmentoOrigen = "4"
                            etiquetaSeparadorCuentas = CLS_DAO_Definition.STR_ETIQUETA_SEPARADOR_PROVEEDORES_EXTRANJEROS_CTA_CONTABLE


                        ' This origin uses the supplier RFC column value as the account and reuses
                        ' the national segment constant together with a sales policy type.
                        Case CLS_DAO_Definition.ORIGEN_OPERACION_CONSUMO_PROVEEDOR_EXTRANJERO_BARES_RESTAURANTES_CAFETERIAS_GUATEMALA

                            If String.IsNullOrEmpty(valueProveedor) Then
                                Throw New Exception("No se puede revisar la informacion de la cuenta contable asociada a la operación.")
                            End If
                            cuenta = valueProveedor
                            tipoPoliza = CLS_DAO_Definition.VENTAS_GENERAL_TIPO_CAMBIO_1_0
                            tipoCargo = CLS_ConstantesEbook.strCargo
                            tipoAbono = CLS_ConstantesEbook.strAbono
                            segmentoOrigen = CLS_DAO_Definition.ORIGEN_OPERACION_CONSUMO_DEPARTAMENTO_MONEDA_NACIONAL
                            etiquetaSeparadorCuentas = CLS_DAO_Definition.VENTAS_EXT_CTA_BOTELLA_VINOS_LICORES_AGUA

                        ' Any origin outside the three handled constants is rejected, so no policy
                        ' is created for it.
                        Case Else
                            Throw New Exception("El origen de la operación no es valido para la contabilización.")
                    End Select

                    Dim cuentaBAL As New CLS_CuentaContableBAL
                    ' The chosen account must already exist in eBook; a missing account aborts
                    ' with its trimmed code in the message.
                    Dim cuentaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = cuentaBAL.GetCuentaInfo(cuenta)
                    If cuentaInfo Is Nothing Then
                        Throw New Exception(String.Format("No se encontro la cuenta contable {0} en Ebook.", cuenta.Trim()))
                    End If
                    ' Loads the full account table into the helper so the automatic posting can
                    ' work against it.
                    cuentaBAL.HelperDataTable = cuentaBAL.GetCuentasContablesExt("cuenta_contable", String.Empty)
                    ' The reference combines a fixed prefix with the system id, e.g. systemId 57
                    ' gives "POLIZA DE INGRESO 57".
                    Dim iRef As String = String.Format("POLIZA DE INGRESO {0}", systemId)
                    Dim bouBAL As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(tipoPoliza, iRef)
                    ' A Nothing result from the automatic posting is treated as a failed policy.
                    If cuentaBAL.AltaCuenta_Automatica(bouBAL, cuentaInfo, systemId, tipoCargo, tipoAbono, segmentoOrigen, etiquetaSeparadorCuentas) Is Nothing Then
                        Throw New Exception("No se pudo completar satisfactoriamente la poliza contable.")
                    End If
                Else
                    ' With no project id, an exception is raised only when the alert for FACTURAK
                    ' is non-empty; otherwise the method returns without posting anything.
                    If Not String.IsNullOrEmpty(GetSatelliteAlert("FACTURAK")) Then
                        Throw New Exception("El modulo FACTURAK no se encuentra activo.")
                    End If
                End If
            Catch ex As Exception
                ' The original exception is not kept as the inner exception, so its stack trace is
                ' lost to callers.
                Throw New Exception("Ocurrio un error durante proceso de contabilización: " + ex.Message)
            End Try
        End Sub

        Public Sub ContabilizaFactCancelada(CFDCancelado As Integer, m_OperationInfo As CLS_OperacionInfo)
            ' The If below overrides the CBool result, so only a value of exactly 1 continues; 0,
            ' 2 or -1 all return.
            Dim bBucarPolizaCanc As Boolean = CBool(CFDCancelado)
            If CFDCancelado = 1 Then
                bBucarPolizaCanc = True
            Else
                bBucarPolizaCanc = False
            End If

            If bBucarPolizaCanc = True Then
                Dim Folio As String = m_OperationInfo.FolioSerie.ToString.Trim
                Dim SerieBAL As New CLS_SerieBAL
                Dim seriesInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(Folio)
                Dim Numero As String = m_OperationInfo.FolioNumber.ToString.Trim
                Dim ConfigBAL As New CLS_GeneralConfigBAL
                ' The general configuration is loaded lazily and cached in the module variable for
                ' later callers.
                If MOD_General.gGeneralConfig Is Nothing Then
                    MOD_General.gGeneralConfig = ConfigBAL.LoadGeneralConfiguracion()
                End If
                Dim ContCanc As Boolean = MOD_General.gGeneralConfig.CxCContabilizaAutomatica

            Else
                Return
            End If
        End Sub

        ''' <summary>
        ''' Posts the cancellation policy of a payment once per operation; a repeated call only
        ''' reports the folio already stored.
        ''' </summary>
        Public Sub ContabilizaPagoCancelado(m_ComprobanteInfo As CLS_ComprobanteInfo, Num_Doc As String)
            'Codigo para contabilizar pagos

            Dim PagosBAL As New CLS_RecepcionPagosBAL
            Dim m_PagoInfo = PagosBAL.GetComplementoByNumDoc(Num_Doc)
            Dim FolioSerie As String = m_ComprobanteInfo.FolioSeries
            Dim SerieBAL As New CLS_SerieBAL
            Dim seriesInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(FolioSerie)

            Dim OperacionBAL As New CLS_OperacionBAL
            Dim OperacionInfo As CLS_OperacionInfo

            ' Operations are located by folio number when the voucher has no UUID and by UUID
            ' otherwise; in Visual Basic a Nothing UUID also equals String.Empty here.
            If m_ComprobanteInfo.UUID = String.Empty Then
                OperacionInfo = OperacionBAL.GetOperacionPolizaCXCByFolioNumber(seriesInfo, m_ComprobanteInfo.FolioNumber)
            Else
                OperacionInfo = OperacionBAL.GetOperacionPolizaCXCByUUID(seriesInfo, m_ComprobanteInfo.UUID)
            End If

            If OperacionInfo IsNot Nothing Then
                ' An empty cancellation folio means no policy has been posted yet, so one is
                ' generated for the payment found by Num_Doc and its folio is saved back to the
                ' operation.
                If String.IsNullOrEmpty(OperacionInfo.cxcFolioPolizaCanc) Then
                    Dim FolioPoliza As String = PagosBAL.GenerarPolizaPago(m_PagoInfo, True)
                    OperacionInfo.cxcFolioPolizaCanc = FolioPoliza
                    OperacionBAL.UpdateFolioPolizaCXC(OperacionInfo, True)
                Else
                    ' Already-posted operations are reported to the user instead of being posted
                    ' again.
                    MessageBox.Show("Operación ya contabilizada, número de poliza: " & OperacionInfo.cxcFolioPolizaCanc, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("La operación no fue encontrada, no se creará la poliza Contable.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        End Sub

        ''' <summary>
        ''' Builds a log entry for a data load event; only "REGISTRO_NUEVO" and "REGISTRO_PRODUCTO"
        ''' set a description, and Position selects the detail line for products.
        ''' </summary>
        Public Function FillBitacoraObject(OperacionInfo As CLS_OperacionInfo, Evento As String, Optional Position As Integer = 0) As CLS_BitacoraInterfaseAlphaInfo
            Dim Cliente As New CLS_ClienteInfo
            Dim Producto As New CLS_ProductoInfo
            Dim tieneCuentaContable As Boolean = False
            Dim BitacoraInfo As New CLS_BitacoraInterfaseAlphaInfo
            Try
                With BitacoraInfo
                    .Id = 0
                    ' Id 0 and today's date without time are set before the event is inspected.
                    .FechaDeEvento = Now.Date
                    .Origen = "Carga de Datos"
                    .Evento = Evento
                    Select Case Evento
                        ' The client is looked up by receiver RFC, and the description includes
                        ' its account key only when that key is not blank.
                        Case "REGISTRO_NUEVO"
                            Dim ClienteBAL As New CLS_ClienteBAL
                            Cliente = ClienteBAL.GetClienteByRfc(OperacionInfo.Receptor.Rfc)
                            If Not String.IsNullOrWhiteSpace(Cliente.CveCtaContable) Then
                                tieneCuentaContable = True
                            End If
                            ' If evaluates only the chosen format call. So the account key is read
                            ' only when the client has one.
                            .Descripcion = If(tieneCuentaContable, String.Format("Registro de Cliente: {1}, Cuenta Contable: {0}", Cliente.CveCtaContable.ToString.Trim, OperacionInfo.Receptor.RazonSocial), String.Format("Registro de Cliente: {0}", OperacionInfo.Receptor.RazonSocial))
                        Case "REGISTRO_PRODUCTO"
                            Dim productoBAL As New CLS_ProductoBAL
                            ' Only the first row of the product lookup by the detail line's code
                            ' is examined.
                            Dim prodDT As DataTable = productoBAL.cxc_ObtenProductosByClave(OperacionInfo.Detalle(Position).Codigo)
                            If Not String.IsNullOrWhiteSpace(prodDT.Rows(0).Item("cuenta_contable").ToString.Trim) Then
                                tieneCuentaContable = True
                            End If
                            ' IIf evaluates both formats, so the product row and detail line are
                            ' read even when no account is shown.
                            .Descripcion = IIf(tieneCuentaContable, String.Format("Registro de Producto {1}, Cuenta Contable: {0}", prodDT.Rows(0).Item("cuenta_contable").ToString.Trim, OperacionInfo.Detalle(Position).Descripcion), String.Format("Registro de Producto {0}", OperacionInfo.Detalle(Position).Descripcion))
                    End Select
                    .UsuarioEvento = EVRERA.GLOBAL.gUsuario.Login
                    ' The note reflects the account flag, so any other event, which never sets the
                    ' flag, always gets the no-account note.
                    .Message = IIf(tieneCuentaContable, "Nota: Se insertaron nuevos datos.", "Nota: No contiene Cuenta Contable.")
                End With
            Catch
            End Try
            ' Errors are swallowed, so a failure part way returns the entry with only the fields
            ' set before it, without user or note.
            Return BitacoraInfo
        End Function

        ''' <summary>
        ''' Same RFC matching as GetCompanyFacturakDatabase, but reads the Receptor_RFC column of a
        ''' payment row instead of the client or supplier RFC.
        ''' </summary>
        Protected Function GetCompanyFacturakDatabasePago(row As DataRow, ProjectList As List(Of CLS_ConfiguracionInfo)) As CLS_ConfiguracionInfo
            Dim company As CLS_ConfiguracionInfo = Nothing
            Dim RfcTxt As String
            Try
                If row Is Nothing OrElse ProjectList Is Nothing Then
                    Return MOD_General.gSystemConfig
                End If
                RfcTxt = row("Receptor_RFC").ToString
                RfcTxt = Replace(RfcTxt, "-", String.Empty)
                RfcTxt = Replace(RfcTxt, " ", String.Empty)
                For Each item As CLS_ConfiguracionInfo In ProjectList
                    If RfcTxt.Trim = item.RfcCompany.Trim Then
                        company = item
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Throw New Exception("ERROR: durante la busqueda de la compañía.", ex)
            End Try
            Return company
        End Function
    End Class

End Namespace
