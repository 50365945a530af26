' Pulls pre-invoice documents out of a set of DBF files and stores them as generic invoice
' operations in SQL. ImportDocuments reads a configuration row from the header table of the master
' book named by BookName. It copies the DBF files from the folder that row names into the system
' input directory, then reads the copies as DataTables. Each header row in state V is matched to
' an existing operation or created, filled with header, receiver, tax and line data joined from
' the other tables, and inserted when new. GetDocumentId resolves the same header table and
' returns the result of a SQL batch run against it as an integer.
Imports System.Text

Imports LORVAVEX.MINETRA.CoreFoundation.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Logic

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Three connection strings are used here: the inherited ConnectionString for the master-book
    ''' lookup, the global SystemConnectionString for configuration queries, and the constructor's
    ''' string for reading and inserting operations.
    ''' </summary>
    Public Class CLS_DBFContpaqAdminPaq

#Region "Atributos"

        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Connection string handed to every CLS_GenericSQLInterfaseDAO the importer creates; it is
        ''' used for nothing else.
        ''' </summary>
        Private fSQLConnectionString As String

#End Region

#Region "Constantes"
        ''' <summary>
        ''' Master-book key whose header table holds the importer configuration (source folder,
        ''' payment terms, branch).
        ''' </summary>
        Public Const BookName = "AdminPaqDBFCfg"

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Only the DAO connection is set here; the inherited ConnectionString has to be assigned
        ''' separately before either public method resolves BookName.
        ''' </summary>
        Public Sub New(SQLConnString As String)
            fSQLConnectionString = SQLConnString
        End Sub

#End Region


#Region "Propiedades"

        ''' <summary>
        ''' Changing this after construction affects the DAOs created by later ImportDocuments
        ''' calls, since each one reads the field when it is built.
        ''' </summary>
        Public Property SQLConnectionString() As String
            Get
                Return fSQLConnectionString
            End Get
            Set(ByVal Value As String)
                fSQLConnectionString = Value
            End Set
        End Property

#End Region


#Region "Metodos Publicos"

        ''' <summary>
        '''         Recupera un archivo de prefacturas desde un mapeo BD hacia un archivo .dbf y guarda la información en la bd con el fin de poder facturarlo
        ''' </summary>
        Public Sub ImportDocuments()
            ' Every failure below, including the explicit throws, ends in the Catch, which rewraps
            ' only the message.
            Try
                ' gSystemConfig stands for a started session; without it nothing is read or
                ' copied.
                If (gSystemConfig IsNot Nothing) Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' The header table name comes from the master book; an empty name stops
                        ' the import before any SQL or file work.
                        Dim oDataObject As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        Dim fTableName As String = oDataObject.GetHeaderTableName(BookName)
                        If String.IsNullOrEmpty(fTableName) Then
                            Throw New Exception($"El libro maestro {BookName} no tiene un encabezado definido.")
                        End If
                        ' All configuration columns are read from row 0 only; any further rows are
                        ' ignored.
                        Dim fBaseDatoAdminPaqSQL = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable($"SELECT * FROM {fTableName}", PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                        ' An empty configuration table ends the import quietly, with no exception
                        ' and nothing imported.
                        If IsNothing(fBaseDatoAdminPaqSQL) OrElse fBaseDatoAdminPaqSQL.Rows.Count <= 0 Then Exit Sub
                        ' Paths below are built by plain concatenation, so PATH and InputDirectory
                        ' must each end with a directory separator. For example, "C:\Admin\" plus
                        ' "MAEMON_SQL.DBF" gives "C:\Admin\MAEMON_SQL.DBF".
                        Dim fCarpetaBaseAdmin = fBaseDatoAdminPaqSQL.Rows(0)("PATH").ToString.Trim
                        Dim fArchivoMAEMON_SQL = "MAEMON_SQL.DBF"
                        Dim fArchivoMOVTOSMON_SQL = "MOVTOSMON_SQL.DBF"
                        Dim fArchivoMAECLI_SQL = "MAECLI_SQL.DBF"
                        Dim fArchivoMACDIR_SQL = "MACDIR_SQL.DBF"
                        Dim fArchivoMAEPROVSE_SQL = "MAEPROVSE_SQL.DBF"
                        Dim fArchivoMAEUNIMED_SQL = "MAEUNIMED_SQL.DBF"

                        ' The source folder must already exist; the input folder, by contrast, is
                        ' created on demand.
                        If Not System.IO.Directory.Exists(fCarpetaBaseAdmin) Then
                            Throw New Exception("No es posible acceder a la carpeta " & fCarpetaBaseAdmin)
                        End If
                        If Not System.IO.Directory.Exists(gSystemConfig.InputDirectory) Then
                            System.IO.Directory.CreateDirectory(gSystemConfig.InputDirectory)
                        End If
                        ' Files are copied before they are read, so the DBF queries below work on
                        ' the copies in InputDirectory, not on the source folder. A missing source
                        ' file raises an exception at this point.
                        FileCopy(fCarpetaBaseAdmin & fArchivoMAEMON_SQL, gSystemConfig.InputDirectory & fArchivoMAEMON_SQL)
                        FileCopy(fCarpetaBaseAdmin & fArchivoMOVTOSMON_SQL, gSystemConfig.InputDirectory & fArchivoMOVTOSMON_SQL)
                        FileCopy(fCarpetaBaseAdmin & fArchivoMAECLI_SQL, gSystemConfig.InputDirectory & fArchivoMAECLI_SQL)
                        FileCopy(fCarpetaBaseAdmin & fArchivoMACDIR_SQL, gSystemConfig.InputDirectory & fArchivoMACDIR_SQL)
                        FileCopy(fCarpetaBaseAdmin & fArchivoMAEPROVSE_SQL, gSystemConfig.InputDirectory & fArchivoMAEPROVSE_SQL)
                        FileCopy(fCarpetaBaseAdmin & fArchivoMAEUNIMED_SQL, gSystemConfig.InputDirectory & fArchivoMAEUNIMED_SQL)
                        FileCopy(fCarpetaBaseAdmin & "MOVTOSIMPMON_SQL.DBF", gSystemConfig.InputDirectory & "MOVTOSIMPMON_SQL.DBF")
                        FileCopy(fCarpetaBaseAdmin & "ARCHIVO_ADICIONAL1_SQL.DBF", gSystemConfig.InputDirectory & "ARCHIVO_ADICIONAL1_SQL.DBF")
                        FileCopy(fCarpetaBaseAdmin & "ARCHIVO_ADICIONAL2_SQL.DBF", gSystemConfig.InputDirectory & "ARCHIVO_ADICIONAL2_SQL.DBF")


                        ' Each DBF file is opened through its own connection string and queried by
                        ' its file name as the table name; each result is an in-memory DataTable
                        ' used for the joins below.
                        Dim fMaeMon = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.DBFConnectionString(gSystemConfig.InputDirectory & fArchivoMAEMON_SQL), "SELECT * FROM " & fArchivoMAEMON_SQL)
                        Dim fMovMon = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.DBFConnectionString(gSystemConfig.InputDirectory & fArchivoMOVTOSMON_SQL), "SELECT * FROM " & fArchivoMOVTOSMON_SQL)
                        Dim fMaeCli = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.DBFConnectionString(gSystemConfig.InputDirectory & fArchivoMAECLI_SQL), "SELECT * FROM " & fArchivoMAECLI_SQL)
                        Dim fMacDir = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.DBFConnectionString(gSystemConfig.InputDirectory & fArchivoMACDIR_SQL), "SELECT * FROM " & fArchivoMACDIR_SQL)
                        Dim fMaeProv = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.DBFConnectionString(gSystemConfig.InputDirectory & fArchivoMAEPROVSE_SQL), "SELECT * FROM " & fArchivoMAEPROVSE_SQL)
                        Dim fMaeUniMed = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.DBFConnectionString(gSystemConfig.InputDirectory & fArchivoMAEUNIMED_SQL), "SELECT * FROM " & fArchivoMAEUNIMED_SQL)

                        ' Each header row in MAEMON becomes at most one operation, processed in
                        ' table order.
                        For Each fOperacionRow As DataRow In fMaeMon.Rows
                            ' Rows whose trimmed Estado is anything other than "V" are skipped
                            ' entirely.
                            If fOperacionRow("Estado").ToString.Trim = "V" Then 'Estado Vigente
                                ' A new DAO is built per header row, always on
                                ' fSQLConnectionString.
                                Dim oBaseDatoADP As New CLS_GenericSQLInterfaseDAO(fSQLConnectionString)
                                Dim fTipoDocumentoOrigen As String = fOperacionRow("CVE_DOC").ToString.Trim
                                Dim fSerieDocumentoOrigen As String = fOperacionRow("CVE_FOLIO").ToString.Trim
                                ' An existing operation is looked up by document key CVE_DOC and
                                ' folio CVE_FOLIO. When none is found, a fresh one is built, and
                                ' its Id of 0 later triggers the insert.
                                Dim fOperacionGenerica As EntityObjects.CLS_InterfaseGenericOperationInfo = oBaseDatoADP.GetGenericSQLOperation(fTipoDocumentoOrigen, fSerieDocumentoOrigen)
                                If fOperacionGenerica Is Nothing Then fOperacionGenerica = New EntityObjects.CLS_InterfaseGenericOperationInfo
                                With fOperacionGenerica
                                    ' Both dates take the import time, not any date from the DBF
                                    ' row.
                                    .FechaFactura = Now
                                    .InvoiceDate = Now
                                    .FolioSerie = fSerieDocumentoOrigen
                                    .NumeroControl = fTipoDocumentoOrigen
                                    ' Payment terms, payment form and payment method come from the
                                    ' configuration row, so every imported document shares them.
                                    .CondicionesPago = fBaseDatoAdminPaqSQL.Rows(0)("NUM_DIAS_CRED").ToString.Trim
                                    .FormaPago = fBaseDatoAdminPaqSQL.Rows(0)("FORMA_DE_PAGO").ToString.Trim
                                    .MetodoPago = fBaseDatoAdminPaqSQL.Rows(0)("METODO_DE_PAGO").ToString.Trim
                                    ' Paridad defaults to 1 and is overwritten only when TC is not
                                    ' null.
                                    .Paridad = 1
                                    ' Only a trimmed CVE_MON of exactly "1" maps to MXN. Any other
                                    ' value, including "2" or an empty string, maps to USD.
                                    .Moneda = IIf(fOperacionRow("CVE_MON").ToString.Trim.ToUpper = "1", "MXN", "USD")
                                    If Not IsDBNull(fOperacionRow("TC")) Then .Paridad = fOperacionRow("TC")
                                    .Observaciones1 = fOperacionRow("OBSER_FACT").ToString.Trim
                                    .Observaciones2 = fOperacionRow("OBSER_FACT").ToString.Trim
                                    .Observaciones3 = fOperacionRow("OBSER_FACT").ToString.Trim
                                    ' These assignments take DBF values without null checks, so a
                                    ' null in any of these columns fails the conversion and aborts
                                    ' the whole import.
                                    .Subtotal = fOperacionRow("BASECOBRO") 'BASECOBRO IMPORTE DEL DOCUMENTO
                                    .TasaIva = fOperacionRow("IMPUESTO1") ' Impuesto 1 Tasa porcentual del impuesto
                                    .TotalIva = fOperacionRow("IMP1APLICA") ' IMP1APLICA Importe calculado del impuesto
                                    .TotalImporte = fOperacionRow("TOTALDOC") ' Importe total de documento
                                    .ExtraNumerico1 = fOperacionRow("TOTPARTIDAS") ' Partidas del documento
                                    .Observaciones4 = fOperacionRow("CTLPOL")
                                    .Observaciones5 = fOperacionRow("NUMCTA")
                                    .ExtraNumerico2 = fOperacionRow("CVE_CAPT")
                                    .ExtraNumerico3 = fOperacionRow("CAN_TOT") 'CANTIDAD FINAL
                                    .ExtraNumerico4 = fOperacionRow("SIGNO") 'SIGNO 
                                    .MotivoDescuento = fOperacionRow("TIP_CAM") 'Tipo de Cambio
                                    .NumeroRemision = fOperacionRow("CODCONCEP")
                                    ' The voucher type is looked up by key "V" and its Descripcion
                                    ' is then set to "V".
                                    Dim oClass As New CLS_TipoComprobanteBAL
                                    .TipoComprobante = oClass.GetTipoComprobanteByClave("V")
                                    .TipoComprobante.Descripcion = "V"
                                    Dim oClasssuc As New BusinessLayer.CLS_SucursalBAL
                                    ' The branch number is read from CVE_SUC in the configuration
                                    ' row; a non-numeric value makes CInt throw. The branch is
                                    ' also used below as ExpedidoEn.
                                    .Sucursal = oClasssuc.GetSucursal(CInt(fBaseDatoAdminPaqSQL.Rows(0)("CVE_SUC").ToString.Trim))
                                    Dim oClassSerie As New BusinessLayer.CLS_SerieBAL
                                    ' Serie is resolved from FolioSerie, which was just set from
                                    ' CVE_FOLIO.
                                    .Serie = oClassSerie.GetSeriesBySerie(.FolioSerie)
                                    ' A null CVE_CLPV leaves the receiver untouched.
                                    Dim fCodigoReceptor As String = If(IsDBNull(fOperacionRow("CVE_CLPV")), Nothing, CStr(fOperacionRow("CVE_CLPV")))
                                    ' The string is compared to 0 numerically, so the client code
                                    ' must be numeric and above zero; "0" skips the receiver
                                    ' block, and non-numeric text raises a conversion error.
                                    If fCodigoReceptor IsNot Nothing AndAlso fCodigoReceptor > 0 Then
                                        ' A linear scan over clients by trimmed CVE_CLI; the first
                                        ' match supplies RFC and name, and no match leaves them as
                                        ' they were.
                                        For Each fCliRow As DataRow In fMaeCli.Rows
                                            If fCliRow("CVE_CLI").ToString.Trim = fCodigoReceptor.ToString.Trim Then
                                                .Receptor.Rfc = fCliRow("RFC").ToString.Trim
                                                .Receptor.RazonSocial = fCliRow("NOMBRE").ToString.Trim
                                                Exit For
                                            End If
                                        Next
                                        ' The code goes unquoted into the filter, so CVE_CLIE is
                                        ' matched as a number. Only the first matching address row
                                        ' is used.
                                        Dim fFilasDirCli = fMacDir.Select("CVE_CLIE = " & fCodigoReceptor)
                                        If fFilasDirCli IsNot Nothing AndAlso fFilasDirCli.Length >= 1 Then
                                            .Receptor.DomicilioFical.Calle = fFilasDirCli(0)("CALLE").ToString.Trim
                                            .Receptor.DomicilioFical.noExterior = fFilasDirCli(0)("NUMEXT").ToString.Trim
                                            .Receptor.DomicilioFical.noInterior = fFilasDirCli(0)("NUMINT").ToString.Trim
                                            .Receptor.DomicilioFical.Colonia = fFilasDirCli(0)("COLONIA").ToString.Trim
                                            .Receptor.DomicilioFical.CodigoPostal = fFilasDirCli(0)("CODIGO").ToString.Trim
                                            .Receptor.DomicilioFical.Municipio = fFilasDirCli(0)("MUNICIPIO").ToString.Trim
                                            .Receptor.DomicilioFical.Estado = fFilasDirCli(0)("ESTADO").ToString.Trim
                                            .Receptor.DomicilioFical.Pais = fFilasDirCli(0)("PAIS").ToString.Trim
                                            .Receptor.DomicilioFical.Localidad = fFilasDirCli(0)("LOCALIDAD").ToString.Trim
                                        End If
                                    End If
                                    'Impuestos
                                    Dim fImpuesto = New CLS_ImpuestoInfo
                                    ' A single tax entry is built from the document-level rate and
                                    ' amount.
                                    fImpuesto.Importe = .TotalIva
                                    fImpuesto.Tasa = .TasaIva
                                    .Impuestos.Add(fImpuesto)
                                    .ExpedidoEn = .Sucursal
                                    ' Lines are rebuilt from scratch, so an existing operation's
                                    ' earlier lines are dropped from the object before MOVTOSMON
                                    ' is joined.
                                    .Detalle.Clear()
                                    'Partidas
                                    Dim fDetalles As DataRow() = fMovMon.Select("REFER='" & fOperacionRow("CVE_DOC").ToString.Trim.Replace("'", "''") & "'")
                                    For Each fDetalleRow As DataRow In fDetalles
                                        Dim fUnidadDetalle As String = String.Empty
                                        ' A null CVE_UNI yields an empty array rather than a
                                        ' filter. With no matching unit, the line keeps an empty
                                        ' unit text.
                                        Dim fFilaUnidad As DataRow() = If(IsDBNull(fDetalleRow("CVE_UNI")), New DataRow() {}, fMaeUniMed.Select("CVE_UNI=" & fDetalleRow("CVE_UNI")))
                                        If fFilaUnidad IsNot Nothing AndAlso fFilaUnidad.Length >= 1 Then
                                            fUnidadDetalle = fFilaUnidad(0)("DES_UNI").ToString.Trim

                                        End If

                                        Dim fDescripcionDetalle As String = String.Empty
                                        ' The line description is the provider name found by the
                                        ' line's CVE_CLPV in MAEPROVSE; a null or unmatched code
                                        ' leaves it empty.
                                        Dim fFilasDescripcion As DataRow() = If(IsDBNull(fDetalleRow("CVE_CLPV")), New DataRow() {}, fMaeProv.Select("CVE_PROV=" & fDetalleRow("CVE_CLPV")))
                                        If fFilasDescripcion IsNot Nothing AndAlso fFilasDescripcion.Length >= 1 Then
                                            fDescripcionDetalle = fFilasDescripcion(0)("NOMBRE").ToString.Trim

                                        End If
                                        Dim fDetalle As New CLS_OperacionDetalleInfo
                                        fDetalle.Cantidad = fDetalleRow("CANT")
                                        fDetalle.Unidades = fUnidadDetalle
                                        fDetalle.Identificacion = fDetalleRow("CVE_CLPV").ToString
                                        fDetalle.Descripcion = fDescripcionDetalle
                                        fDetalle.ValorUnitario = fDetalleRow("PREC")
                                        ' The line amount is taken from the movement row's own
                                        ' TOTALDOC column.
                                        fDetalle.Importe = fDetalleRow("TOTALDOC")
                                        fDetalle.Observaciones = fDetalleRow("REFER")
                                        .Detalle.Add(fDetalle)
                                    Next
                                    ' Only an operation with Id 0 is inserted; one returned by
                                    ' GetGenericSQLOperation with a nonzero Id gets no write from
                                    ' this method.
                                    If .Id = 0 Then oBaseDatoADP.Insert(fOperacionGenerica)
                                End With
                            End If
                        Next
                    Else

                        Throw New Exception("La carpeta de archivos de entrada del sistema no está configurada")
                    End If
                Else
                    Throw New Exception("Es necesario iniciar la sesión para poder realizar transacciones")
                End If
            Catch ex As Exception
                ' The message is echoed to the console and rethrown in a new exception, so callers
                ' receive only this prefixed text.
                Dim fMsgErr = $"Se encontro un problema con el importador : {ex.Message}"
                Console.WriteLine(fMsgErr)
                Throw New Exception(fMsgErr)
            End Try
        End Sub

        ''' <summary>
        ''' The header table is resolved the same way as in ImportDocuments, and the same
        ''' wrap-and-rethrow handling applies.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim oDbObj As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim fTableName As String = oDbObj.GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(fTableName) Then
                    Throw New Exception($"El libro maestro {BookName} no tiene un encabezado definido.")
                End If
                Dim finsql As New StringBuilder
                With finsql
                    ' The table name is quoted with single quotes doubled for this comparison
                    ' against sys.sql_logins, which picks 'TRUE' or 'FALSE'.
                    .AppendLine($"IF EXISTS (SELECT 1 FROM sys.sql_logins WHERE name = '{fTableName.Replace("'", "''")}') SELECT  'TRUE' ELSE  SELECT  'FALSE'")
                    .AppendLine($"SELECT * FROM {fTableName} ")
                    .AppendLine("order by id desc")
                    .AppendLine("SELECT [ID] FROM [ADMUSRC] ")
                End With
                ' All four statements go to the server as one batch on the system connection, and
                ' whatever ExecuteScalar returns is converted with CInt; a value that cannot
                ' convert lands in the Catch.
                Return CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(finsql.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString))

            Catch ex As Exception
                Dim fMsgErr = $"Se encontro un problema con el importador : {ex.Message}"
                Console.WriteLine(fMsgErr)
                Throw New Exception(fMsgErr)
            End Try
        End Function

#End Region

    End Class

End Namespace
