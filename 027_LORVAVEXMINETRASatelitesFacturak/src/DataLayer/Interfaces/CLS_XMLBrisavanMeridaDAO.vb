' Imports invoice XML files from the configured input directory and turns each one into a generic
' interface operation. For each .xml file it loads a DataSet and reads the first row of a settings
' table, whose name is looked up from BookName. It then fills a CLS_InterfaseGenericOperationInfo
' with header, receptor, tax and detail data, moves the file into a dated folder and calls the
' inherited Insert. ImportDocumentsEx follows the same path, but it classifies each detail line
' through SetFormaPagoSCTV31, picks the payment method through SetFormaPago and rebuilds the
' totals from the kept lines. A failure in one file is reported and the loop goes on. A missing
' configuration or input directory ends the whole run with an exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.IO

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Builds on CLS_GenericSQLInterfaseDAO, which supplies the ConnectionString,
    ''' GetGenericSQLOperation, Insert and SetNewMensaje members used below.
    ''' </summary>
    Public Class CLS_XMLBrisavanMeridaDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region " Constants "

        ''' <summary>
        ''' Key passed to CLS_MAESTRA.GetHeaderTableName to find the settings table; GetDocumentId
        ''' uses the same key, so both read one table.
        ''' </summary>
        Public Const BookName As String = "BrisavanMeridaCfg"

#End Region

#Region " Methods "

        ''' <summary>
        ''' Processes every file in gSystemConfig.InputDirectory, taking header amounts from the
        ''' BasicoSecundario table and line amounts straight from the Detalle rows, with no tax
        ''' splitting.
        ''' </summary>
        Public Sub ImportDocuments()
            Dim mDtSource As DataTable = Nothing
            Dim mDs As DataSet = Nothing
            Dim mDtDireccionClientes As DataTable = Nothing
            Dim mFileNameCSV As System.IO.FileInfo
            Dim mFilePath As String = Nothing
            Dim mFileList() As String
            Dim mFileSel As String
            Dim mDtDeFactura As DataTable = Nothing
            Dim mInterfaseInfo As CLS_InterfaseGenericOperationInfo
            Dim mDtDetalle As DataTable
            Dim mOperacionDetalleInfo As CLS_OperacionDetalleInfo
            Dim mDtImpuestos As DataTable

            Try
                ' Both configuration checks throw inside the outer Try, so the caller receives
                ' them wrapped with the generic error prefix.
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' Holds the dated destination folder; the per-file Catch passes it to the
                        ' error mover, so it keeps the value set by the last file that got that
                        ' far.
                        Dim sCarpetaMensaje As String = String.Empty
                        'Recuperamos los archivos del directorio de entrada
                        mFileList = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)

                        If mFileList IsNot Nothing Then
                            If mFileList.Length > 0 Then
                                For Each mFileSel In mFileList
                                    mFilePath = mFileSel
                                    mFileNameCSV = New System.IO.FileInfo(mFilePath)
                                    ' The Try around each file keeps one bad file from stopping
                                    ' the loop; any exception from ReadXml through Insert lands in
                                    ' the Catch below.
                                    Try
                                        ' The comparison ignores case, so ".XML" files are
                                        ' processed too; any other extension is skipped silently
                                        ' and left in place.
                                        If String.Compare(mFileNameCSV.Extension, ".xml", True) = 0 Then
                                            mDs = New DataSet
                                            ' ReadXml infers one DataTable per repeating element,
                                            ' so the named tables below exist only when the file
                                            ' contains those elements.
                                            mDs.ReadXml(mFilePath)

                                            If mDs IsNot Nothing Then
                                                If mDs.Tables.Count > 0 Then
                                                    mDtDeFactura = mDs.Tables("")
                                                    ' Looking up a table name that is not present yields
                                                    ' Nothing, and the first use of its Rows then
                                                    ' throws, which sends the file to the per-file
                                                    ' Catch.
                                                    mDtDireccionClientes = mDs.Tables("ImpDireccionCliente")
                                                    mDtSource = mDs.Tables("BasicoSecundario")
                                                    mDtDetalle = mDs.Tables("Detalle")
                                                    ' This table may be absent; the ISH amount and
                                                    ' percentage below check for that and fall back to
                                                    ' other sources.
                                                    mDtImpuestos = mDs.Tables("DetalleImpuestos")

                                                    Dim mObjeto As New CLS_MAESTRA
                                                    mObjeto.ConnectionString = ConnectionString

                                                    ' Resolves the physical settings table for BookName;
                                                    ' an empty result throws and the file is treated as
                                                    ' failed.
                                                    Dim mTableName As String = mObjeto.GetHeaderTableName(BookName)

                                                    If String.IsNullOrEmpty(mTableName) Then
                                                        Throw New Exception(String.Format("No se encontró el nombre de la tabla del CDM [{0}].", BookName))
                                                    End If

                                                    Dim mDtMaestra As DataTable
                                                    ' Only the first row of this table is used as the
                                                    ' settings record; it is read with the system
                                                    ' connection string, not the inherited
                                                    ' ConnectionString.
                                                    mDtMaestra = SqlHelper.ExecuteDatatable(String.Format("select * from {0}", mTableName), CONFIG.SystemConnectionString)

                                                    If mDtMaestra IsNot Nothing Then
                                                        ' An empty settings table skips the file without
                                                        ' error: it is neither moved nor inserted, so it
                                                        ' stays in the input folder for the next run.
                                                        If mDtMaestra.Rows.Count > 0 Then

                                                            Dim mOperationNumber As String
                                                            Dim mSerie As String

                                                            ' The invoice number and the series from
                                                            ' PrefijoFacDef together identify the operation;
                                                            ' each later assignment uses the first row of each
                                                            ' table only.
                                                            mOperationNumber = mDtSource.Rows(0)("numero_factura").ToString.Trim
                                                            mSerie = mDtMaestra.Rows(0)("PrefijoFacDef").ToString.Trim
                                                            ' Reuses an existing operation for the same number
                                                            ' and series when GetGenericSQLOperation finds one,
                                                            ' so importing the same file again updates it
                                                            ' instead of creating a second record.
                                                            mInterfaseInfo = GetGenericSQLOperation(mOperationNumber, mSerie)
                                                            If mInterfaseInfo Is Nothing Then mInterfaseInfo = New CLS_InterfaseGenericOperationInfo
                                                            With mInterfaseInfo
                                                                ' Both dates are set to the time of import, not to
                                                                ' any date inside the file.
                                                                .FechaFactura = Now
                                                                .InvoiceDate = Now

                                                                .CondicionesPago = mDtMaestra.Rows(0)("Condiciones").ToString.Trim
                                                                .FolioSerie = mSerie
                                                                .FormaPago = mDtMaestra.Rows(0)("FormaPago").ToString.Trim

                                                                ' When a DetalleImpuestos table exists, its first
                                                                ' row gives the ISH amount; otherwise
                                                                ' otros_impuestos from the header row is used.
                                                                If mDtImpuestos IsNot Nothing Then
                                                                    .ISHImporte = CDec(mDtImpuestos.Rows(0)("total_monto_line_item"))
                                                                Else : .ISHImporte = CDec(mDtSource.Rows(0)("otros_impuestos"))
                                                                End If

                                                                ' Same choice for the ISH percentage:
                                                                ' tasa_hospedaje_13 from the tax table, or the isp
                                                                ' setting from the configuration row.
                                                                If mDtImpuestos IsNot Nothing Then
                                                                    .ISHPorciento = CDec(mDtImpuestos.Rows(0)("tasa_hospedaje_13"))
                                                                Else : .ISHPorciento = CDec(mDtMaestra.Rows(0)("isp"))
                                                                End If

                                                                .MetodoPago = CStr(mDtMaestra.Rows(0)("MetodoPago"))
                                                                .Moneda = CStr(IIf(mDtSource.Rows(0)("moneda").ToString.Trim.ToUpper = "", "", ""))
                                                                .NumeroControl = mOperationNumber
                                                                .Observaciones1 = mDtSource.Rows(0)("observaciones_1").ToString.Trim
                                                                .Observaciones2 = mDtSource.Rows(0)("observaciones_2").ToString.Trim
                                                                .Observaciones3 = mDtSource.Rows(0)("observaciones_3").ToString.Trim
                                                                .Observaciones4 = mDtSource.Rows(0)("observaciones_4").ToString.Trim
                                                                ' Val reads the leading number and ignores the rest,
                                                                ' so "12.5abc" gives 12.5 and non-numeric text gives
                                                                ' 0 instead of throwing.
                                                                .ExtraNumerico1 = CDec(Val(mDtSource.Rows(0)("spm_retained")))

                                                                ' Paridad is assigned only when the setting is not
                                                                ' DBNull, so a null keeps whatever value the object
                                                                ' already had.
                                                                If Not IsDBNull(mDtMaestra.Rows(0)("Paridad")) Then .Paridad = CDec(mDtMaestra.Rows(0)("Paridad"))
                                                                ' The subtotal also goes through Val, while the
                                                                ' amounts below use CDec, which throws on DBNull or
                                                                ' non-numeric text.
                                                                .Subtotal = CDec(Val(mDtSource.Rows(0)("total_tasable")))

                                                                .TasaIva = CDec(mDtSource.Rows(0)("tasa_impuesto"))
                                                                .TotalImporte = CDec(mDtSource.Rows(0)("total_factura"))
                                                                .TotalIva = CDec(mDtSource.Rows(0)("monto_impuesto"))
                                                                ' The SPM retention is taken off the invoice total;
                                                                ' for example, a total_factura of 1160 and an
                                                                ' spm_retained of 50 leave TotalImporte at 1110.
                                                                .TotalImporte = .TotalImporte - .ExtraNumerico1
                                                                .esEditable = CBool(mDtMaestra.Rows(0)("esEditable"))
                                                                'Asignamos el tipo de comprobante
                                                                Dim mTCBAL As New CLS_TipoComprobanteBAL
                                                                .TipoComprobante = mTCBAL.GetTipoComprobanteByClave("")
                                                                .TipoComprobante.Descripcion = ""

                                                                Dim mSucBAL = New CLS_SucursalBAL
                                                                ' The Sucursal setting must convert to an integer,
                                                                ' or CInt throws and the file fails.
                                                                .Sucursal = mSucBAL.GetSucursal(CInt(mDtMaestra.Rows(0)("Sucursal")))
                                                                Dim mSerieBAL = New CLS_SerieBAL
                                                                ' The series object is looked up from FolioSerie,
                                                                ' which was just set from PrefijoFacDef.
                                                                .Serie = mSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                                'Datos Receptor
                                                                .Receptor.Rfc = CStr(mDtDeFactura.Rows(0)("ClienteRFC"))
                                                                .Receptor.RazonSocial = CStr(mDtDeFactura.Rows(0)("ClienteNombre"))
                                                                .Receptor.DomicilioFical.Calle = mDtDireccionClientes.Rows(0)("address_1").ToString.Trim
                                                                .Receptor.DomicilioFical.CodigoPostal = mDtDireccionClientes.Rows(0)("postal_code").ToString.Trim
                                                                .Receptor.DomicilioFical.Colonia = mDtDireccionClientes.Rows(0)("address_2").ToString.Trim
                                                                .Receptor.DomicilioFical.Estado = mDtDireccionClientes.Rows(0)("province").ToString.Trim
                                                                .Receptor.DomicilioFical.Localidad = mDtDireccionClientes.Rows(0)("area3").ToString.Trim
                                                                .Receptor.DomicilioFical.Municipio = mDtDireccionClientes.Rows(0)("area2").ToString.Trim
                                                                .Receptor.DomicilioFical.noExterior = mDtDireccionClientes.Rows(0)("address_house_number").ToString.Trim
                                                                .Receptor.DomicilioFical.Pais = mDtDireccionClientes.Rows(0)("country").ToString.Trim

                                                                'INICIO Impuestos
                                                                Dim mDetalleImpuestoInfo As CLS_ImpuestoInfo

                                                                ' A single tax entry is built from the header's tax
                                                                ' amount and rate, and it is added to the
                                                                ' operation's Impuestos collection.
                                                                mDetalleImpuestoInfo = New CLS_ImpuestoInfo
                                                                mDetalleImpuestoInfo.Importe = CDec(mDtSource.Rows(0)("monto_impuesto"))
                                                                mDetalleImpuestoInfo.Tasa = CDec(mDtSource.Rows(0)("tasa_impuesto"))

                                                                .Impuestos.Add(mDetalleImpuestoInfo)

                                                                ' The issuing location is given the same value as
                                                                ' the branch set above.
                                                                .ExpedidoEn = .Sucursal
                                                                ' Records the source file name on the operation.
                                                                .FacturakFileNameTXT = mFileNameCSV.Name
                                                                'Detalle
                                                                .Detalle.Clear()

                                                                ' Each Detalle row becomes one line with its amounts
                                                                ' copied as given; every line gets the same unit of
                                                                ' measure from the settings row.
                                                                For Each mRow As DataRow In mDtDetalle.Rows
                                                                    mOperacionDetalleInfo = New CLS_OperacionDetalleInfo
                                                                    mOperacionDetalleInfo.Cantidad = CDec(mRow("unidades"))
                                                                    mOperacionDetalleInfo.Unidades = CStr(mDtMaestra.Rows(0)("unidades_medida"))
                                                                    mOperacionDetalleInfo.Descripcion = CStr(mRow("descripcion_detalle"))
                                                                    mOperacionDetalleInfo.Importe = CDec(mRow("total_monto_line_item"))
                                                                    mOperacionDetalleInfo.ValorUnitario = CDec(mRow("monto_tarifa_item"))
                                                                    .Detalle.Add(mOperacionDetalleInfo)
                                                                Next

                                                                'Fin Directorio Mensajes
                                                                sCarpetaMensaje = String.Format("{0}\{1}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy_MM_dd"), mSerie & "")
                                                                ' CreateDirectory is guarded so that each day's
                                                                ' first file creates the folder and later files
                                                                ' reuse it.
                                                                If Not Directory.Exists(sCarpetaMensaje) Then
                                                                    Directory.CreateDirectory(sCarpetaMensaje)
                                                                End If

                                                                Dim myFileDestinyPath As String = Path.Combine(sCarpetaMensaje, mFileNameCSV.Name)
                                                                ' An earlier file with the same name in today's
                                                                ' folder is deleted first, since File.Move fails
                                                                ' when the destination already exists.
                                                                If File.Exists(myFileDestinyPath) Then File.Delete(myFileDestinyPath)

                                                                ' The file is moved before Insert runs, so a failure
                                                                ' in Insert reaches the Catch after the file has
                                                                ' already left the input folder.
                                                                System.IO.File.Move(mFilePath, String.Format("{0}{1}", Funciones.mod_path_(sCarpetaMensaje), mFileNameCSV.Name))

                                                                ' Saves the filled operation through the inherited
                                                                ' Insert.
                                                                Insert(mInterfaseInfo)
                                                            End With

                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' Builds a message naming the file and the original error;
                                        ' the same text goes to SetNewMensaje below.
                                        Dim msg As String
                                        msg = "Error de importación al leer el archivo " + mFileNameCSV.Name + ". Detalles: " + ex.Message
                                        ex = New CoreException(ex.Message, msg)
                                        'Mover el archivo con un error.
                                        CoreException.CoreException_MoverArchivosImportacion_AError(mFileNameCSV.Name, sCarpetaMensaje)
                                        CoreException.CoreException_EnviarCorreoError("Error de importación al leer el archivo " + mFileNameCSV.Name, String.Empty)
                                        ' After reporting, the loop moves on to the next file.
                                        SetNewMensaje(msg)
                                    End Try
                                Next
                            End If
                        End If
                    Else
                        Throw New Exception("El valor configurado para el Directorio de Entrada es vacío.")
                    End If
                Else
                    Throw New Exception("No se encontró la configuración para el inicio del servicio.")
                End If
            Catch ex As Exception
                ' Wraps any error that escaped the per-file handling, writes it to the console and
                ' throws a new exception carrying only the message text.
                Dim mMessage As String = String.Format("Ocurrió el siguiente error al leer y procesar los archivos de Excel: {0}", ex.Message)
                Console.WriteLine(mMessage)
                Throw New Exception(mMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Variant import in which the invoice number comes from the address table and the header
        ''' totals are rebuilt from the classified detail lines instead of being copied from the
        ''' file.
        ''' </summary>
        Public Sub ImportDocumentsEx()
            Dim mDtSource As DataTable
            Dim mDtDeFactura As DataTable = Nothing
            Dim mDtDireccionClientes As DataTable
            Dim mDtMaestra As DataTable
            Dim mFileNameCSV As System.IO.FileInfo = Nothing
            Dim mFileSel As String
            Dim mInterfaseInfo As CLS_InterfaseGenericOperationInfo
            Dim mOperacionDetalleInfo As CLS_OperacionDetalleInfo
            Dim mRow As DataRow
            ' Declared outside the loop, so the per-file Catch sees the folder from the last file
            ' that reached the move step.
            Dim sCarpetaMensaje As String = String.Empty
            Dim mFileList() As String
            ' Replaced with a fresh DataSet for each XML file, so tables from a previous file
            ' never carry over.
            Dim mDs As New DataSet

            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        'Recuperamos los archivos del directorio de entrada
                        mFileList = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory)

                        If mFileList IsNot Nothing Then
                            If mFileList.Length > 0 Then
                                For Each mFileSel In mFileList
                                    mFileNameCSV = New System.IO.FileInfo(mFileSel)
                                    Try
                                        If String.Compare(mFileNameCSV.Extension, ".xml", True) = 0 Then
                                            mDs = New DataSet
                                            mDs.ReadXml(mFileSel)

                                            If mDs IsNot Nothing Then
                                                If mDs.Tables.Count > 0 Then
                                                    mDtDeFactura = mDs.Tables("")
                                                    mDtDireccionClientes = mDs.Tables("ImpDireccionCliente")
                                                    mDtSource = mDs.Tables("BasicoSecundario")
                                                    Dim mDtFormasPago As DataTable = mDs.Tables("")
                                                    Dim mDtDetalle As DataTable = mDs.Tables("")

                                                    ' Same settings-table lookup as in ImportDocuments,
                                                    ' with the DAO's connection string copied onto a
                                                    ' temporary CLS_MAESTRA.
                                                    Dim mTableName As String = (New CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)

                                                    If String.IsNullOrEmpty(mTableName) Then
                                                        Throw New Exception(String.Format("No se encontró el nombre de la tabla del CDM [{0}].", BookName))
                                                    End If

                                                    mDtMaestra = SqlHelper.ExecuteDatatable(String.Format("select * from {0}", mTableName), CONFIG.SystemConnectionString)

                                                    If mDtMaestra IsNot Nothing Then
                                                        ' As in ImportDocuments, an empty settings table
                                                        ' leaves the file unprocessed in the input folder.
                                                        If mDtMaestra.Rows.Count > 0 Then

                                                            Dim mOperationNumber As String
                                                            Dim mSerie As String

                                                            ' The invoice number is read from the client address
                                                            ' table here, not from BasicoSecundario.
                                                            mOperationNumber = mDtDireccionClientes.Rows(0)("numero_factura").ToString.Trim
                                                            mSerie = mDtMaestra.Rows(0)("PrefijoFacDef").ToString.Trim
                                                            mInterfaseInfo = GetGenericSQLOperation(mOperationNumber, mSerie)
                                                            If mInterfaseInfo Is Nothing Then mInterfaseInfo = New CLS_InterfaseGenericOperationInfo
                                                            With mInterfaseInfo
                                                                .FechaFactura = Now
                                                                .InvoiceDate = Now

                                                                .CondicionesPago = mDtMaestra.Rows(0)("Condiciones").ToString.Trim
                                                                .FolioSerie = mSerie
                                                                .FormaPago = mDtMaestra.Rows(0)("FormaPago").ToString.Trim

                                                                ' ISHPorciento must be set before the line loop,
                                                                ' because SetFormaPagoSCTV31 uses it to add ISH per
                                                                ' line.
                                                                If Not IsDBNull(mDtMaestra.Rows(0)("isp")) Then .ISHPorciento = CDec(mDtMaestra.Rows(0)("isp"))

                                                                .MetodoPago = CStr(mDtMaestra.Rows(0)("MetodoPago"))
                                                                .Moneda = CStr(IIf(mDtSource.Rows(0)("moneda").ToString.Trim.ToUpper = "", "", ""))
                                                                .NumeroControl = mOperationNumber
                                                                .Observaciones1 = mDtDireccionClientes.Rows(0)("").ToString.Trim
                                                                .Observaciones2 = mDtDireccionClientes.Rows(0)("").ToString.Trim
                                                                .Observaciones3 = mDtDireccionClientes.Rows(0)("").ToString.Trim
                                                                .Observaciones4 = mDtDireccionClientes.Rows(0)("").ToString.Trim

                                                                ' Paridad is assigned only when the setting is not
                                                                ' DBNull.
                                                                If Not IsDBNull(mDtMaestra.Rows(0)("Paridad")) Then .Paridad = CDec(mDtMaestra.Rows(0)("Paridad"))
                                                                .ExtraNumerico1 = Decimal.Parse(CStr(Val(mDtSource.Rows(0)("").ToString.Replace("", String.Empty))))
                                                                ' The subtotal starts at zero because the loop after
                                                                ' SetFormaPago sums it from the kept detail lines.
                                                                .Subtotal = 0

                                                                .TasaIva = CDec(mDtSource.Rows(0)("tasa_impuesto"))
                                                                ' TotalImporte, TotalIva and ISHImporte are cleared
                                                                ' so that the per-line accumulation in
                                                                ' SetFormaPagoSCTV31 and the totals loop start from
                                                                ' zero, even on a reused operation.
                                                                .TotalImporte = 0
                                                                .TotalIva = 0
                                                                .ISHImporte = 0
                                                                ' This intermediate total is overwritten by the full
                                                                ' formula after the lines are summed.
                                                                .TotalImporte = .TotalImporte - .ExtraNumerico1
                                                                'Asignamos el tipo de comprobante
                                                                Dim mTCBAL As New CLS_TipoComprobanteBAL
                                                                .TipoComprobante = mTCBAL.GetTipoComprobanteByClave("")
                                                                .TipoComprobante.Descripcion = ""

                                                                Dim mSucBAL = New CLS_SucursalBAL
                                                                .Sucursal = mSucBAL.GetSucursal(CInt(mDtMaestra.Rows(0)("Sucursal")))
                                                                Dim mSerieBAL = New CLS_SerieBAL
                                                                .Serie = mSerieBAL.GetSeriesBySerie(.FolioSerie)

                                                                'Datos Receptor
                                                                .Receptor.Rfc = CStr(mDtDeFactura.Rows(0)("ClienteRFC"))
                                                                ' Keeps the RFC when it is not blank and otherwise
                                                                ' puts a fixed default in its place; the business
                                                                ' name and country below follow the same pattern.
                                                                .Receptor.Rfc = CStr(IIf(.Receptor.Rfc.Trim <> String.Empty, .Receptor.Rfc, ""))
                                                                .Receptor.RazonSocial = CStr(mDtDeFactura.Rows(0)("ClienteNombre"))
                                                                .Receptor.RazonSocial = CStr(IIf(.Receptor.RazonSocial.Trim <> String.Empty, .Receptor.RazonSocial, ""))
                                                                .Receptor.DomicilioFical.Calle = mDtDireccionClientes.Rows(0)("address_1").ToString.Trim
                                                                .Receptor.DomicilioFical.CodigoPostal = mDtDireccionClientes.Rows(0)("postal_code").ToString.Trim
                                                                .Receptor.DomicilioFical.Colonia = mDtDireccionClientes.Rows(0)("address_2").ToString.Trim
                                                                .Receptor.DomicilioFical.Estado = mDtDireccionClientes.Rows(0)("province").ToString.Trim
                                                                ' ProperCase capitalizes each word, so "NUEVO LEON"
                                                                ' becomes "Nuevo Leon".
                                                                .Receptor.DomicilioFical.Estado = StrConv(.Receptor.DomicilioFical.Estado, VbStrConv.ProperCase)
                                                                .Receptor.DomicilioFical.Localidad = mDtDireccionClientes.Rows(0)("area3").ToString.Trim
                                                                .Receptor.DomicilioFical.Municipio = mDtDireccionClientes.Rows(0)("").ToString.Trim
                                                                ' Appends formatted text to the municipality only
                                                                ' when area2 is not blank.
                                                                .Receptor.DomicilioFical.Municipio += IIf(mDtDireccionClientes.Rows(0)("area2").ToString.Trim <> String.Empty, String.Format("", mDtDireccionClientes.Rows(0)("area2").ToString.Trim), String.Empty)
                                                                .Receptor.DomicilioFical.Pais = mDtDireccionClientes.Rows(0)("country").ToString.Trim
                                                                .Receptor.DomicilioFical.Pais = CStr(IIf(.Receptor.DomicilioFical.Pais <> String.Empty, .Receptor.DomicilioFical.Pais, ""))
                                                                .Receptor.Email = mDtDireccionClientes.Rows(0)("").ToString.Trim

                                                                'INICIO Impuestos
                                                                Dim mDetalleImpuestoInfo As CLS_ImpuestoInfo

                                                                ' One header tax entry is built from the file's tax
                                                                ' amount and rate, as in ImportDocuments.
                                                                mDetalleImpuestoInfo = New CLS_ImpuestoInfo
                                                                mDetalleImpuestoInfo.Importe = CDec(mDtSource.Rows(0)("monto_impuesto"))
                                                                mDetalleImpuestoInfo.Tasa = CDec(mDtSource.Rows(0)("tasa_impuesto"))

                                                                .Impuestos.Add(mDetalleImpuestoInfo)

                                                                .ExpedidoEn = .Sucursal
                                                                .FacturakFileNameTXT = mFileNameCSV.Name
                                                                'Detalle
                                                                .Detalle.Clear()

                                                                ' Each row is converted and then classified; the
                                                                ' classifier can change the line's amounts, add to
                                                                ' the invoice's ISH, or exclude the line altogether.
                                                                For Each mRow In mDtDetalle.Rows
                                                                    mOperacionDetalleInfo = New CLS_OperacionDetalleInfo
                                                                    mOperacionDetalleInfo.Identificacion = CStr(mRow(""))
                                                                    mOperacionDetalleInfo.Cantidad = CDec(mRow("unidades"))
                                                                    mOperacionDetalleInfo.Unidades = CStr(mDtMaestra.Rows(0)("unidades_medida"))
                                                                    mOperacionDetalleInfo.Descripcion = CStr(mRow("descripcion_detalle"))
                                                                    ' Amounts go through Val first, so text with
                                                                    ' trailing characters still yields its leading
                                                                    ' number instead of failing Decimal.Parse.
                                                                    mOperacionDetalleInfo.Importe = Decimal.Parse(CStr(Val(mRow("total_monto_line_item").ToString.Replace("", String.Empty))))
                                                                    mOperacionDetalleInfo.ValorUnitario = Decimal.Parse(CStr(Val(mRow("monto_tarifa_item").ToString.Replace("", String.Empty))))
                                                                    mOperacionDetalleInfo.Codigo = CStr(mRow(""))
                                                                    mOperacionDetalleInfo.Observaciones6 = CStr(mRow(""))
                                                                    mOperacionDetalleInfo.Observaciones7 = CStr(mRow(""))
                                                                    ' The classifier needs Codigo, Observaciones6 and
                                                                    ' Descripcion, so it runs only after those fields
                                                                    ' are assigned.
                                                                    mOperacionDetalleInfo.ExcluirDelCFD = SetFormaPagoSCTV31(mInterfaseInfo, mOperacionDetalleInfo)
                                                                    ' Excluded lines, such as I.V.A lines whose amount
                                                                    ' goes to the invoice's ExtraNumerico2, are left out
                                                                    ' of Detalle and so out of the totals.
                                                                    If Not mOperacionDetalleInfo.ExcluirDelCFD Then
                                                                        .Detalle.Add(mOperacionDetalleInfo)
                                                                    End If
                                                                Next

                                                                ' Overwrites MetodoPago and NumCtaPago taken from
                                                                ' the settings row with values from the payment
                                                                ' rows; the two lines after it supply fallbacks when
                                                                ' no payment row matched.
                                                                SetFormaPago(mInterfaseInfo, mDtFormasPago)
                                                                mInterfaseInfo.MetodoPago = CStr(IIf(mInterfaseInfo.MetodoPago.Trim <> String.Empty, mInterfaseInfo.MetodoPago.Trim, ""))
                                                                mInterfaseInfo.NumCtaPago = CStr(IIf(mInterfaseInfo.NumCtaPago.Trim <> String.Empty, mInterfaseInfo.NumCtaPago.Trim, ""))

                                                                ' Only kept lines are summed, using the Importe and
                                                                ' IvaImporte the classifier may have changed.
                                                                For Each mDet As CLS_OperacionDetalleInfo In .Detalle
                                                                    mInterfaseInfo.Subtotal += mDet.Importe
                                                                    mInterfaseInfo.TotalIva += mDet.IvaImporte
                                                                Next

                                                                ' For example, a Subtotal of 1000, no discount, IVA
                                                                ' of 160, ISH of 30 and no retentions give a
                                                                ' TotalImporte of 1190.
                                                                .TotalImporte = .Subtotal - .DescuentoImporte + .TotalIva + .ISHImporte - .IsrRetenido - .IvaRetenido
                                                                ' Renaming runs after the totals, so it changes only
                                                                ' descriptions, never amounts.
                                                                SetNuevaDescripcion(mInterfaseInfo)

                                                                ' And binds tighter than Or, so the last two tests
                                                                ' form one group; when the whole condition holds,
                                                                ' the receptor email is cleared.
                                                                If mInterfaseInfo.Receptor.Rfc.Trim = "" Or mInterfaseInfo.MetodoPago.ToLower.Trim = "" Or mInterfaseInfo.MetodoPago.Trim = "" And mInterfaseInfo.TotalImporte = 0 Then
                                                                    mInterfaseInfo.Receptor.Email = String.Empty
                                                                End If

                                                                'Fin Directorio Mensajes
                                                                sCarpetaMensaje = String.Format("{0}\{1}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "yyyy_MM_dd"), mSerie & "")
                                                                If Not Directory.Exists(sCarpetaMensaje) Then
                                                                    Directory.CreateDirectory(sCarpetaMensaje)
                                                                End If

                                                                Dim myFileDestinyPath As String = Path.Combine(sCarpetaMensaje, mFileNameCSV.Name)
                                                                ' Removes a same-named file already in today's
                                                                ' folder so that File.Move can succeed.
                                                                If File.Exists(myFileDestinyPath) Then File.Delete(myFileDestinyPath)

                                                                System.IO.File.Move(mFileSel, String.Format("{0}{1}", Funciones.mod_path_(sCarpetaMensaje), mFileNameCSV.Name))

                                                                ' The operation is inserted only after the source
                                                                ' file has been moved.
                                                                Insert(mInterfaseInfo)
                                                            End With

                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim msg As String
                                        ' Failure handling matches ImportDocuments: report, move
                                        ' through the error helper, send a mail, record the
                                        ' message and go on to the next file.
                                        msg = "Error de importación al leer el archivo " + mFileNameCSV.Name + ". Detalles: " + ex.Message
                                        ex = New CoreException(ex.Message, msg)
                                        'Mover el archivo con un error.
                                        CoreException.CoreException_MoverArchivosImportacion_AError(mFileNameCSV.Name, sCarpetaMensaje)
                                        CoreException.CoreException_EnviarCorreoError("Error de importación al leer el archivo " + mFileNameCSV.Name, String.Empty)
                                        SetNewMensaje(msg)
                                    End Try
                                Next
                            End If
                        End If
                    Else
                        Throw New Exception("El valor configurado para el Directorio de Entrada es vacío.")
                    End If
                Else
                    Throw New Exception("No se encontró la configuración para el inicio del servicio.")
                End If
            Catch ex As Exception
                ' Errors outside the per-file Try end the run and are rethrown with only their
                ' message kept.
                Dim mMessage As String = String.Format("Ocurrió el siguiente error al leer y procesar los archivos de Excel: {0}", ex.Message)
                Console.WriteLine(mMessage)
                Throw New Exception(mMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Permite obtener el nuevo número de Folio de Documento según consecutivo.
        ''' </summary><returns>Nuevo número de Folio de Documento</returns>
        Public Function GetDocumentId() As Integer
            ' Stays 0 unless the query returns a value.
            Dim mNuevoFolio As Integer

            Try
                'Generar nuevo consecutivo
                Dim mTableName As String = (New CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(mTableName) Then
                    Throw New Exception(String.Format("No se encontró la tabla para el espacio de trabajo [{0}].", BookName))
                Else
                    Dim sb As New System.Text.StringBuilder
                    sb.AppendLine(String.Format("select [NumeroFactura] from {0}", mTableName))
                    ' The ascending order with FETCH FIRST 1 makes the query return the row with
                    ' the lowest numeric NumeroFactura; CONVERT(INT, …) throws if any value in the
                    ' column is not numeric.
                    sb.AppendLine(String.Format("ORDER BY CONVERT(INT, [NumeroFactura]) ASC", mTableName))
                    ' OFFSET and FETCH require SQL Server 2012 or later.
                    sb.AppendLine("OFFSET 0 ROWS ")
                    sb.AppendLine("FETCH FIRST 1 ROWS ONLY")
                    ' ExecuteScalar returns Nothing when the table has no rows, and CInt(Nothing)
                    ' gives 0; a DBNull value would make CInt throw instead.
                    Dim mNumber As Integer = CInt(SqlHelper.ExecuteScalar(sb.ToString, ConnectionString))
                    mNuevoFolio = mNumber
                End If
            Catch ex As Exception
                ' Any failure, including the missing-table case, is rethrown as a new exception
                ' carrying only the message text.
                Dim mMessage As String = String.Format("Ocurrió el siguiente error al leer y procesar los archivos de Excel: {0}", ex.Message)
                Console.WriteLine(mMessage)
                Throw New Exception(mMessage)
            End Try

            'Devolver
            Return mNuevoFolio
        End Function

        ''' <summary>
        ''' Classifies one detail line and returns True when the line should be left out; the first
        ''' matching branch wins, and some branches also change the line's amounts or the invoice's
        ''' payment fields.
        ''' </summary>
        Private Function SetFormaPago(ByRef Factura As CLS_InterfaseGenericOperationInfo, ByRef ArticuloInfo As CLS_OperacionDetalleInfo) As Boolean
            Try

                ' AndAlso guards Substring, so a blank Observaciones never reaches Substring(0,
                ' 1); a value starting with "T" marks a payment line whose description and account
                ' become the invoice's payment data.
                If ArticuloInfo.Observaciones.Trim <> String.Empty AndAlso ArticuloInfo.Observaciones.Trim.Substring(0, 1) = "T" Then
                    Factura.MetodoPago = ArticuloInfo.Descripcion
                    Factura.NumCtaPago = ArticuloInfo.Observaciones2
                    Return True
                ElseIf ArticuloInfo.Descripcion.Trim <> String.Empty AndAlso InStr(ArticuloInfo.Descripcion, "NO RELACIONADI", CompareMethod.Text) > 0 Then
                    Return True
                ElseIf ArticuloInfo.Descripcion.Trim <> String.Empty AndAlso InStr(ArticuloInfo.Descripcion, "No relacionado", CompareMethod.Text) > 0 Then
                    Return True
                ElseIf ArticuloInfo.Descripcion.Trim <> String.Empty AndAlso InStr(ArticuloInfo.Descripcion.ToLower.Trim, "facturable", CompareMethod.Text) > 0 Then
                    Return False
                ElseIf ArticuloInfo.Descripcion.Trim <> String.Empty AndAlso InStr(ArticuloInfo.Descripcion.ToLower.Trim, "i.v.a", CompareMethod.Binary) > 0 Then
                    ArticuloInfo.Importe = ArticuloInfo.Importe
                    ArticuloInfo.IvaPorciento = 0
                    ArticuloInfo.IvaImporte = 0
                    Return True
                ElseIf ArticuloInfo.Descripcion.Trim <> String.Empty AndAlso (InStr(ArticuloInfo.Descripcion.ToLower.Trim, "spm", CompareMethod.Binary) > 0 Or InStr(ArticuloInfo.Descripcion.ToLower.Trim, "servicio publico", CompareMethod.Binary) > 0 Or ArticuloInfo.Observaciones.Trim = "D") Then
                    If InStr(ArticuloInfo.Observaciones3.Trim, "Tasa", CompareMethod.Binary) > 0 Then
                        ' A "Tasa" line is treated as gross of both taxes; for example, 119 with
                        ' TasaIva 16 and ISHPorciento 3 becomes 119 / 1.19 = 100, with IVA 16 and
                        ' ISH 3 added.
                        ArticuloInfo.Importe = ArticuloInfo.Importe / (1 + (Factura.TasaIva / 100) + (Factura.ISHPorciento / 100))
                        ArticuloInfo.IvaPorciento = Factura.TasaIva
                        ArticuloInfo.IvaImporte = ArticuloInfo.Importe * (ArticuloInfo.IvaPorciento / 100)
                        Factura.ISHImporte += ArticuloInfo.Importe * (Factura.ISHPorciento / 100)
                        Return False
                    Else
                        ' Otherwise the amount is taken as net, and both taxes are computed on top
                        ' of it.
                        ArticuloInfo.Importe = ArticuloInfo.Importe
                        ArticuloInfo.IvaPorciento = Factura.TasaIva
                        ArticuloInfo.IvaImporte = ArticuloInfo.Importe * (ArticuloInfo.IvaPorciento / 100)
                        Factura.ISHImporte += ArticuloInfo.Importe * (Factura.ISHPorciento / 100)
                        Return False
                    End If
                ElseIf ArticuloInfo.ExtraNumerico1 <> 0 AndAlso ArticuloInfo.ExtraNumerico2 <> 0 Then
                    ArticuloInfo.Importe = ArticuloInfo.ExtraNumerico1
                    ArticuloInfo.IvaPorciento = Factura.TasaIva
                    ArticuloInfo.IvaImporte = ArticuloInfo.ExtraNumerico2
                    Return False
                Else
                    ' The default branch treats the amount as including IVA; for example, 116 with
                    ' TasaIva 16 becomes 100, with IVA 16.
                    ArticuloInfo.Importe = ArticuloInfo.Importe / (1 + (Factura.TasaIva / 100))
                    ArticuloInfo.IvaPorciento = Factura.TasaIva
                    ArticuloInfo.IvaImporte = ArticuloInfo.Importe * (ArticuloInfo.IvaPorciento / 100)
                    Return False
                End If
            Catch ex As Exception
                ' Any error keeps the line, with whatever changes were made before the failure.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Classifier used by ImportDocumentsEx; it returns True only for I.V.A lines and marks
        ''' some kept lines with ExtraNumerico10 = 1, the flag that SetTotalesProcesados reads.
        ''' </summary>
        Private Function SetFormaPagoSCTV31(ByRef Factura As CLS_InterfaseGenericOperationInfo, ByRef ArticuloInfo As CLS_OperacionDetalleInfo) As Boolean
            Try
                ' The lowercased description makes the match case-insensitive; the tax line's
                ' amount goes to the invoice's ExtraNumerico2, and the line is excluded.
                If InStr(ArticuloInfo.Descripcion.Trim.ToLower, "i.v.a", CompareMethod.Binary) > 0 Then
                    Factura.ExtraNumerico2 += ArticuloInfo.Importe
                    Return True
                ElseIf InStr(ArticuloInfo.Codigo.Trim, "1PON LA PROPINA QUE USTED D", CompareMethod.Binary) > 0 OrElse ArticuloInfo.Observaciones6.Trim = "Servicio" Then
                    ArticuloInfo.Importe = ArticuloInfo.Importe
                    ArticuloInfo.IvaPorciento = Factura.TasaIva
                    ArticuloInfo.IvaImporte = ArticuloInfo.Importe * (ArticuloInfo.IvaPorciento / 100)
                    ' ISHImporte was reset to zero before the loop, so after all lines it holds
                    ' the sum over these lines only.
                    Factura.ISHImporte += ArticuloInfo.Importe * (Factura.ISHPorciento / 100)
                    Return False
                ElseIf InStr(ArticuloInfo.Codigo.Trim, "0431", CompareMethod.Binary) > 0 Then
                    ArticuloInfo.Importe = ArticuloInfo.Importe
                    ArticuloInfo.IvaPorciento = Factura.TasaIva
                    ArticuloInfo.IvaImporte = ArticuloInfo.Importe * (ArticuloInfo.IvaPorciento / 100)
                    ArticuloInfo.ExtraNumerico10 = 1
                    Return False
                Else
                    ' Every other line is treated as including IVA and split back; for example,
                    ' 232 with TasaIva 16 becomes 200, with IVA 32.
                    ArticuloInfo.Importe = ArticuloInfo.Importe / (1 + (Factura.TasaIva / 100))
                    ArticuloInfo.IvaPorciento = Factura.TasaIva
                    ArticuloInfo.IvaImporte = ArticuloInfo.Importe * (ArticuloInfo.IvaPorciento / 100)
                    ArticuloInfo.ExtraNumerico10 = 1
                    Return False
                End If
            Catch ex As Exception
                ' On any error the line is kept, because the method returns False.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Chooses the invoice payment method and account from the payment rows, taking the last
        ''' row whose tipo_descripcion_adicional_1 starts with "T".
        ''' </summary>
        Private Sub SetFormaPago(ByRef Factura As CLS_InterfaseGenericOperationInfo, ByVal dt As DataTable)
            Dim sFormaPago As String
            Dim sObservaciones As String
            Dim sNumCtaPago As String
            Try

                ' Both fields are cleared first, so without a matching row they stay empty and the
                ' caller's fallbacks apply.
                Factura.MetodoPago = String.Empty
                Factura.NumCtaPago = String.Empty
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows

                        sFormaPago = dr("descripcion_adicional_1").ToString
                        sObservaciones = dr("tipo_descripcion_adicional_1").ToString
                        sNumCtaPago = dr("descripcion_adicional_2").ToString

                        ' Blank type values are skipped, which also keeps Substring(0, 1) from
                        ' running on an empty string.
                        If sObservaciones.Trim = String.Empty Then Continue For
                        If sObservaciones.Trim.Substring(0, 1) = "T" Then
                            Factura.MetodoPago = sFormaPago
                            Factura.NumCtaPago = sNumCtaPago
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Spreads the invoice's ExtraNumerico1 across lines flagged with ExtraNumerico10 = 1 by
        ''' removing the same fraction from each flagged line.
        ''' </summary>
        Private Sub SetTotalesProcesados(ByRef Factura As CLS_InterfaseGenericOperationInfo)
            Dim mTotalImporteArticulo As Double = 0
            Dim mFactorRedondeo As Double = 0
            Try
                For Each mDetAux In Factura.Detalle
                    If mDetAux.ExtraNumerico10 = 1 Then
                        ' Sums the gross amount (net plus IVA) of the flagged lines only.
                        mTotalImporteArticulo += mDetAux.Importe + mDetAux.IvaImporte
                    End If
                Next

                ' A zero sum skips the adjustment, which also avoids dividing by zero.
                If mTotalImporteArticulo > 0 Then
                    ' For example, an ExtraNumerico1 of 10 over flagged lines totalling 100 gives
                    ' a factor of 0.1, so a line of 50 becomes 45 and, at 16 percent, its IVA
                    ' becomes 7.2.
                    mFactorRedondeo = CDbl(Factura.ExtraNumerico1) / mTotalImporteArticulo
                    For Each mDet In Factura.Detalle
                        If mDet.ExtraNumerico10 = 1 Then
                            ' The unit value is set to the reduced amount, not to the reduced
                            ' amount divided by the quantity.
                            mDet.ValorUnitario = CDec(CDbl(mDet.Importe) - (CDbl(mDet.Importe) * mFactorRedondeo))
                            mDet.Importe = CDec(CDbl(mDet.Importe) - (CDbl(mDet.Importe) * mFactorRedondeo))
                            mDet.IvaImporte = mDet.Importe * (mDet.IvaPorciento / 100)
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Replaces line descriptions according to the category in Observaciones6; categories not
        ''' listed keep their description.
        ''' </summary>
        Private Sub SetNuevaDescripcion(ByRef Factura As CLS_InterfaseGenericOperationInfo)
            Try
                For Each mDet In Factura.Detalle
                    Select Case mDet.Observaciones6.Trim
                        Case "Servicio" : mDet.Descripcion = "Uso de teléfono"
                        Case "Additional reduction", "Destination Fee", "Delegate settlement", "RESORT ACTIVITIES", "Internet Access Charge", "Interests Home Communications Between States"
                            ' For this group of categories, the line's Codigo picks between two
                            ' descriptions: "002" gives "Room service" and any other code gives
                            ' "Alimentos y bebidas".
                            mDet.Descripcion = CStr(IIf(mDet.Codigo <> "002", "Alimentos y bebidas", "Room service"))
                        Case "Impuesto sobre hospedaje" : mDet.Descripcion = "Spm - Tax"
                        Case "Room Service Food and Beverages" : mDet.Descripcion = ""
                        Case "TRANSPORTATION" : mDet.Descripcion = "Transportación"
                        Case "BEVERAGES" : mDet.Descripcion = "Bebidas"
                    End Select
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Permite leer un archivo de texto
        ''' </summary>
        ''' <param name="FileName">Ruta del archivo.</param><returns>Cadena de Texto</returns>
        Public Shared Function ReadTextFile(ByVal FileName As String, Optional ByVal Encoding As System.Text.Encoding = Nothing) As String
            Dim strReadTextTmp As String
            Try
                ' A null, empty or missing path throws inside the Try, so the caller sees that
                ' error with the read-error prefix.
                If Not String.IsNullOrEmpty(FileName) AndAlso System.IO.File.Exists(FileName) Then
                    ' When no encoding is given, the first read uses UTF-8.
                    Using mStream As New System.IO.StreamReader(FileName, If(Encoding, System.Text.Encoding.UTF8))
                        strReadTextTmp = mStream.ReadToEnd
                    End Using
                    ' The first read is used only to look for the "ISO-8859-1" marker, for
                    ' instance in an XML declaration; when the marker is found, the file is read
                    ' again with Encoding.Default.
                    If InStr(strReadTextTmp, "ISO-8859-1") <> 0 Then
                        Using mStream As New System.IO.StreamReader(FileName, System.Text.Encoding.Default)
                            strReadTextTmp = mStream.ReadToEnd
                        End Using
                    End If
                    ' Replace changes every occurrence at once, so each loop ends after one pass
                    ' unless a replacement forms the sequence again.
                    While strReadTextTmp.Contains("ï»¿")
                        strReadTextTmp = strReadTextTmp.Replace("ï»¿", "Ñ")
                    End While
                    While strReadTextTmp.Contains("Ã©")
                        strReadTextTmp = strReadTextTmp.Replace("Ã©", "é")
                    End While
                Else : Throw New Exception("El archivo no existe.")
                End If
            Catch ex As Exception
                ' Every error is rethrown as a new exception whose message includes the original
                ' text.
                Throw New Exception(String.Format("Ocurrio el siguiente error al leer el archivo: {0}", ex.Message))
            End Try
            'Leer el archivo del Texto
            Return strReadTextTmp
        End Function

#End Region

    End Class
End Namespace
