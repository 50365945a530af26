Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation

Public Class CLS_ClienteBAL
    Private dao As CLS_ClienteDAO
    Private _connectionString As String = Nothing
    Public ApplicationPath As String = String.Empty

    Public Sub New()
        dao = New CLS_ClienteDAO
    End Sub

    Public Property ConnectionString() As String
        Get
            Return dao.ConnectionString
        End Get
        Set(ByVal value As String)
            _connectionString = value
            dao.ConnectionString = value
        End Set
    End Property

    Private Function NewDao() As CLS_ClienteDAO
        Dim d As New CLS_ClienteDAO
        If _connectionString IsNot Nothing Then
            d.ConnectionString = _connectionString
        End If
        Return d
    End Function

    ''' <summary>
    ''' Guarda o actualiza un cliente, primero tratando de localizarlo por Rfc, si existe
    ''' entonces le actualiza los datos, si no existe hace un nuevo registro.
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveOrUpdate(ByVal ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            Dim rowCount As Integer

            dao = NewDao()
            If Save_His_Clientes(ClienteInfo, String.Empty) Then
                'Existe, entonces actualiza
                Dim p As CLS_ClienteInfo = dao.GetClienteByRfc(ClienteInfo.Rfc)

                'La clave de cuenta contable la respeta previa
                ClienteInfo.CveCtaContable = p.CveCtaContable
                rowCount = dao.Update(ClienteInfo, String.Empty)
            Else
                'No Existe, crea un nuevo registro
                rowCount = dao.Insert(ClienteInfo, String.Empty)
            End If

            Return rowCount
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' Fecha		: Enero del 2012
    ''' Resumen		: Actualiza o inserta un nuevo cliente.
    Public Function Save(ByVal ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            Dim rowCount As Integer

            dao = NewDao()
            If Save_His_Clientes(ClienteInfo, String.Empty) Then
                'Existe, entonces actualiza
                rowCount = dao.Update(ClienteInfo, String.Empty)
            Else
                'No Existe, crea un nuevo registro
                rowCount = dao.Insert(ClienteInfo, String.Empty)
            End If

            Return rowCount
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Resumen	  : Funcion para guardar el catalogo de clientes, esta funcion 
    '''              verifica que el cliente no exista hace el guardado en la base 
    '''              de datos, 
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToFillCatalog(ByVal ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            Dim rowCount As Integer

            dao = NewDao()
            If ClienteInfo.Rfc.Trim() <> String.Empty Then
                If Not Save_His_Clientes(ClienteInfo, String.Empty) Then
                    'Agreagar Nombre Comercial del Cliente.....
                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Inserta cliente nuevo" + ClienteInfo.Rfc.ToString, "facturacion", EventLogEntryType.Information, "12")
                    ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                    ClienteInfo.Email = IIf(ClienteInfo.Email.Trim = String.Empty, "sin.correo@cliente.example", ClienteInfo.Email)
                    rowCount = dao.Insert(ClienteInfo, String.Empty)
                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Inserta cliente nuevo" + ClienteInfo.Rfc.ToString + " , resultado: " + CStr(rowCount), "facturacion", EventLogEntryType.Information, "12")
                Else
                    rowCount = ClienteInfo.Id
                End If
            End If
            Return rowCount
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resumen	  : Esta funcion verifica que no exista el cliente y lo guarda en caso de
    '''             que no exista.
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToFillCatalogByClave(ByVal ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            Dim rowCount As Integer

            dao = NewDao()
            If dao.GetClienteByClave(ClienteInfo.ClaveCliente) Is Nothing Then
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Inserta cliente nuevo" + ClienteInfo.Rfc.ToString, "facturacion", EventLogEntryType.Information, "12")
                ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                ClienteInfo.Email = IIf(ClienteInfo.Email.Trim = String.Empty, "sin.correo@cliente.example", ClienteInfo.Email)
                rowCount = dao.Insert(ClienteInfo, String.Empty)
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Inserta cliente nuevo" + ClienteInfo.Rfc.ToString + " , resultado: " + CStr(rowCount), "facturacion", EventLogEntryType.Information, "12")
            End If
            Return rowCount
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resumen	  : Esta funcion busca el cliente de manera personalizada y lo inserta 
    '''              en caso de que no exista.
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToFillCatalogByFind(ByVal ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            Dim rowCount As Integer
            Dim myClienteDB As New CLS_ClienteInfo

            myClienteDB.Rfc = ClienteInfo.Rfc
            myClienteDB.NombreComercial = ClienteInfo.NombreComercial
            myClienteDB.RazonSocial = ClienteInfo.RazonSocial
            myClienteDB.DomicilioFical = ClienteInfo.DomicilioFical

            dao = NewDao()

            If dao.FindBy(myClienteDB) Is Nothing Then
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Inserta cliente nuevo" + ClienteInfo.Rfc.ToString, "facturacion", EventLogEntryType.Information, "12")
                rowCount = dao.Insert(ClienteInfo, String.Empty)
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Inserta cliente nuevo" + ClienteInfo.Rfc.ToString + " , resultado: " + CStr(rowCount), "facturacion", EventLogEntryType.Information, "12")
            End If
            Return rowCount
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function CuentaContableClienAutomatico(ByVal Cliente As CLS_ClienteInfo) As Integer
        Dim _SATProject As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo
        Dim BI_CLS_ProjectBAL As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        Dim ID_Project As Integer = 0
        Dim BI_Book_Document As eBook.BusinessLayer.CLS_Book_Document
        Dim BCEnterprise As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

        Try
            Dim NumEmp As String = String.Empty
            Dim dao As New CLS_ClienteDAO

            If gGeneralConfig.IdSINFProject = 0 Then
                gGeneralConfig.IdSINFProject = ProcLorvavex.GLOBAL.CONFIG.ProjectCode
            End If
            If gGeneralConfig.IdSINFProject > 0 Then
                ID_Project = gGeneralConfig.IdSINFProject
                BI_CLS_ProjectBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                _SATProject = BI_CLS_ProjectBAL.GetProjectFromSys(ID_Project)
                If _SATProject Is Nothing Then
                    BCEnterprise = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    BCEnterprise.LicenseServiceActive()
                    _SATProject = BCEnterprise.GetProject(ID_Project)
                End If
                gSinfConnectionString = SqlHelper.BuildSQLConnectionString(_SATProject.EbookServer, _SATProject.EbookUser, _SATProject.EbookPassword, _SATProject.EbookDatabase)
                BI_Book_Document = New eBook.BusinessLayer.CLS_Book_Document(New eBook.BusinessLayer.CLS_Book().GetBook("CUENTAS"))
                BI_Book_Document.SetNumDocto(1)
                If Not BI_Book_Document.dtEnc Is Nothing AndAlso BI_Book_Document.dtEnc.Rows.Count > 0 Then
                    Dim BI_Entidad As String = "USUARIO" 'Nombre de la Entidad o Libro
                    Dim BI_CveEntidad As String = String.Empty 'Clave Unica de la Entidad
                    Dim BI_CveCtaContable As String = String.Empty
                    Dim BI_CampoEntidad As String = String.Empty
                    Dim BI_CampoCveCtaContable As String = String.Empty
                    Dim BI_CampoEntidad_Clave As String = String.Empty
                    Dim BI_CampoEntidad_Desc As String = String.Empty

                    Dim Cliente_DB As CLS_ClienteInfo
                    Cliente_DB = dao.GetClienteByRfc(Cliente.Rfc)
                    If Not Cliente_DB Is Nothing AndAlso String.IsNullOrEmpty(Cliente_DB.CveCtaContable) Then
                        'El Valor de la Clave Unico de la Entidad
                        BI_CveCtaContable = String.Empty
                        BI_CampoEntidad = String.Empty
                        BI_CampoCveCtaContable = String.Empty
                        BI_CampoEntidad_Clave = String.Empty
                        BI_CampoEntidad_Desc = String.Empty

                        Dim value As Object = BI_Book_Document.dtEnc.Rows(0)("CLIENTE_ID").ToString.Trim
                        If String.IsNullOrEmpty(value) Then
                            Throw New Exception("El Cliente NO está registrado en el Sistema Administrativo")
                        End If
                        BI_CveEntidad = value 'Clave Unica de la Entidad

                        'Nombre del Campo en el Libro donde guarda a la clave de la Cuenta Contable
                        BI_CampoCveCtaContable = "CLIENTE_ID" 'CAMPO QUE ESTARÁ A NIVEL DE LIBRO -EJEM: CVE_CLIENTE
                        BI_CampoEntidad = "Cliente" 'Nombre del Campo en el Libro donde guarda el nombre de la Entidad, si el valor de la clave de la entidad
                        BI_CampoEntidad_Clave = "ClienteId" 'Nombre del Campo en el libro donde guarda la Clave de la Empresa
                        BI_CampoEntidad_Desc = "NombreComercial" 'Name of the Field on the Book where client name is stored
                        Dim BI_CtaContable_DB As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
                        Dim BT_CtaContableBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()

                        BI_CtaContable_DB = BT_CtaContableBAL.GetCuentaInfo(BI_CveEntidad)
                        If BI_CtaContable_DB Is Nothing Then
                            Throw New Exception(String.Format("El Valor de la Clave '{0}' NO está registrado en el Sistema Administrativo", BI_CveEntidad.Trim))
                        End If
                        BT_CtaContableBAL.HelperDataTable = BT_CtaContableBAL.GetCuentasContablesExt("NIVEL = 1", String.Empty)

                        Dim BI_BokDataSetInfo As New eBook.BusinessLayer.CLS_BookDataset(BI_Entidad, String.Format("[CLIENTE_ID]= {0}", Cliente_DB.Id))

                        If BT_CtaContableBAL.AltaCuenta_Automatica(BI_BokDataSetInfo, BI_CtaContable_DB, Cliente_DB.Id, BI_CampoEntidad_Clave, BI_CampoEntidad_Desc, BI_CampoEntidad, BI_CampoCveCtaContable) Is Nothing Then
                            Throw New Exception("Algo Salio Mal al Crear la Cuenta Contable para el Id Empresa Agregado.")
                        End If
                    End If
                End If
            Else
                If Not String.IsNullOrEmpty(MOD_Funciones.GetSatelliteAlert(Fundamentos.SAT_Modulos.Facturacion, "1")) Then
                    Throw New Exception("SE REQUIERE LICENCIA PARA CONTABILIDAD Y FACTURACIÓN")
                End If
            End If
        Catch ex As Exception
            Throw New Exception("TheadCreacionCtaCble: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Resumen	  : Esta funcion verifica que no exista el cliente en el ambiente 
    '''              concentrador del SAMI y lo actualiza
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <param name="remoteConnection"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToFillCatalog(ByVal ClienteInfo As CLS_ClienteInfo, ByVal remoteConnection As String) As Integer
        Try
            Dim newClientId As Integer

            dao = NewDao()
            If Not Save_His_Clientes(ClienteInfo, remoteConnection) Then
                'Agreagar Nombre Comercial del Cliente.....
                ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                ClienteInfo.Email = IIf(ClienteInfo.Email.Trim = String.Empty, "sin.correo@cliente.example", ClienteInfo.Email)
                newClientId = dao.Insert(ClienteInfo, remoteConnection)
                Dim EndUser As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                EndUser.ClientId = newClientId
                EndUser.Name = ClienteInfo.NombreComercial
                EndUser.Empresa = ClienteInfo.RazonSocial 'Nombre fiscal en el XML
                EndUser.Email = ClienteInfo.Email
                EndUser.UserName = ClienteInfo.Rfc
                EndUser.Password = ClienteInfo.Rfc
                dao.InsertEndUser(EndUser, remoteConnection)
            End If
            Return newClientId
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fecha		: Enero del 2012
    ''' Resumen		: Obtiene un cliente por su clave de cliente
    Public Function GetClienteByClave(ByVal ClaveCliente As String) As CLS_ClienteInfo
        Try
            dao = NewDao()
            Return dao.GetClienteByClave(ClaveCliente)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fecha		: Enero del 2012
    ''' Resumen		: Obtiene un cliente por su clave de referencia
    Public Function GetClienteByReferencia(ByVal Referencia As String) As CLS_ClienteInfo
        Try
            dao = NewDao()
            Return dao.GetClienteByReferencia(Referencia)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function GetClienteByRfc(ByVal RFC As String) As CLS_ClienteInfo
        Try
            dao = NewDao()
            Return dao.GetClienteByRfc(RFC)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function GetClienteByRfcNum_Doc(ByVal RFC As String, ByVal NumeroDocumento As String) As CLS_ClienteInfo
        Try
            dao = NewDao()
            Return dao.GetClienteByRfc(RFC, NumeroDocumento)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fecha		: Enero del 2012
    ''' Resumen		: Verifica y actualiza el RFC/Cliente en Sistema Principal SAMI.
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Save_His_Clientes(ByVal ClienteInfo As CLS_ClienteInfo, ByVal Remote_Connection_String As String) As Boolean
        Try
            Dim Cliente_DB As CLS_ClienteInfo
            dao = NewDao()

            'No puede haber dos clientes iguales, verifica que el cliente que se este ingresando
            'no exista previamente
            If Remote_Connection_String = String.Empty Then
                '20230721 (para poder cargar individualmente los clientes sin importar que llave secundaria esta usando, ya que no hubo actualizacion del rfc desde hace un año 
                '              y no hay forma de asignar un numero aleatorio en la llave secundaria)
                If ClienteInfo.ClaveCliente = "VentasGenerales" OrElse String.IsNullOrEmpty(ClienteInfo.ClaveCliente) Then
                    'Si no tiene clave se busca solo por RFC
                    Cliente_DB = dao.GetClienteByRfc(ClienteInfo.Rfc)
                Else
                    'Si tiene clave se busca por RFC y la clave
                    Cliente_DB = dao.GetClienteByRfcClave(ClienteInfo.Rfc, ClienteInfo.ClaveCliente)
                End If
            Else
                'Aqui para el Traficoweb busca por Rfc, el nombre del ambiente (la funcionalidad que funciona con remote_connection string, esta solo en Traficoweb)
                'Y la clave del integrador, cuando la clave es vacia entonces le pone cero, en la consulta no se debe buscar por Folio Fiscal, puesto que en el tiempo
                'de haberse hecho el ultimo registro quiere decir que el folio fiscal puede estar cambiado.

                'Nota: El Rfc no significa que sea único, por lo que hay varios condicionales para evitar que el cliente no se confunda
                If ClienteInfo.ClaveCliente = "VentasGenerales" OrElse String.IsNullOrEmpty(ClienteInfo.ClaveCliente) Then
                    Cliente_DB = dao.GetClienteByRfc_Concentrador(ClienteInfo.Rfc, Remote_Connection_String, 0)
                Else
                    Cliente_DB = dao.GetClienteByRfc_Concentrador(ClienteInfo.Rfc, Remote_Connection_String, ClienteInfo.ClaveCliente)
                End If
            End If

            If Not Cliente_DB Is Nothing Then
                ClienteInfo.Id = Cliente_DB.Id
                Return True
            Else
                ClienteInfo.Id = 0
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Function GetCatalogoDeClientes() As DataTable
        Try
            dao = NewDao()
            Return dao.GetCatalogoDeClientes()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function FindBy(ByVal ClientInfo As CLS_ClienteInfo) As List(Of CLS_ClienteInfo)
        Return New CLS_ClienteDAO().FindBy(ClientInfo)
    End Function

    Public Function AddInvoicesByClientButtonToIntegrador(ByVal IntegradorId As Integer) As Boolean
        Dim icoFullPath As String = String.Empty
        Dim _BTN_Info As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo
        Dim _BTN_BAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
        Dim BTN_Id As Integer = 0
        Dim BTN_All As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo)
        Dim BI_AppExtAssemblyBookConfigBAL As New eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig
        Dim Valor As Boolean = BI_AppExtAssemblyBookConfigBAL.SatelliteIsInstalled(Fundamentos.SAT_Modulos.eBook)

        If Not Valor Then

            If IntegradorId > 0 Then
                _BTN_BAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
                _BTN_Info = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo

                'Busca el boton en el Menu RFC y prompt Facturas emitidas
                _BTN_Info.IdConfiguracion = IntegradorId
                _BTN_Info.ProgramName = "mnFacturasV33"
                _BTN_Info.ProgramSectionName = "RFC"
                _BTN_Info.Prompt = "Facturas emitidas"

                BTN_All = _BTN_BAL.FindBy(_BTN_Info)
                If BTN_All Is Nothing OrElse BTN_All.Count <= 0 Then
                    _BTN_Info.IdConfiguracion = IntegradorId
                    _BTN_Info.ProgramName = "mnFacturasV33"
                    _BTN_Info.ProgramSectionName = "RFC"
                    _BTN_Info.Prompt = "Facturas emitidas"
                    _BTN_Info.MinetraOptionType = 0
                    _BTN_Info.Description = "Facturas emitidas"
                    _BTN_Info.ExeFullPath = "eFacturas.exe"
                    _BTN_Info.ExeParameters = "'table=FacturasEmitidas;From=eBook'"
                    _BTN_Info.OptionTypeId = 0
                    _BTN_Info.Order = 1
                    _BTN_Info.ProcessType = 1
                    _BTN_Info.UpdateAfterExecution = False
                    BTN_Id = _BTN_BAL.Save(_BTN_Info)
                    icoFullPath = GenerateIconFromRes("eBook_Finance.jpg")
                    If Not String.IsNullOrEmpty(icoFullPath) Then
                        If System.IO.File.Exists(icoFullPath) Then
                            _BTN_BAL.UploadIconImageFile(BTN_Id, icoFullPath, ProcLorvavex.GLOBAL.gUsuario.Iniciales)
                        End If
                    End If
                End If

                'Busca el boton en la seccion Facturas emitidas y prompt Facturas emitidas
                _BTN_Info = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo
                _BTN_Info.IdConfiguracion = IntegradorId
                _BTN_Info.ProgramName = "mnFacturasV33"
                _BTN_Info.ProgramSectionName = "mnFacturasEmitidas"
                _BTN_Info.Prompt = "Facturas emitidas"

                BTN_All = _BTN_BAL.FindBy(_BTN_Info)
                If BTN_All Is Nothing OrElse BTN_All.Count <= 0 Then
                    _BTN_Info.IdConfiguracion = IntegradorId
                    _BTN_Info.ProgramName = "mnFacturasV33"
                    _BTN_Info.ProgramSectionName = "mnFacturasEmitidas"
                    _BTN_Info.Prompt = "Facturas emitidas"
                    _BTN_Info.MinetraOptionType = 0
                    _BTN_Info.Description = "Facturas emitidas"
                    _BTN_Info.ExeFullPath = "eFacturas.exe"
                    _BTN_Info.ExeParameters = "'table=FacturasEmitidas;From=eBook'"
                    _BTN_Info.OptionTypeId = 0
                    _BTN_Info.Order = 1
                    _BTN_Info.ProcessType = 1
                    _BTN_Info.UpdateAfterExecution = False
                    BTN_Id = _BTN_BAL.Save(_BTN_Info)
                    If String.IsNullOrEmpty(icoFullPath) Then
                        icoFullPath = GenerateIconFromRes("eBook_Finance.jpg")
                    End If
                    If Not String.IsNullOrEmpty(icoFullPath) Then
                        If System.IO.File.Exists(icoFullPath) Then
                            _BTN_BAL.UploadIconImageFile(BTN_Id, icoFullPath, ProcLorvavex.GLOBAL.gUsuario.Iniciales)
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function

    Public Function AddInvoicesProdByClientButtonToIntegrador(ByVal IntegradorId As Integer) As Boolean
        Dim icoFullPath As String = String.Empty
        Dim _BTN_Info As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo
        Dim _BTN_BAL As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
        Dim BTN_Id As Integer = 0
        Dim BTN_All As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo)
        Dim BI_AppExtAssemblyBookConfigBAL As New eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig

        If IntegradorId > 0 Then
            _BTN_BAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            _BTN_Info = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo

            'Busca el boton en el Ctas por cobrar de I Facturas emitidas
            _BTN_Info.IdConfiguracion = IntegradorId
            _BTN_Info.ProgramName = "mnFacturasV33"
            _BTN_Info.ProgramSectionName = "RFC"
            _BTN_Info.Prompt = "Facturas emitidas x Producto"

            BTN_All = _BTN_BAL.FindBy(_BTN_Info)
            If BTN_All Is Nothing OrElse BTN_All.Count <= 0 Then
                _BTN_Info.IdConfiguracion = IntegradorId
                _BTN_Info.ProgramName = "mnFacturasV33"
                _BTN_Info.ProgramSectionName = "RFC"
                _BTN_Info.Prompt = "Facturas emitidas x Producto"
                _BTN_Info.MinetraOptionType = 3 'EBook_Report
                _BTN_Info.Description = "Facturas emitidas x Producto"

                With _BTN_Info
                    Dim _ReportBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim _Report As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                    _Report = _ReportBAL.GetReport("FacturasEmitidasPorProducto")
                    .Order = 2
                    .ProcessType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                    .MinetraParameters = _Report.Name
                    .OptionTypeId = _Report.Id
                    .UpdateAfterExecution = False
                End With

                BTN_Id = _BTN_BAL.Save(_BTN_Info)
                icoFullPath = GenerateIconFromRes("eBook_Finance.jpg")
                If Not String.IsNullOrEmpty(icoFullPath) Then
                    If System.IO.File.Exists(icoFullPath) Then
                        _BTN_BAL.UploadIconImageFile(BTN_Id, icoFullPath, ProcLorvavex.GLOBAL.gUsuario.Iniciales)
                    End If
                End If
            End If
        End If
        Return True
    End Function

    Private Function GenerateIconFromRes(ByVal icoFileName As String) As String
        Try
            Dim iconPath As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "DefaultIcons")
            Dim iconName As String = String.Format("{0}_{1}", icoFileName, Format(Now, "yyyyMMdd.HHmmss"))
            Dim imagenes_ico_fullname As String = System.IO.Path.Combine(iconPath, iconName)
            If Not System.IO.Directory.Exists(iconPath) Then
                System.IO.Directory.CreateDirectory(iconPath)
            End If
            Dim icoBitmap As System.Drawing.Bitmap = Nothing
            Select Case icoFileName
                Case "eBook_Finance.jpg"
                    icoBitmap = My.Resources.eBook_Fincance
                Case Else
                    Return String.Empty
            End Select
            Try
                icoBitmap.Save(imagenes_ico_fullname)
            Finally
                icoBitmap.Dispose()
            End Try
            Return imagenes_ico_fullname
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Date     : 2015/01/21
    ''' Comments : Revisa la cuenta contable de clientes se tenga seleccionado algún grupo qué invalide la clave de contrato para poner en vacio
    '''             ******LO ESTABLECE POR DEFECTO******
    ''' </summary>
    Public Sub VerifyValidaCtaContable()
        Try
            dao = NewDao()
            dao.VerifyValidaCtaContable()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function GetClienteByRfc(ByVal RFC As String, ByVal IDCliente As Integer) As CLS_ClienteInfo
        Try
            dao = NewDao()
            Return dao.GetClienteByRfc(RFC, IDCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetClienteByRfcClave(ByVal RFC As String, ByVal IDCliente As Integer) As CLS_ClienteInfo
        Try
            dao = NewDao()
            Return dao.GetClienteByRfcClave(RFC, IDCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function UpdateClientEmail(ByVal Id As Integer, ByVal Email As String) As Object
        Try
            dao = NewDao()
            Return dao.UpdateClientEmail(Id, Email)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' OBJETIVO: remueve una referencia con acento de la observacion de un cliente default
    '''           y versiones anteriores que ocasiona probleam al re facturar factura globales
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub VerifyDefaultClients()
        CLS_ClienteDAO.VerifyDefaultClients()
    End Sub


End Class
