' Both classes turn every file in the configured input directory into an invoice operation and
' store it through Insert. CLS_XMLQRDAO reads .xml files into a DataSet. It takes series, payment
' and tax settings from the first row of a header table, and it uses the product catalog, loaded
' once per run, to choose which concept lines become detail rows. CLS_XmlCfdV22 deserializes each
' file into a cfdv2_2.Comprobante and copies its fields directly. In both classes each file is
' handled in its own Try, and the file is moved to a dated folder just before Insert, so a failing
' file is reported without stopping the rest.
Imports System.IO
Imports System.IO.File
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks


Namespace DataLayer.Interfaces

    Partial Public Class CLS_XMLQRDAO : Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Holds the same text as the "XMLQRCfg" literals passed to GetHeaderTableName and used in
        ''' the error messages below. Those calls use the literal, not this constant, so changing
        ''' BookName alone would not change which header table is read.
        ''' </summary>
        Public Const BookName As String = "XMLQRCfg"

        ''' <summary>
        ''' Runs one import pass over the input directory. Configuration errors, directory errors
        ''' and a failure in GetProductTable reach the outer Catch and end the pass. Any error
        ''' inside one file's handling is caught per file, and the loop goes on to the next file.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                ' A missing gSystemConfig or an empty InputDirectory throws. The outer Catch wraps
                ' that error, so the caller receives a message prefixed with "Error al procesar
                ' tabla de errores".
                If gSystemConfig IsNot Nothing Then

                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                        ' Set only once a file reaches the move step. The per-file Catch passes
                        ' its current value along, so for a failure before any successful file it
                        ' is still String.Empty; otherwise it holds the previous file's
                        ' destination folder.
                        Dim InputDir As String = String.Empty
                        ' GetFiles with only a path lists top-level files only. The dated
                        ' subfolders that processed files are moved into, below this same
                        ' directory, are therefore not read again on later passes.
                        Dim files() As String = Directory.GetFiles(gSystemConfig.InputDirectory)
                        If files IsNot Nothing Then

                            If files.Length > 0 Then

                                '*************************************************************************
                                'aki se obtienen los datos que se necesitan de los archivos para grabarlos
                                'en la tabla de instancias y documentos de nexoFacturas, y posteriormente
                                'mandarlos a timbrar en otra transaccion/proceso automatico
                                '*************************************************************************
                                Dim DatosCSV As String

                                'busca el catalogo de productos una ves solamente y lo deja en memoria
                                Dim ProductTable As DataTable = Me.GetProductTable
                                ' Reassigned for every concept line, from the ProductTable that
                                ' was loaded once before the loop.
                                Dim ProductRow As DataRow

                                ' Files are handled one at a time, in the order GetFiles returns
                                ' them, and each gets its own Try so one bad file does not stop
                                ' the others.
                                For Each tmp As String In files

                                    'proceso de los archivos
                                    DatosCSV = tmp

                                    ' finfo.Name, without the directory, is what gets recorded on
                                    ' the operation, names the moved file and is reported on
                                    ' error.
                                    Dim finfo As New FileInfo(DatosCSV)

                                    'se procesan archivos segun su extension
                                    Try

                                        ' The comparison ignores case, so ".XML" also qualifies.
                                        ' Files with any other extension are skipped without a
                                        ' message and stay in the input directory.
                                        If String.Compare(finfo.Extension, ".xml", True) = 0 Then
                                            Dim objectDocument As System.Data.DataSet
                                            objectDocument = New DataSet

                                            ' ReadXml infers a schema, turning each repeated
                                            ' element into a DataTable named after it. That is why
                                            ' the code below looks up tables by element name:
                                            ' Documento, Observacion, Observacion2, Totales,
                                            ' Receptor and Concepto.
                                            objectDocument.ReadXml(DatosCSV)
                                            If objectDocument IsNot Nothing Then
                                                If objectDocument.Tables.Count > 0 Then
                                                    ' The header table name comes through this object's
                                                    ' ConnectionString. The SELECT that follows runs on
                                                    ' [GLOBAL].CONFIG.SystemConnectionString instead.
                                                    Dim bMAESTRAImp As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

                                                    ' An empty result throws the "encabezado" exception
                                                    ' further down, which sends this file to the
                                                    ' per-file error handling.
                                                    Dim strTableHeader As String = bMAESTRAImp.GetHeaderTableName("XMLQRCfg")
                                                    Dim strLastFolio As String

                                                    'buscar el documento a actualizar
                                                    '----
                                                    Dim sSerieFolio As String
                                                    Dim dtInstance As DataTable
                                                    Dim Operacion As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo

                                                    If Not String.IsNullOrEmpty(strTableHeader) Then
                                                        ' Reads the whole header table, but only row 0 is
                                                        ' used afterwards, as the source of SERIE, TERMSID,
                                                        ' PAYMENTMETHODSAT, PAYMENTMETHOD, IVA1, BRANCHID
                                                        ' and IVA_RETENIDO.
                                                        dtInstance = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", strTableHeader), [GLOBAL].CONFIG.SystemConnectionString)

                                                        ' When the header table has no rows, nothing is
                                                        ' thrown and nothing is inserted, and the file stays
                                                        ' in the input directory to be tried again on the
                                                        ' next pass.
                                                        If dtInstance IsNot Nothing AndAlso dtInstance.Rows.Count > 0 Then

                                                            ' Row 0 of Documento must carry a non-null
                                                            ' NUMCONTROL, which becomes the control number.
                                                            ' Without it the "parseo" exception is thrown and
                                                            ' the file goes to error handling.
                                                            If objectDocument.Tables.Contains("Documento") AndAlso Not IsDBNull(objectDocument.Tables("Documento").Rows.Item(0).Item("NUMCONTROL")) Then

                                                                strLastFolio = objectDocument.Tables("Documento").Rows.Item(0).Item("NUMCONTROL").ToString.Trim

                                                                'obtener la serie y el siguiente Folio
                                                                sSerieFolio = dtInstance.Rows.Item(0).Item("SERIE").ToString.Trim

                                                                ' Looks up an existing operation by control number
                                                                ' and series. When none comes back, a fresh
                                                                ' CLS_InterfaseGenericOperationInfo is filled
                                                                ' instead, so the same assignments below apply in
                                                                ' both cases.
                                                                Operacion = Me.GetGenericSQLOperation(strLastFolio, sSerieFolio)
                                                                If Operacion Is Nothing Then
                                                                    Operacion = New CLS_InterfaseGenericOperationInfo
                                                                End If

                                                                With Operacion
                                                                    ' Both dates are the moment of import, not a date
                                                                    ' read from the file.
                                                                    .FechaFactura = Now
                                                                    .InvoiceDate = Now
                                                                    .CondicionesPago = dtInstance.Rows.Item(0).Item("TERMSID").ToString.Trim
                                                                    .FolioSerie = sSerieFolio
                                                                    .FormaPago = dtInstance.Rows.Item(0).Item("PAYMENTMETHODSAT").ToString.Trim
                                                                    ' Assigned without conversion, so PAYMENTMETHOD is
                                                                    ' stored in whatever form the header row holds it.
                                                                    .MetodoPago = dtInstance.Rows.Item(0).Item("PAYMENTMETHOD")
                                                                    .Moneda = "Peso Mexicano"
                                                                    .NumeroControl = strLastFolio

                                                                    If objectDocument.Tables.Contains("Observacion") AndAlso objectDocument.Tables.Item("Observacion").Rows.Count > 0 Then
                                                                        ' The first Observacion row supplies the first two
                                                                        ' comments and NOMINA. A file without an Observacion
                                                                        ' table leaves those three properties as they were
                                                                        ' on the operation.
                                                                        .Observaciones1 = objectDocument.Tables.Item("Observacion").Rows.Item(0).Item("P_COMENTARIO1").ToString.Trim
                                                                    End If

                                                                    If objectDocument.Tables.Contains("Observacion") AndAlso objectDocument.Tables.Item("Observacion").Rows.Count > 0 Then
                                                                        .Observaciones2 = objectDocument.Tables.Item("Observacion").Rows.Item(0).Item("COMENTARIO2").ToString.Trim
                                                                    End If

                                                                    If objectDocument.Tables.Contains("Observacion2") AndAlso objectDocument.Tables.Item("Observacion2").Rows.Count > 0 Then
                                                                        ' Joins provider and order with a colon. For
                                                                        ' example, PROVEEDOR "P01" and PEDIDO "778" give
                                                                        ' "P01:778".
                                                                        .Observaciones3 = objectDocument.Tables.Item("Observacion2").Rows.Item(0).Item("PROVEEDOR").ToString.Trim & ":" & objectDocument.Tables.Item("Observacion2").Rows.Item(0).Item("PEDIDO").ToString.Trim
                                                                    End If

                                                                    If objectDocument.Tables.Contains("Observacion") AndAlso objectDocument.Tables.Item("Observacion").Rows.Count > 0 Then
                                                                        ' Val reads leading numeric text and returns 0 for
                                                                        ' an empty string, so "00123" becomes 123 and ""
                                                                        ' becomes 0.
                                                                        .ExtraNumerico1 = Val(objectDocument.Tables.Item("Observacion").Rows.Item(0).Item("NOMINA").ToString.Trim)
                                                                    End If

                                                                    ' The exchange rate is fixed at 1, to match the
                                                                    ' fixed peso currency set above.
                                                                    .Paridad = Decimal.One

                                                                    If objectDocument.Tables.Contains("Totales") AndAlso objectDocument.Tables.Item("Totales").Rows.Count > 0 Then
                                                                        ' SUBTOTAL, TOTAL and TOTALIMPUESTO come from the
                                                                        ' first Totales row. Val uses "." as the decimal
                                                                        ' separator whatever the culture, and stops at the
                                                                        ' first other character, so "1500.75" gives 1500.75
                                                                        ' and "1,500.75" gives 1.
                                                                        .Subtotal = Val(objectDocument.Tables.Item("Totales").Rows.Item(0).Item("SUBTOTAL").ToString.Trim)
                                                                    End If

                                                                    If objectDocument.Tables.Contains("Totales") AndAlso objectDocument.Tables.Item("Totales").Rows.Count > 0 Then
                                                                        .TotalImporte = Val(objectDocument.Tables.Item("Totales").Rows.Item(0).Item("TOTAL").ToString.Trim)
                                                                    End If

                                                                    If Not IsDBNull(dtInstance.Rows.Item(0).Item("IVA1")) Then
                                                                        ' The tax rate comes from the header row's IVA1 and
                                                                        ' is left unchanged when that column is null. The
                                                                        ' tax amount below comes from the file.
                                                                        .TasaIva = dtInstance.Rows.Item(0).Item("IVA1")
                                                                    End If

                                                                    If objectDocument.Tables.Contains("Totales") AndAlso objectDocument.Tables.Item("Totales").Rows.Count > 0 Then
                                                                        .TotalIva = Val(objectDocument.Tables.Item("Totales").Rows.Item(0).Item("TOTALIMPUESTO").ToString.Trim)
                                                                    End If

                                                                    Dim TComBal As New CLS_TipoComprobanteBAL
                                                                    ' Every document from this importer is classed as an
                                                                    ' income voucher, and its description is then
                                                                    ' overwritten with "INGRESO".
                                                                    .TipoComprobante = TComBal.GetTipoComprobanteByClave("INGRESO")
                                                                    .TipoComprobante.Descripcion = "INGRESO"

                                                                    'buscar Sucurusal
                                                                    '---------
                                                                    Dim cSucBal As New CLS_SucursalBAL
                                                                    ' The branch comes from the header row's BRANCHID,
                                                                    ' and ExpedidoEn is set to this same branch below.
                                                                    .Sucursal = cSucBal.GetSucursal(dtInstance.Rows.Item(0).Item("BRANCHID"))

                                                                    'buscar la serie y si se desea asignar algun objeto de serie
                                                                    '---------
                                                                    Dim cSerieBal As New CLS_SerieBAL
                                                                    ' Resolves the series object from the series text
                                                                    ' taken from the header row, not from the file.
                                                                    .Serie = cSerieBal.GetSeriesBySerie(.FolioSerie)

                                                                    'recuperar CUSTVEND
                                                                    If objectDocument.Tables.Contains("Receptor") AndAlso objectDocument.Tables.Item("Receptor").Rows.Count > 0 Then
                                                                        ' Only the receiver's RFC is taken from the file;
                                                                        ' the other Receptor fields keep their existing
                                                                        ' values.
                                                                        .Receptor.Rfc = objectDocument.Tables.Item("Receptor").Rows.Item(0).Item("RFC").ToString.Trim
                                                                    End If

                                                                    'establecer la propiedad de Operaciones para que procese el contenido del Header
                                                                    .ExpedidoEn = .Sucursal
                                                                    ' Stores the bare file name with the operation. The
                                                                    ' same name is used for the moved copy.
                                                                    .FacturakFileNameTXT = finfo.Name

                                                                    'load detail
                                                                    .Detalle.Clear()

                                                                    ' Detalle was cleared just above, so only lines from
                                                                    ' this file remain, even when the operation came
                                                                    ' from GetGenericSQLOperation.
                                                                    If objectDocument.Tables.Contains("Concepto") AndAlso objectDocument.Tables.Item("Concepto").Rows.Count > 0 Then
                                                                        Dim Detalle As CLS_OperacionDetalleInfo
                                                                        ' Each Concepto row is looked up in the product
                                                                        ' catalog before anything else, including the ISH1
                                                                        ' lines, which use no product data.
                                                                        For Each r2AUCLI As DataRow In objectDocument.Tables.Item("Concepto").Rows

                                                                            'buscar el elemento en la tabla de productos
                                                                            '-----------------------------------------------------
                                                                            ProductRow = Me.GetProductRow(ProductTable, r2AUCLI.Item("NOARTICULO").ToString.Trim)

                                                                            ' Lines whose article code is "ISH1" in any letter
                                                                            ' case add to the ISH totals and never become detail
                                                                            ' lines.
                                                                            If String.Compare(r2AUCLI.Item("NOARTICULO").ToString.Trim, "ISH1", True) = 0 Then

                                                                                ' Adds to whatever ISHImporte already holds. For
                                                                                ' example, two ISH1 lines of 10.50 and 4.50 add 15
                                                                                ' in total.
                                                                                .ISHImporte += Val(r2AUCLI.Item("IMPORTE").ToString.Trim)
                                                                                ' Overwritten with the same header-row IVA_RETENIDO
                                                                                ' value for each ISH1 line.
                                                                                .ISHPorciento = Val(dtInstance.Rows.Item(0).Item("IVA_RETENIDO").ToString.Trim)

                                                                            Else


                                                                                ' A line is added when no catalog row matched, when
                                                                                ' IsServiceIncome is null, or when it equals 1. It
                                                                                ' is left out only when a matching row has some
                                                                                ' other IsServiceIncome value.
                                                                                If ProductRow Is Nothing OrElse IsDBNull(ProductRow.Item("IsServiceIncome")) OrElse ProductRow.Item("IsServiceIncome") = 1 Then
                                                                                    ''exportar solamente si existe su clave en los productos y si es de tipo servicio

                                                                                    Detalle = New CLS_OperacionDetalleInfo
                                                                                    Detalle.Identificacion = r2AUCLI.Item("NOARTICULO").ToString.Trim
                                                                                    ' Quantity, amount and unit value go through Val, so
                                                                                    ' empty text becomes 0 and "2.5" becomes 2.5.
                                                                                    Detalle.Cantidad = Val(r2AUCLI.Item("CANTIDAD").ToString.Trim)
                                                                                    Detalle.Descripcion = r2AUCLI.Item("DESCRIPCION").ToString.Trim
                                                                                    Detalle.Importe = Val(r2AUCLI.Item("IMPORTE").ToString.Trim)
                                                                                    Detalle.ValorUnitario = Val(r2AUCLI.Item("VALORUNITARIO").ToString.Trim)
                                                                                    .Detalle.Add(Detalle)
                                                                                End If

                                                                            End If

                                                                        Next
                                                                    End If

                                                                    '*** SIEMPRE DEBE IR AL FINAL

                                                                    'Mover el documento a procesado
                                                                    '------------------------------
                                                                    InputDir = String.Format("{0}\{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format$(Now, "yyyy-MM-dd"), sSerieFolio & "2")

                                                                    ' The destination is
                                                                    ' InputDirectory\yyyy-MM-dd\series followed by "2".
                                                                    ' For example, series "QR" gives a folder named
                                                                    ' "QR2" inside that day's folder, and the folder is
                                                                    ' created on first use.
                                                                    If Not System.IO.Directory.Exists(InputDir) Then

                                                                        System.IO.Directory.CreateDirectory(InputDir)

                                                                    End If


                                                                    ' Any file already in the destination with the same
                                                                    ' name is deleted first, because File.Move throws
                                                                    ' when the target exists.
                                                                    Dim fProccesed As String = IO.Path.Combine(InputDir, finfo.Name)
                                                                    If File.Exists(fProccesed) Then File.Delete(fProccesed)

                                                                    ' The move comes before Insert. If Insert fails, the
                                                                    ' per-file Catch runs after the file has already
                                                                    ' left the input directory.
                                                                    File.Move(DatosCSV, String.Format("{0}\{1}", mod_path_(InputDir), finfo.Name))

                                                                    'aqui se registra la operacion completa
                                                                    Me.Insert(Operacion)

                                                                End With
                                                            Else
                                                                ' Reached when the Documento table or its NUMCONTROL
                                                                ' is missing. The per-file Catch then handles it.
                                                                Throw New Exception("El resultado del parseo est  vacio, no se encontro el Detalle del documento")
                                                            End If
                                                        End If
                                                    Else
                                                        ' Thrown when GetHeaderTableName returns nothing for
                                                        ' "XMLQRCfg". The per-file Catch handles it, so the
                                                        ' remaining files are still tried.
                                                        Throw New Exception(String.Format("El encabezado de la tabla no ha sido definido en la configuracion maestra para la aplicacion: {0}", "XMLQRCfg"))
                                                    End If
                                                End If
                                            Else
                                                'si no existe el Documento del XML

                                            End If

                                        End If

                                        'end extension
                                    Catch ex As Exception
                                        ' The message names the file and carries the original
                                        ' error text. It is passed to SetNewMensaje after the two
                                        ' CoreException calls.
                                        Dim msgError = "Entrada: " & finfo.Name & ", Error en el proceso, Error: " & ex.Message
                                        ex = New CoreException(ex.Message, msgError)
                                        ' Receives the bare file name and the current InputDir,
                                        ' whose value depends on earlier files as noted where it
                                        ' is declared.
                                        CoreException.CoreException_MoverArchivosImportacion_AError(finfo.Name, InputDir)
                                        CoreException.CoreException_EnviarCorreoError("Entrada: " & finfo.Name, String.Empty)
                                        Call SetNewMensaje(msgError)
                                    End Try

                                Next
                            Else
                                'mensaje con el directorio y ningun archivo a procesar
                            End If
                        End If
                    Else
                        'mensaje debe de llenarse la configuracion con el directorio de donde tomara los archivos
                        Throw New Exception("Debe configurar para esta interfase el directorio donde se leeran los archivos")
                    End If
                Else
                    ' Reached only when gSystemConfig is Nothing. It is rethrown by the outer
                    ' Catch with the common prefix added.
                    Throw New Exception("No se pudo encontrar la configuración del sistema Facturak")
                End If
            Catch ex As Exception
                ' Writes the message to the console, then throws a new Exception carrying only
                ' that message text.
                Dim msgError = String.Format("Error al procesar tabla de errores: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try

        End Sub

        ''' <summary>
        ''' Finds the header table for "XMLQRCfg" and runs a four-statement batch against the system
        ''' connection. It returns that batch's scalar result as Int32.
        ''' </summary>
        Public Function GetDocumentId() As Int32
            'buscar el ultimo Control y la Series en la BD
            'es necesario obtener el hackid aki en la Interfase
            Try
                Dim ID As Int32
                Dim bMAESTRAI1 As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableHeader As String = bMAESTRAI1.GetHeaderTableName("XMLQRCfg")
                If Not String.IsNullOrEmpty(TableHeader) Then


                    Dim sql As New StringBuilder
                    ' @I2ID holds the largest ID in the header table. The later statements select
                    ' the header row with that ID, the ID itself as DOCUMENTID, and the Documento
                    ' row with the same ID.
                    sql.AppendLine(String.Format("DECLARE @I2ID INT = (SELECT MAX(ID) FROM {0} )", TableHeader))
                    sql.AppendLine(String.Format("SELECT * FROM {0} WHERE ID = @I2ID", TableHeader))
                    sql.AppendLine("SELECT @I2ID AS DOCUMENTID")
                    sql.AppendLine("SELECT * FROM Documento WHERE ID = @I2ID")

                    ' The scalar result of the batch is converted implicitly to Int32 on
                    ' assignment.
                    ID = SqlHelper.ExecuteScalar(sql.ToString(), [GLOBAL].CONFIG.SystemConnectionString)
                    Return ID
                Else
                    ' Thrown inside the Try, so the caller receives it wrapped by the Catch below
                    ' with the common prefix.
                    Throw New Exception(String.Format("No hay definido encabezado y detalle para la tabla: {0}, en el archivo de configuración XML", "XMLQRCfg"))
                End If
            Catch ex As Exception
                Dim msgError = String.Format("Error al procesar tabla de errores: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try

        End Function

        ''' <summary>
        ''' retorna la tabla completa de Productos para que pueda se rfiltrada desde
        ''' un cilo for para comparar contra que el elemento exista
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetProductTable() As DataTable
            ' ImportDocuments calls this once per pass, before the file loop. Every product row is
            ' then held in memory and filtered per concept line through GetProductRow.
            Try
                Dim bMAESTRAI1 As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableHeader As String = bMAESTRAI1.GetHeaderTableName("Productos")

                ' The table name is wrapped in brackets, so names containing spaces are still
                ' valid in the SELECT.
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}]", TableHeader), [GLOBAL].CONFIG.SystemConnectionString)

            Catch ex As Exception
                Dim msgError = String.Format("Error al procesar tabla de errores: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End Function

        ''' <summary>
        ''' retorna la fila de la tabala Producto
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetProductRow(ProductTable As DataTable, DesiredCode As String) As DataRow
            'busca el elemento en la tabla de productos
            '-----------------------------------------------------
            Dim Row As DataRow = Nothing
            ' Returns Nothing when the table is Nothing, when the code is empty or when no row
            ' matches. ImportDocuments treats Nothing as allowing the line to be imported.
            Try


                If ProductTable IsNot Nothing AndAlso Not String.IsNullOrEmpty(DesiredCode) Then
                    ' Only rows with ISOPTIONAL = 1 can match. Single quotes in the code are
                    ' doubled for the filter expression, so O'NEIL is searched as 'O''NEIL'.
                    Dim lines() As DataRow = ProductTable.Select(String.Format("ISOPTIONAL = 1 AND ITEMCODE = '{0}'", DesiredCode.Replace("'", "''")), String.Empty, DataViewRowState.CurrentRows)
                    If lines IsNot Nothing Then
                        If lines.Length > 0 Then
                            ' When several rows match, the first one Select returns is used.
                            Row = lines(0)
                        Else
                            'si no encuentra ni un elemento en la tabla de productos entonces no se debe importar este concepto
                        End If
                    End If
                Else
                    'no podemos buscar sobre una tabla vacia
                End If

                Return Row

            Catch ex As Exception
                Dim msgError = String.Format("Error al procesar tabla de errores: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try

        End Function

    End Class


    Partial Public Class CLS_XmlCfdV22 : Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Empty, unlike the constant of the same name in CLS_XMLQRDAO; nothing in this class reads
        ''' it.
        ''' </summary>
        Public Const BookName As String = ""


        ''' <summary>
        ''' Follows the same loop, per-file error handling and move-then-Insert order as
        ''' CLS_XMLQRDAO.ImportDocuments. The differences are that it has no extension filter and no
        ''' product catalog, and that each file is deserialized into a cfdv2_2.Comprobante.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then

                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                        Dim InputDir As String = String.Empty
                        ' Every top-level file is tried regardless of extension. A file that
                        ' cannot be deserialized fails inside the per-file Try.
                        Dim files() As String = Directory.GetFiles(gSystemConfig.InputDirectory)
                        If files IsNot Nothing Then

                            If files.Length > 0 Then

                                For Each partXml As String In files

                                    Dim objectDocument As cfdv2_2.Comprobante

                                    Dim fdoc As New FileInfo(partXml)
                                    Dim sSerieFolio As String
                                    Dim objetcsr As String = String.Empty

                                    Try
                                        ' The file is read through CLS_Xml.GetXMLString and then
                                        ' deserialized. Any exception from either step sends this
                                        ' file to the Catch below.
                                        objectDocument = cfdv2_2.Comprobante.Deserialize(CLS_Xml.GetXMLString(partXml, objetcsr))

                                        If objectDocument IsNot Nothing Then
                                            Dim strLastFolio = objectDocument.folio
                                            ' A missing serie becomes an empty string. The trimmed
                                            ' value is used for the lookup, while the untrimmed
                                            ' value is stored in FolioSerie and used in the folder
                                            ' name.
                                            sSerieFolio = CStr(IIf(objectDocument.serie Is Nothing, String.Empty, objectDocument.serie))
                                            '----
                                            Dim Operacion As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo = Me.GetGenericSQLOperation(strLastFolio, sSerieFolio.Trim)
                                            ' As in the other importer, an operation found by
                                            ' folio and series is updated in place; otherwise a
                                            ' new one is filled.
                                            If Operacion Is Nothing Then
                                                Operacion = New CLS_InterfaseGenericOperationInfo
                                            End If

                                            With Operacion
                                                .FechaFactura = Now
                                                .InvoiceDate = Now
                                                .CondicionesPago = String.Empty
                                                .FolioSerie = sSerieFolio
                                                ' Payment form, issuer RFC, payment method and
                                                ' account number are copied from the document as
                                                ' they are. CondicionesPago is cleared.
                                                .FormaPago = objectDocument.formaDePago
                                                .RfcEmisor = objectDocument.Emisor.rfc
                                                .esEditable = True
                                                .MetodoPago = objectDocument.metodoDePago
                                                .Moneda = "Peso Mexicano"
                                                If objectDocument.TipoCambio IsNot Nothing Then
                                                    ' When TipoCambio is absent, Paridad keeps the value
                                                    ' the operation already had.
                                                    .Paridad = CDec(objectDocument.TipoCambio)
                                                End If
                                                .NumeroControl = strLastFolio

                                                .NumCtaPago = objectDocument.NumCtaPago

                                                ' Only the first transfer tax is read. It sets
                                                ' TasaIva and TotalIva and adds one CLS_ImpuestoInfo
                                                ' holding the same rate and amount.
                                                If objectDocument.Impuestos IsNot Nothing AndAlso objectDocument.Impuestos.Traslados IsNot Nothing AndAlso objectDocument.Impuestos.Traslados.Count > 0 Then
                                                    Dim trasl As cfdv2_2.ComprobanteImpuestosTraslado = objectDocument.Impuestos.Traslados(0)
                                                    If trasl IsNot Nothing Then
                                                        Dim InfoImpuesto As New CLS_ImpuestoInfo
                                                        .TasaIva = trasl.tasa
                                                        ' Val parses the tax amount text: "16.00" gives 16
                                                        ' and an empty string gives 0.
                                                        .TotalIva = CDec(Val(trasl.importe))
                                                        InfoImpuesto.Importe = trasl.importe
                                                        InfoImpuesto.Tasa = trasl.tasa
                                                        .Impuestos.Add(InfoImpuesto)
                                                    End If
                                                End If

                                                ' Only the first retention is read. The stored
                                                ' total is the document total, which is already net
                                                ' of the retention.
                                                If objectDocument.Impuestos IsNot Nothing AndAlso objectDocument.Impuestos.Retenciones IsNot Nothing AndAlso objectDocument.Impuestos.Retenciones.Count > 0 Then
                                                    Dim iret As cfdv2_2.ComprobanteImpuestosRetencion = objectDocument.Impuestos.Retenciones(0)
                                                    If iret IsNot Nothing Then
                                                        ' Val turns a missing or empty amount into 0.
                                                        .IvaRetenido = CDec(Val(iret.importe))
                                                    End If
                                                End If

                                                ' An absent discount parses as 0 through Val. The
                                                ' total is assigned without Val.
                                                .Subtotal = CDec(Val(objectDocument.subTotal))
                                                .DescuentoImporte = CDec(Val(objectDocument.descuento))
                                                .TotalImporte = objectDocument.total
                                                .esEditable = False
                                                Dim TComBal As New CLS_TipoComprobanteBAL
                                                ' Each type maps to a fixed id and a description:
                                                ' ingreso to 1 "INGRESO", egreso to 2 "NOTA DE
                                                ' CREDITO", traslado to 3 with the description
                                                ' "INGRESO", and any other value to 1 "INGRESO".
                                                Select Case objectDocument.tipoDeComprobante
                                                    Case cfdv2_2.ComprobanteTipoDeComprobante.ingreso
                                                        .TipoComprobante = TComBal.GetTipoComprobante(1)
                                                        .TipoComprobante.Descripcion = "INGRESO"
                                                    Case cfdv2_2.ComprobanteTipoDeComprobante.egreso
                                                        .TipoComprobante = TComBal.GetTipoComprobante(2)
                                                        .TipoComprobante.Descripcion = "NOTA DE CREDITO"
                                                    Case cfdv2_2.ComprobanteTipoDeComprobante.traslado
                                                        .TipoComprobante = TComBal.GetTipoComprobante(3)
                                                        .TipoComprobante.Descripcion = "INGRESO"
                                                    Case Else
                                                        .TipoComprobante = TComBal.GetTipoComprobante(1)
                                                        .TipoComprobante.Descripcion = "INGRESO"
                                                End Select
                                                'buscar Sucurusal
                                                '---------
                                                Dim cSucBal As New CLS_SucursalBAL
                                                ' The branch is always id 1 here, rather than coming
                                                ' from a configuration row as in the other importer.
                                                ' ExpedidoEn is set to it below.
                                                .Sucursal = cSucBal.GetSucursal(1)

                                                'buscar la serie y si se desea asignar algun objeto de serie
                                                '---------
                                                Dim cSerieBal As New CLS_SerieBAL
                                                ' Resolves the series object from the series read
                                                ' from the document.
                                                .Serie = cSerieBal.GetSeriesBySerie(.FolioSerie)
                                                ' Receiver RFC, name and full address are copied
                                                ' field by field from the document's Receptor and
                                                ' its Domicilio.
                                                .Receptor.Rfc = objectDocument.Receptor.rfc
                                                .Receptor.RazonSocial = objectDocument.Receptor.nombre
                                                .Receptor.DomicilioFical.Calle = objectDocument.Receptor.Domicilio.calle
                                                ' The postal code is copied as text, so leading
                                                ' zeros are kept: "01234" is stored as "01234".
                                                .Receptor.DomicilioFical.CodigoPostal = objectDocument.Receptor.Domicilio.codigoPostal
                                                .Receptor.DomicilioFical.Colonia = objectDocument.Receptor.Domicilio.colonia
                                                .Receptor.DomicilioFical.Estado = objectDocument.Receptor.Domicilio.estado
                                                .Receptor.DomicilioFical.Localidad = objectDocument.Receptor.Domicilio.localidad
                                                .Receptor.DomicilioFical.Municipio = objectDocument.Receptor.Domicilio.municipio
                                                .Receptor.DomicilioFical.noExterior = objectDocument.Receptor.Domicilio.noExterior
                                                .Receptor.DomicilioFical.noInterior = objectDocument.Receptor.Domicilio.noInterior
                                                .Receptor.DomicilioFical.Pais = objectDocument.Receptor.Domicilio.pais

                                                ' Searches existing clients by the receiver RFC to
                                                ' get an email address.
                                                Dim clienes = New Client().FindBy(New CLS_ClientInfo With {.RFC = objectDocument.Receptor.rfc})

                                                ' The email of the first match is used. When there
                                                ' is no match, Receptor.Email keeps its earlier
                                                ' value.
                                                If clienes IsNot Nothing AndAlso clienes.Count > 0 Then
                                                    .Receptor.Email = clienes(0).Email
                                                End If


                                                'establecer la propiedad de Operaciones para que procese el contenido del Header

                                                .ExpedidoEn = .Sucursal
                                                ' The bare file name is recorded here, while the
                                                ' error path below reports the full path.
                                                .FacturakFileNameTXT = fdoc.Name

                                                'load detail
                                                .Detalle.Clear()
                                                Dim Concepto As cfdv2_2.ComprobanteConcepto
                                                Dim Detalle As CLS_OperacionDetalleInfo
                                                ' With no concepts the loop runs zero times, and the
                                                ' operation is inserted with an empty detail list.
                                                For c As Integer = 0 To objectDocument.Conceptos.Count - 1

                                                    Concepto = objectDocument.Conceptos(c)

                                                    Detalle = New CLS_OperacionDetalleInfo
                                                    Detalle.Cantidad = Concepto.cantidad
                                                    ' A blank or whitespace-only unit becomes "SER". Any
                                                    ' other unit is kept untrimmed, so " PZA" stays "
                                                    ' PZA".
                                                    Detalle.Unidades = CStr(IIf(Concepto.unidad.Trim = String.Empty, "SER", Concepto.unidad))
                                                    Detalle.Descripcion = Concepto.descripcion
                                                    Detalle.Importe = Concepto.importe
                                                    Detalle.ValorUnitario = Concepto.valorUnitario

                                                    .Detalle.Add(Detalle)

                                                Next

                                                '*** SIEMPRE DEBE IR AL FINAL

                                                'Mover el documento a procesado
                                                '------------------------------
                                                InputDir = String.Format("{0}\{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format$(Now, "yyyy-MM-dd"), sSerieFolio & "2")

                                                ' The destination folder is built as
                                                ' InputDirectory\yyyy-MM-dd\series followed by "2",
                                                ' the same rule as in CLS_XMLQRDAO, and is created
                                                ' when missing.
                                                If Not System.IO.Directory.Exists(InputDir) Then

                                                    System.IO.Directory.CreateDirectory(InputDir)

                                                End If


                                                Dim fProccesed As String = IO.Path.Combine(InputDir, fdoc.Name)
                                                If File.Exists(fProccesed) Then File.Delete(fProccesed)

                                                ' Any existing file of the same name was deleted
                                                ' just before, so the move does not collide. Insert
                                                ' runs only after the move succeeds.
                                                File.Move(partXml, String.Format("{0}\{1}", mod_path_(InputDir), fdoc.Name))

                                                'aqui se registra la operacion completa
                                                Me.Insert(Operacion)

                                            End With
                                        End If
                                    Catch ex As Exception
                                        ' Unlike the other importer, the error message and both
                                        ' CoreException calls receive the full path partXml, not
                                        ' just the file name.
                                        Dim msgError = "Entrada: " & partXml & ", Error en el proceso, Error: " & ex.Message
                                        ex = New CoreException(ex.Message, msgError)
                                        CoreException.CoreException_MoverArchivosImportacion_AError(partXml, InputDir)
                                        CoreException.CoreException_EnviarCorreoError("Entrada: " & partXml, String.Empty)
                                        Call SetNewMensaje(msgError)
                                    End Try

                                Next

                            Else
                                'mensaje con el directorio y ningun archivo a procesar
                            End If
                        End If
                    Else
                        'mensaje debe de llenarse la configuracion con el directorio de donde tomara los archivos
                        Throw New Exception("Debe configurar para esta interfase el directorio donde se leeran los archivos")
                    End If
                Else
                    Throw New Exception("No se pudo encontrar la configuración del sistema Facturak")
                End If
            Catch ex As Exception
                ' Wraps the error with the common prefix and, unlike the other importer, writes
                ' nothing to the console.
                Throw New Exception(String.Format("Error al procesar tabla de errores: {0}", ex.Message))
            End Try

        End Sub

    End Class


End Namespace
