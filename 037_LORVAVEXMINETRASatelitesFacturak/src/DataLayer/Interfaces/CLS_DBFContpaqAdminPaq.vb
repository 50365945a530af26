' Copies a fixed set of AdminPaq DBF tables into the interface input directory, then reads those
' copies and turns each header row of document type 4 into a generic operation object with
' customer, address, tax and detail lines. The source directory, payment terms and branch come
' from one configuration row in a SQL table whose name is found through the book named by
' BookName. Three connection strings are in play: the inherited ConnectionString for the book
' lookup, the global system connection string for the configuration table, and SQLConnectionString
' for the operation DAO. GetDocumentId reads the num_doc value from that same configuration table.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess

Namespace DataLayer.Interfaces

    Public Class CLS_DBFContpaqAdminPaq
        Inherits CLS_BaseDataObject

#Region "CONSTANTES"

        ''' <summary>
        ''' Key passed to GetHeaderTableName to find the SQL table that holds the AdminPaq
        ''' configuration row; both methods depend on it.
        ''' </summary>
        Public Const BookName As String = "AdminPaqDBFCfg"

#End Region

#Region "PROPIEDADES "

        ''' <summary>
        ''' Used only to build the generic operation DAO inside ImportDocuments, so it must be set
        ''' before that method runs.
        ''' </summary>
        Private m_SQLConnectionString As String

        Public Property SQLConnectionString() As String
            Get
                Return m_SQLConnectionString
            End Get
            Set(ByVal value As String)
                m_SQLConnectionString = value
            End Set
        End Property

#End Region

#Region "CONSTRUCTORES"

        ''' <summary>
        ''' Leaves SQLConnectionString as Nothing; set the property before calling ImportDocuments.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            MyBase.New()
            m_SQLConnectionString = SQLConnString
        End Sub

#End Region

#Region "METODOS"

        ''' <summary>
        ''' Each step depends on the one before: validate the global config, find the config table,
        ''' read one config row, copy the DBF files, load them, then build operations. Any failure
        ''' is rethrown by the Catch below with the method name added.
        ''' </summary>
        Public Sub ImportDocuments()

            Try

                'HACIENDO LA COPIA DE LOS ARCHIVOS AL DIRECTORIO DE ENTRADA INDICADO EN LA INTERFACE

                If gSystemConfig Is Nothing Then
                    ' A missing global config or an empty input directory stops the import before
                    ' any file is touched.
                    Throw New Exception("Debe completar la configuración de la interface.")
                Else
                    If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Throw New Exception("Falta configurar directorio de entrada.")
                    Else

                        'RECUPERANDO CONFIGURACION DE TABLAS DEL BOOK
                        Dim _books As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                        ' An empty name here is rejected by the Else branch at the end of this
                        ' block.
                        Dim HeaderTable As String = _books.GetHeaderTableName(BookName)

                        If Not String.IsNullOrEmpty(HeaderTable) Then

                            ' Only the first row with num_doc greater than zero is used; its
                            ' dirAdminPaq, CondicPago, FormaPago, MetodoPago and idSucursal
                            ' columns feed every document in this run.
                            Dim sql As String = String.Format("select top 1 * from {0} where num_doc > 0;", HeaderTable)

                            ' Runs against the global system connection string, not this object's
                            ' ConnectionString.
                            Dim dtConfig As DataTable = DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                            ' When no config row matches, the method ends without copying files or
                            ' raising an error.
                            If Not dtConfig Is Nothing AndAlso dtConfig.Rows.Count > 0 Then
                                'RECUPERANDO DIRECTORIO DE ADMIN PAQ
                                Dim DirectorioAdministrador As String = dtConfig.Rows(0).Item("dirAdminPaq").ToString.Trim

                                'Nombre de los Archivos DBF
                                Dim NombreArchivoTr01 As String = "mgw10008.DBF"
                                ' The Tr number in each variable name matches the DBF table read
                                ' from that file further down.
                                Dim NombreArchivoTr02 As String = "mgw10010.DBF"
                                Dim NombreArchivoTr03 As String = "mgw10002.DBF"
                                Dim NombreArchivoTr05 As String = "mgw10011.DBF"
                                Dim NombreArchivoTr06 As String = "mgw10005.DBF"
                                Dim NombreArchivoTr08 As String = "mgw10026.DBF"

                                ' Paths are built by plain concatenation, so dirAdminPaq and
                                ' InputDirectory must each end with a path separator. For example,
                                ' "C:\Adm" + "mgw10008.DBF" becomes "C:\Admmgw10008.DBF".
                                If (Not System.IO.Directory.Exists(DirectorioAdministrador)) Then
                                    Throw New Exception("Directorio de Admin Paq no existe.: " + DirectorioAdministrador)
                                End If
                                ' A missing input directory is created so the copies below have
                                ' somewhere to go, while a missing source directory is an error.
                                If (Not System.IO.Directory.Exists(gSystemConfig.InputDirectory)) Then
                                    System.IO.Directory.CreateDirectory(gSystemConfig.InputDirectory)
                                End If

                                ' All later reads use these copies in the input directory, never
                                ' the files in the AdminPaq directory.
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + NombreArchivoTr01, gSystemConfig.InputDirectory + NombreArchivoTr01)
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + NombreArchivoTr02, gSystemConfig.InputDirectory + NombreArchivoTr02)
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + NombreArchivoTr03, gSystemConfig.InputDirectory + NombreArchivoTr03)
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + NombreArchivoTr05, gSystemConfig.InputDirectory + NombreArchivoTr05)
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + NombreArchivoTr06, gSystemConfig.InputDirectory + NombreArchivoTr06)
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + NombreArchivoTr08, gSystemConfig.InputDirectory + NombreArchivoTr08)

                                ' FoxPro memo companions are copied for only three of the tables,
                                ' so their memo fields can be read from the copies.
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + "mgw10008.fpt", gSystemConfig.InputDirectory + "mgw10008.fpt")
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + "mgw10010.fpt", gSystemConfig.InputDirectory + "mgw10010.fpt")
                                Microsoft.VisualBasic.FileCopy(DirectorioAdministrador + "mgw10005.fpt", gSystemConfig.InputDirectory + "mgw10005.fpt")

                                '-------------------------------------------------
                                'RECUPERANDO DOCUMENTOS A IMPORTAR
                                '-------------------------------------------------

                                'RECUPERANDO ENCABEZADOS
                                Dim ConexionDBFCabIngresos As String = DBF.DBFConnectionString(gSystemConfig.InputDirectory + NombreArchivoTr01)
                                ' Each table is loaded whole into memory; every later customer,
                                ' address, product and unit lookup is done against these
                                ' DataTables.
                                Dim dtCabIngresos As DataTable = DBF.ExecuteDataTable(ConexionDBFCabIngresos, "select * from " + NombreArchivoTr01)
                                'RECUPERANDO DETALLE
                                Dim ConexionDBFMovs As String = DBF.DBFConnectionString(gSystemConfig.InputDirectory + NombreArchivoTr02)
                                Dim dtMovs As DataTable = DBF.ExecuteDataTable(ConexionDBFMovs, "select * from " + NombreArchivoTr02)
                                'RECUPERANDO CATALAGO DE CLIENTES
                                Dim ConexionDBFCatCtes As String = DBF.DBFConnectionString(gSystemConfig.InputDirectory + NombreArchivoTr03)
                                Dim dtCatCtes As DataTable = DBF.ExecuteDataTable(ConexionDBFCatCtes, "select * from " + NombreArchivoTr03)
                                'RECUPERANDO DOMICILIO DE CLIENTES
                                Dim ConexionDBFDomiClientes As String = DBF.DBFConnectionString(gSystemConfig.InputDirectory + NombreArchivoTr05)
                                Dim dtCatDomiCientes As DataTable = DBF.ExecuteDataTable(ConexionDBFDomiClientes, "select * from " + NombreArchivoTr05)
                                'RECUPERANDO CATALAGO DE PRODUCTOS
                                Dim ConexionDBFCatProductos As String = DBF.DBFConnectionString(gSystemConfig.InputDirectory + NombreArchivoTr06)
                                Dim dtCatProductos As DataTable = DBF.ExecuteDataTable(ConexionDBFCatProductos, "select * from " + NombreArchivoTr06)
                                'RECUPERANDO UNIDAD
                                Dim ConexionDBFCatUnidades As String = DBF.DBFConnectionString(gSystemConfig.InputDirectory + NombreArchivoTr08)
                                Dim dtCatUnidades As DataTable = DBF.ExecuteDataTable(ConexionDBFCatUnidades, "select * from " + NombreArchivoTr08)
                                '-------------------------------------------------
                                ''PROCESANDO ENCABEZADOS

                                For Each rowCabIngresos As DataRow In dtCabIngresos.Rows

                                    ' Rows with any other document type are skipped and produce no
                                    ' operation.
                                    If rowCabIngresos.Item("ciddocum02").ToString().Trim() = "4" Then 'Son remisiones

                                        'UNA VEZ DEFINIDOS EL NUMERO DE CONTROL Y LA SERIE PRECEDEMOS A RECUPERAR EL GENERICO SI EXISTE
                                        Dim generiminetraDao As New CLS_GenericSQLInterfaseDAO(Me.m_SQLConnectionString)
                                        ' Document id and series together are the key used to find
                                        ' an operation that was already stored.
                                        Dim NumeroControl As String = rowCabIngresos.Item("cIdDocum01").ToString.Trim
                                        Dim SerieFolio As String = rowCabIngresos.Item("cSerieDo01").ToString.Trim

                                        ' When a stored operation is returned, the fields below
                                        ' overwrite its values in memory.
                                        Dim genericoNueva As CLS_InterfaseGenericOperationInfo = generiminetraDao.GetGenericSQLOperation(NumeroControl, SerieFolio)

                                        If genericoNueva Is Nothing Then 'NO EXISTIA LO SOMETEMOS A INSERCIÓN
                                            genericoNueva = New CLS_InterfaseGenericOperationInfo
                                        End If

                                        'RECUPERANDO DATOS DEL GENERICO NUEVO...

                                        With genericoNueva
                                            ' Both dates are the time of the import, not a date
                                            ' read from the DBF header.
                                            .FechaFactura = Now
                                            .InvoiceDate = Now
                                            .FolioSerie = SerieFolio
                                            .NumeroControl = NumeroControl
                                            ' Payment terms, form and method come from the shared
                                            ' config row, so all imported documents get the same
                                            ' values.
                                            .CondicionesPago = dtConfig.Rows(0).Item("CondicPago").ToString.Trim

                                            .FormaPago = dtConfig.Rows(0).Item("FormaPago").ToString.Trim
                                            .MetodoPago = dtConfig.Rows(0).Item("MetodoPago").ToString.Trim

                                            ' Exchange rate defaults to 1 and is replaced only
                                            ' when cTipoCam01 holds a value; a DBNull keeps the 1.
                                            .Paridad = 1
                                            ' Only a currency id of "1" maps to MXN; any other
                                            ' value, including "2" or an empty string, gives USD.
                                            .Moneda = IIf(rowCabIngresos.Item("cIdMoneda").ToString().Trim().ToUpper() = "1", "MXN", "USD")
                                            If Not IsDBNull(rowCabIngresos.Item("cTipoCam01")) Then
                                                .Paridad = rowCabIngresos.Item("cTipoCam01")
                                            End If

                                            .Observaciones1 = rowCabIngresos.Item("cTextoEx01").ToString.Trim
                                            .Observaciones2 = rowCabIngresos.Item("cTextoEx02").ToString.Trim
                                            .Observaciones3 = rowCabIngresos.Item("cTextoEx03").ToString.Trim

                                            ' Header amounts are assigned straight from the row
                                            ' objects with no DBNull check, unlike cTipoCam01.
                                            .Subtotal = rowCabIngresos.Item("cNeto")
                                            .TasaIva = rowCabIngresos.Item("cPorcent01")
                                            .TotalIva = rowCabIngresos.Item("cImpuesto1")
                                            .TotalImporte = rowCabIngresos.Item("cTotal")

                                            .ExtraNumerico1 = rowCabIngresos.Item("Cimporte01")
                                            ' DataTable column lookup ignores case when there is
                                            ' no exact match, so these read the same cTextoEx02
                                            ' and cTextoEx03 columns as Observaciones2 and
                                            ' Observaciones3.
                                            .Observaciones4 = rowCabIngresos.Item("Ctextoex02")
                                            .Observaciones5 = rowCabIngresos.Item("Ctextoex03")
                                            .ExtraNumerico2 = rowCabIngresos.Item("Cimporte02")
                                            .ExtraNumerico3 = rowCabIngresos.Item("Cimporte03")
                                            .ExtraNumerico4 = rowCabIngresos.Item("Cimporte04")
                                            .MotivoDescuento = rowCabIngresos.Item("Cfechaex01")
                                            .NumeroRemision = rowCabIngresos.Item("Ctextoex01")

                                            Dim tcc As New CLS_TipoComprobanteBAL
                                            ' The voucher type is always looked up by key "F", and
                                            ' its description is then set to "F" as well.
                                            .TipoComprobante = tcc.GetTipoComprobanteByClave("F")
                                            .TipoComprobante.Descripcion = "F"

                                            Dim expedidoen As New CLS_SucursalBAL
                                            ' The branch comes from the config row and is reused
                                            ' below as ExpedidoEn.
                                            .Sucursal = expedidoen.GetSucursal(dtConfig.Rows(0).Item("idSucursal").ToString.Trim)

                                            Dim sb As New CLS_SerieBAL
                                            ' The series object is resolved from the folio series
                                            ' text of the header.
                                            .Serie = sb.GetSeriesBySerie(.FolioSerie)

                                            'RECUPERANDO DATOS DEL CATALOGO DE CLIENTE
                                            Dim _idClie As String = rowCabIngresos.Item("cIdClien01")
                                            ' The comparison with 0 converts the id text to a
                                            ' number, so an id of "0" leaves both the customer
                                            ' fields and the address fields unset.
                                            If (Not _idClie Is Nothing) AndAlso _idClie > 0 Then
                                                For Each rowCliente As DataRow In dtCatCtes.Rows
                                                    ' The first customer whose catalog id equals the id
                                                    ' is used, and the search stops there.
                                                    If rowCliente.Item("cIdClien01").ToString().Trim() = _idClie.ToString.Trim Then
                                                        .Receptor.Rfc = rowCliente.Item("cRFC").ToString.Trim
                                                        .Receptor.RazonSocial = rowCliente.Item("cRazonSo01").ToString.Trim
                                                        Exit For
                                                    End If
                                                Next

                                                ' The filter has no quotes, so it matches cIdCatal01
                                                ' as a number; only the first matching address row
                                                ' is used, and when none match the address fields
                                                ' keep their current values.
                                                Dim renglonesDomicilio() As DataRow = dtCatDomiCientes.Select("cIdCatal01=" + _idClie)
                                                If Not renglonesDomicilio Is Nothing AndAlso renglonesDomicilio.Length > 0 Then
                                                    .Receptor.DomicilioFical.Calle = renglonesDomicilio(0).Item("cNombrec01").ToString.Trim
                                                    .Receptor.DomicilioFical.noExterior = renglonesDomicilio(0).Item("cNumeroE01").ToString.Trim
                                                    .Receptor.DomicilioFical.noInterior = renglonesDomicilio(0).Item("cNumeroI01").ToString.Trim
                                                    .Receptor.DomicilioFical.Colonia = renglonesDomicilio(0).Item("cColonia").ToString.Trim
                                                    .Receptor.DomicilioFical.CodigoPostal = renglonesDomicilio(0).Item("cCodigoP01").ToString.Trim
                                                    .Receptor.DomicilioFical.Municipio = renglonesDomicilio(0).Item("cMunicipio").ToString.Trim
                                                    .Receptor.DomicilioFical.Estado = renglonesDomicilio(0).Item("cEstado").ToString.Trim
                                                    .Receptor.DomicilioFical.Pais = renglonesDomicilio(0).Item("cPais").ToString.Trim
                                                    .Receptor.DomicilioFical.Localidad = renglonesDomicilio(0).Item("cCiudad").ToString.Trim
                                                End If

                                            End If

                                            ' One tax entry is built from the header totals, for
                                            ' example TotalIva 160 at TasaIva 16 gives Importe 160
                                            ' and Tasa 16.
                                            Dim imp As New CLS_ImpuestoInfo
                                            imp.Importe = .TotalIva
                                            imp.Tasa = .TasaIva
                                            .Impuestos.Add(imp)
                                            .ExpedidoEn = .Sucursal

                                            ' Detail lines are cleared so that a stored operation
                                            ' gets its lines rebuilt from the DBF rather than
                                            ' appended to.
                                            .Detalle.Clear()

                                            ' Movements belong to a header when their cIdDocum01
                                            ' equals the header's document id.
                                            Dim renglones() As DataRow = dtMovs.Select("cIdDocum01=" + rowCabIngresos.Item("cIdDocum01").ToString.Trim)

                                            For Each rowMovs As DataRow In renglones

                                                Dim _UnidadProducto As String = ""
                                                ' A unit that is not found leaves the unit text
                                                ' empty rather than failing the line.
                                                Dim renglonesUnidad() As DataRow = dtCatUnidades.Select("cIdUnidad=" & rowMovs.Item("cIdUnidad"))

                                                If Not renglonesUnidad Is Nothing AndAlso renglonesUnidad.Length > 0 Then
                                                    _UnidadProducto = renglonesUnidad(0).Item("cAbrevia01").ToString.Trim
                                                End If

                                                Dim _DescProducto As String = ""
                                                ' Likewise a product that is not found leaves the
                                                ' description empty.
                                                Dim renglonesCatProductos() As DataRow = dtCatProductos.Select("cIdProdu01=" & rowMovs.Item("cIdProdu01"))

                                                If Not renglonesCatProductos Is Nothing AndAlso renglonesCatProductos.Length > 0 Then
                                                    _DescProducto = renglonesCatProductos(0).Item("cNombrep01").ToString.Trim
                                                End If

                                                Dim detalle As New CLS_OperacionDetalleInfo

                                                detalle.Cantidad = rowMovs.Item("cUnidades")
                                                detalle.Unidades = _UnidadProducto
                                                ' Identificacion takes the numeric product id, while
                                                ' the readable name goes into Descripcion.
                                                detalle.Identificacion = rowMovs.Item("cIdProdu01")
                                                detalle.Descripcion = _DescProducto
                                                detalle.ValorUnitario = rowMovs.Item("cPrecio")
                                                detalle.Importe = rowMovs.Item("cTotal")
                                                ' The line's observations field receives the
                                                ' movement's cimporte01 amount.
                                                detalle.Observaciones = rowMovs.Item("cimporte01")
                                                .Detalle.Add(detalle)

                                            Next

                                            ' Insert is called only for an operation with Id 0; no
                                            ' other save call appears in this method.
                                            If .Id = 0 Then
                                                generiminetraDao.Insert(genericoNueva)
                                            End If

                                        End With

                                    End If

                                Next
                            End If

                        Else
                            Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                        End If

                    End If
                End If

            Catch ex As Exception
                ' Callers get a new exception holding only the prefixed message text, which is
                ' also written to the console.
                Dim messages As String = String.Format("CLS_DBFContpaqAdminPaq.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(messages)
                Throw New Exception(messages)
            End Try

        End Sub

        ''' <summary>
        ''' Returns the num_doc of a config row with num_doc greater than zero, or 0 when there is
        ''' none; it uses the same table and filter as ImportDocuments.
        ''' </summary>
        Public Function GetDocumentId() As Integer

            Try
                Dim _books As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTable As String = _books.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(HeaderTable) Then

                    Dim sb As New Text.StringBuilder
                    ' The batch returns a single value either way: the num_doc when such a row
                    ' exists, otherwise the literal 0 from the else branch.
                    sb.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", HeaderTable))
                    sb.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", HeaderTable))
                    sb.AppendLine("else")
                    sb.AppendLine("select 0;")

                    ' The scalar result is converted implicitly to the Integer return type.
                    Return DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(sb.ToString(), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Else
                    ' As in ImportDocuments, a missing header table name is reported as an error
                    ' rather than returning 0.
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If

            Catch ex As Exception
                ' The error is logged and rethrown with the method name as a prefix, the same
                ' pattern ImportDocuments uses.
                Dim messages As String = String.Format("CLS_DBFContpaqAdminPaq.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(messages)
                Throw New Exception(messages)
            End Try

        End Function

#End Region

    End Class

End Namespace
