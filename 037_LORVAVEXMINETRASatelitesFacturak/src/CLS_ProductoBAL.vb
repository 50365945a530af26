' Extends the base product business class with operations that copy operation detail lines into
' the product catalogue and link products to accounting accounts. SaveOrUpdate inserts or updates
' one product per line, while SaveToFillCatalog only inserts missing ones. Both rely on
' ExisteProducto, which looks a product up by its Identificacion and writes the found Id, or 0,
' back onto the line. CuentaContableProdAutomatico resolves the SINF project, sets the global SINF
' connection string, reads the major account from the general configuration and creates an account
' for each stored product that has none. Several other members create a new CLS_ProductoDAO per
' call and delegate to it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Public Class CLS_ProductoBAL
    Inherits CLS_ProductBAL

    ''' <summary>
    ''' Assigned only by SaveOrUpdate. The other methods declare a local of the same name, which
    ''' hides this field inside them.
    ''' </summary>
    Private m_ProductoDAO As CLS_ProductoDAO
    Public ApplicationPath As String = ""

#Region "Metodos Publicos"
    ''' <summary>
    ''' Returns the value from the last Insert or Update, or 0 when Productos is empty. For an
    ''' existing product the stored record is read again so its AccountNumber is kept in the update,
    ''' since all other new values come only from the line.
    ''' </summary>
    Public Function SaveOrUpdate(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        Try
            m_ProductoDAO = New CLS_ProductoDAO
            Dim Result As Integer
            For Each item As CLS_OperacionDetalleInfo In Productos
                If Not ExisteProducto(item) Then
                    Result = m_ProductoDAO.Insert(New CLS_ProductInfo With {.Code = item.Identificacion, .MeasureUnit = item.Unidades, .Name = item.Descripcion, .Price = item.ValorUnitario, .ClaveProdServ = item.ClaveProdServ, .ClaveUnidad = item.ClaveUnidad, .Descuento = item.DescuentoImporte})
                Else
                    Dim ProductoBD As CLS_ProductInfo = m_ProductoDAO.GetProductoByClaveIdentificacion(item.Identificacion)
                    Result = m_ProductoDAO.Update(New CLS_ProductInfo With {.AccountNumber = ProductoBD.AccountNumber, .Code = item.Identificacion, .MeasureUnit = item.Unidades, .Name = item.Descripcion, .Price = item.ValorUnitario, .ClaveProdServ = item.ClaveProdServ, .ClaveUnidad = item.ClaveUnidad, .Descuento = item.DescuentoImporte})
                End If
            Next
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Only inserts and never updates, writing to the Application event log before and after each
    ''' insert. Result is the last insert's return value, or 0 if nothing was inserted. Lines with
    ''' an empty Identificacion are skipped.
    ''' </summary>
    Public Function SaveToFillCatalog(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        Dim Result As Integer
        For Each Prod As CLS_OperacionDetalleInfo In Productos
            If Not String.IsNullOrEmpty(Prod.Identificacion) Then
                ' A line is skipped only when it matches all three literals together. A line
                ' matching just one or two of them is still processed.
                If Prod.ClaveProdServ = "01010101" AndAlso Prod.ClaveUnidad = "ACT" AndAlso Prod.Descripcion = "VENTA" Then
                    Continue For
                End If
                If Not ExisteProducto(Prod) Then
                    CLS_EventLog.WriteToEventLog("No existe: " & Prod.Identificacion, "Interfase", EventLogEntryType.Information, "Application")
                    ' Mutates the caller's line by filling a blank Codigo with Identificacion. The
                    ' inserted product's Code is taken from Identificacion in either case.
                    Prod.Codigo = IIf(Prod.Codigo.Trim = String.Empty, Prod.Identificacion, Prod.Codigo)
                    ' Inserts through m_ProductDAL rather than the CLS_ProductoDAO used by
                    ' SaveOrUpdate.
                    Result = m_ProductDAL.Insert(New CLS_ProductInfo With {.Code = Prod.Identificacion, .MeasureUnit = Prod.Unidades, .Name = Prod.Descripcion, .Price = Prod.ValorUnitario, .ClaveProdServ = Prod.ClaveProdServ, .ClaveUnidad = Prod.ClaveUnidad, .Descuento = Prod.DescuentoImporte})
                    CLS_EventLog.WriteToEventLog("Salgo Insert: " & Prod.Identificacion & " NRES=" & Result, "Interfase", EventLogEntryType.Information, "Application")
                End If
            End If
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Looks the product up by Identificacion. As a side effect it sets the line's Id to the stored
    ''' product's Id, or to 0 when none is found, so callers see the line's Id change.
    ''' </summary>
    Private Function ExisteProducto(ByVal ProductoInfo As CLS_OperacionDetalleInfo) As Boolean
        Dim m_ProductoDAO As New CLS_ProductoDAO
        Dim ProductoBD As CLS_ProductInfo = m_ProductoDAO.GetProductoByClaveIdentificacion(ProductoInfo.Identificacion)
        If Not ProductoBD Is Nothing Then
            ProductoInfo.Id = ProductoBD.Id
            Return True
        Else
            ProductoInfo.Id = 0
            Return False
        End If
    End Function
    Public Shared Sub VerifyDefaultProduct()
        'Para agregar el producto default
        Dim m_ProductoDAO As New CLS_ProductoDAO
        m_ProductoDAO.VerifyDefaultProduct()
    End Sub
    Public Sub DeleteUnnecessaryFieldsFromTable()
        Dim m_ProductoDAO As New CLS_ProductoDAO
        m_ProductoDAO.DeleteUnnecessaryFieldsFromTable()
    End Sub
    Public Sub DeleteUnnecessaryFieldsFromTemplate()
        Dim m_ProductoDAO As New CLS_ProductoDAO
        m_ProductoDAO.DeleteUnnecessaryFieldsFromTemplate()
    End Sub

    Public Function GetProductsBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Return MyBase.GetBookStructure(_AssemblyName)
    End Function

#End Region

    ''' <summary>
    ''' Attaches the help tab described as "AYUDA-eCuentas(Nivel8)" to the CveCtaContable field in
    ''' section "E" of the eProduct book and unhides that field. Only the first matching tab and the
    ''' first matching field are used. If either lookup finds nothing, no field is saved.
    ''' </summary>
    Public Sub cxcCampo_CveCtaContable()
        Dim m_CLS_Book As New CLS_Book
        ' These lookups run before the Try block. The Catch only rethrows, so errors surface the
        ' same way from either place.
        Dim _BookInfo As CLS_BookInfo = m_CLS_Book.GetBook("eProduct")
        Dim m_Template_Fields As New CLS_Template_Fields
        Dim _tab_id As Integer = 0
        Dim HelpBAL As New CLS_HELP
        Dim taber As New CLS_TabEstInfo
        taber.Description = "AYUDA-eCuentas(Nivel8)"
        Dim _TabsEstCollection As List(Of CLS_TabEstInfo) = HelpBAL.FindBy(taber)
        If Not _TabsEstCollection Is Nothing AndAlso _TabsEstCollection.Count > 0 Then
            _tab_id = _TabsEstCollection(0).Id
        End If

        Try
            If _tab_id > 0 Then
                With m_Template_Fields
                    .FieldName = "CveCtaContable"
                    .SectionType = "E"
                    .TemplateId = _BookInfo.TemplateId
                End With

                ' The search criteria combine field name, section and the book's TemplateId, so
                ' only that book's template is touched.
                Dim _TemplateFieldScollection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(m_Template_Fields)
                If Not _TemplateFieldScollection Is Nothing AndAlso _TemplateFieldScollection.Count > 0 Then
                    m_Template_Fields = _TemplateFieldScollection(0)
                    m_Template_Fields.HelpId = _tab_id
                    m_Template_Fields.Hide = False
                    m_Template_Fields.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Function cxc_ObtenProductosSinCuenta() As DataTable
        Dim m_ProductoDAO As New CLS_ProductoDAO
        Return m_ProductoDAO.cxc_ObtenProductosSinCuenta()
    End Function
    ''' <summary>
    ''' The key passed in is forwarded to the DAO's num_doc lookup.
    ''' </summary>
    Public Function cxc_ObtenProductosByClave(Clave As String) As DataTable
        Dim m_ProductoDAO As New CLS_ProductoDAO
        Return m_ProductoDAO.cxc_ObtenProductosByNum_Doc(Clave)
    End Function

    'Solo se va a acceder a esta función si hay configuración de cuenta mayor de clientes
    Public Function CuentaContableProdAutomatico(ByVal Productos As List(Of CLS_OperacionDetalleInfo)) As Integer
        ' On success the function yields 0, because no Return statement is reached. Every failure
        ' is rethrown as an Exception prefixed with "CuentaContableProdAutomatico: ".
        Try
            Dim Result As Integer
            Dim CveCtaMayorConfig As String = ""
            Dim IdSinfProject As Integer = 0
            Dim m_ProductoDAO As New CLS_ProductoDAO
            'La cuenta mayor siempre se encuentra configurada
            If gGeneralConfig.IdSINFProject = 0 Then
                ' Falls back to CONFIG.ProjectCode and stores it in the global configuration, so
                ' later calls skip this fallback.
                gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
            End If
            If gGeneralConfig.IdSINFProject > 0 Then
                IdSinfProject = gGeneralConfig.IdSINFProject
                Dim m_Project_BAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                ' The project is read locally first. Only when that returns Nothing is the license
                ' service activated and asked for it, and a project that is still missing stops
                ' the whole run.
                Dim ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = m_Project_BAL.GetProjectFromSys(IdSinfProject)
                If ProjectInfo Is Nothing Then
                    Dim ChkServiceProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                    ChkServiceProxy.LicenseServiceActive()
                    ProjectInfo = ChkServiceProxy.GetProject(IdSinfProject)
                    If ProjectInfo Is Nothing Then
                        Throw New Exception(String.Format("No se encontró el proyecto {0}.", IdSinfProject))
                    End If
                End If
                ' Overwrites the global SINF connection string from the project's eBook server,
                ' user, password and database. It is set before the SINF configuration and account
                ' objects below are created.
                gSinfConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)

                Dim SinfGeneralConfig As New CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo
                Dim generalConfigBALSinf As New SinfCore.BusinessLayer.CLS_ConfigGralBAL
                SinfGeneralConfig = generalConfigBALSinf.GetEntityObject
                If SinfGeneralConfig Is Nothing Then
                    Throw New Exception("Configuracion General vacía.")
                Else
                    Dim nombreTablaLibro As String = ""
                    Dim nombreColumna As String = ""
                    Dim DescripcionLarga As String = ""
                    Dim CuentaMultiple As String = "N"
                    Dim CancelacionCuentaConfigurada As String = "401.01"

                    ' An empty major-account key stops the run. Otherwise the product book, the
                    ' description columns and single-account mode are fixed for the automatic
                    ' creation below.
                    If String.IsNullOrEmpty(SinfGeneralConfig.CveCtaMayorProdcts) Then
                        Throw New Exception("CveCtaMayorProdcts, vacía en Configuracion General CxC.")
                    Else
                        CveCtaMayorConfig = SinfGeneralConfig.CveCtaMayorProdcts
                        'Si tiene cuenta mayor configurada, entonces se brinca la asignación de eCuentas y se va directo a la generación automatica.
                        nombreTablaLibro = "eProduct"
                        nombreColumna = "Descripcion"
                        DescripcionLarga = "DescripcionLarga"
                        CuentaMultiple = "N"
                    End If
                    Dim catalogoCuentas As New DefaultBooks.CLS_CuentaContableBAL
                    Dim cuentaSINFExiste As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo = catalogoCuentas.GetCuentaInfo(CveCtaMayorConfig)
                    ' The configured major account must already exist in the account catalogue
                    ' before any product account is created under it.
                    If cuentaSINFExiste Is Nothing Then
                        Throw New Exception(String.Format("Clave de cuenta mayor {0} configurada no existe en catálogo de cuentas", CveCtaMayorConfig.Trim))
                    Else
                        For Each item As CLS_OperacionDetalleInfo In Productos
                            If Not String.IsNullOrEmpty(item.Identificacion) Then
                                ' Applies the same skip rules as SaveToFillCatalog: lines with an
                                ' empty Identificacion, and lines matching all three literals.
                                If item.ClaveProdServ = "01010101" AndAlso item.ClaveUnidad = "ACT" AndAlso item.Descripcion = "VENTA" Then
                                    Continue For
                                End If
                                Dim ProductoBD As CLS_ProductInfo = m_ProductoDAO.GetProductoByClaveIdentificacion(item.Identificacion)
                                ' Only products that are already stored and still have no
                                ' AccountNumber get an account. Products not found and products
                                ' already linked are left alone.
                                If Not ProductoBD Is Nothing AndAlso String.IsNullOrEmpty(ProductoBD.AccountNumber) Then
                                    catalogoCuentas.HelperDataTable = catalogoCuentas.GetCuentasContablesExt("CveCtaContable", "")
                                    ' The filter selects the product's own row. For example, Id 42
                                    ' gives "num_doc>0 and num_doc = 42".
                                    Dim bkDataSet As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(nombreTablaLibro, String.Format("num_doc>0 and num_doc = {0}", ProductoBD.Id))
                                    ' Passes through the major account, the column names, the
                                    ' single-account flag and the fixed cancellation key. A
                                    ' Nothing result aborts the run at this product, so later
                                    ' lines are not processed.
                                    Dim CuentaContableEntity As String = catalogoCuentas.AltaCuenta_Automatica(bkDataSet, cuentaSINFExiste, ProductoBD.Id, nombreColumna, DescripcionLarga, CuentaMultiple, CancelacionCuentaConfigurada)
                                    If CuentaContableEntity Is Nothing Then
                                        Throw New Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                ' If there is still no project id after the fallback, a non-empty alert from
                ' GetSatelliteAlert stops the run. An empty alert lets the function return without
                ' creating any accounts.
                Dim PuedoSeguir As String = GetSatelliteAlert(1, "CxC")
                If Not String.IsNullOrEmpty(PuedoSeguir) Then
                    Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar.")
                End If
            End If
        Catch ex As Exception
            Throw New Exception("CuentaContableProdAutomatico: " & ex.Message)
        End Try
    End Function

End Class
