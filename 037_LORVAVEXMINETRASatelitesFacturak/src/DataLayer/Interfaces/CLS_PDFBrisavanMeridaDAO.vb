' Imports invoice PDFs from the configured input directory. Each PDF's first page is converted to
' a text file, and its lines are read into an array. A mix of fixed row/column positions and label
' searches (PointOfStringInText plus the GetMapped helpers) then fills an invoice entity with
' totals, taxes, receiver data and detail lines. Payment terms, series and branch come from the
' first row with num_doc > 0 of the book's header table. After parsing, the PDF is moved to a
' month/series folder, the text file is deleted and the entity goes to Insert. Errors for one file
' are caught inside the loop, so the next file still runs.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.IO
Imports ExpertPdf
Imports LORVAVEX.EVRERA
Imports System.Data.SqlClient.SqlParameter
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.ProcFunciones
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer.Interfaces
    Public Class CLS_PDFBrisavanMeridaDAO
        Inherits CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' Key passed to CLS_MAESTRA.GetHeaderTableName by both ImportDocuments and GetDocumentId
        ''' to resolve the header table, and quoted in their error messages.
        ''' </summary>
        Public Const BookName As String = "BrisavanMeridaCfg"

        ''' <summary>
        ''' Inicializa una nueva instancia de esta clase con las opciones de conexión a la base de datos
        ''' definidas en el servidor.
        ''' </summary>
        ''' <remarks>La clase se inicializará haciendo uso de las opciones de conexión definidas para el servidor local.</remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Inicializa una nueva instancia de esta clase con las opciones de conexión a la base de datos indicadas.
        ''' </summary>
        ''' <param name="SQLConnString">Cadena de conexión a la base de datos.</param>
        ''' <remarks>La clase se inicializará haciendo uso de las opciones de conexión definidas para SQLConnString.</remarks>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Proceso de Importación de Interfase
        ''' </summary>
        Public Sub ImportDocuments()
            ' These per-file values are declared outside the file loop and reset at the top of
            ' each pass. mDomicilio is built by appending characters, so without that reset one
            ' file's address would run into the next.
            Dim mConceptoPesca As String, mName As String, mDomicilio As String, mCP As String, mEstado As String
            ' True until the first detail line with both amounts non-zero has been seen. It is
            ' reset per file just before the detail loop.
            Dim mPesca As Boolean = True
            Try
                ' A missing configuration or input directory throws here. The outer Catch then
                ' rethrows it with the method name prefixed, so the caller sees the failure
                ' instead of an empty run.
                If (Not gSystemConfig Is Nothing) Then
                    If (Not String.IsNullOrEmpty(gSystemConfig.InputDirectory)) Then
                        Dim strOutputDirectory As String = ""
                        ' With a three-letter extension, the Windows search pattern also matches
                        ' longer extensions that start with "pdf". The exact, case-insensitive
                        ' extension check further down filters those out.
                        Dim InputDir() As String = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.pdf")

                        ' An empty directory yields an empty array, so the method returns without
                        ' doing anything.
                        If (Not InputDir Is Nothing AndAlso InputDir.Length > 0) Then
                            For Each strFileNname As String In InputDir
                                Dim oFile As New FileInfo(strFileNname)
                                ' Declared outside the Try so the per-file Catch can close a
                                ' reader that was still open when the error occurred.
                                Dim mFile As StreamReader = Nothing, mFile2 As StreamReader = Nothing
                                Try
                                    '***************************************************************************************************
                                    '** Inicio de las rutinas de importación del fichero
                                    '***************************************************************************************************
                                    If (String.Compare(oFile.Extension, ".pdf", True) = 0) Then
                                        ' Holds the PDF path only until the conversion call below
                                        ' replaces it with the path of the generated .txt file.
                                        ' The PDF itself is still reached through strFileNname.
                                        Dim mFileToRead As String = oFile.FullName
                                        Dim mFileCompleted As String = Replace(oFile.FullName, oFile.Extension, ".cpo")

                                        mConceptoPesca = ""
                                        mName = ""
                                        mDomicilio = ""
                                        mCP = ""
                                        mEstado = ""

                                        '************************************************************************
                                        '* CORE: Se convierte el PDF a Texto
                                        '************************************************************************
                                        mFileToRead = ConvertPdfToText(mFileToRead)

                                        ' The text file is expected to exist after conversion. If
                                        ' it does not, the Else branch throws and the file goes
                                        ' through the error path in the Catch.
                                        If (File.Exists(mFileToRead)) Then
                                            ' UTF-8 matches the default encoding of the
                                            ' StreamWriter used in ConvertPdfToText.
                                            mFile = New StreamReader(mFileToRead, System.Text.Encoding.UTF8)
                                            If (Not mFile Is Nothing) Then
                                                Dim data As String()

                                                Dim mdataArray As New ArrayList
                                                Dim subData As String = ""

                                                If (Not subData Is Nothing) Then
                                                    ' Peek returns -1 at end of stream, so every line of
                                                    ' the text file ends up in mdataArray.
                                                    While Not mFile.Peek() < 0
                                                        mdataArray.Add(mFile.ReadLine())
                                                    End While
                                                    ' The reader is closed before parsing so the text
                                                    ' file can be deleted once the import succeeds.
                                                    mFile.Close()

                                                    ' data is zero-based by row: data(6) is the seventh
                                                    ' non-blank line of the converted page. Column
                                                    ' positions passed to Mid elsewhere are one-based.
                                                    data = mdataArray.ToArray(GetType(String))

                                                    '************************************************************************
                                                    '* CORE: Obtiene de la BD la configuración de numero de document y serie
                                                    '************************************************************************
                                                    Dim BookMaestra As New CLS_MAESTRA
                                                    BookMaestra.ConnectionString = ConnectionString
                                                    ' An empty table name raises the exception in the
                                                    ' matching Else. A found table with no row where
                                                    ' num_doc > 0 raises nothing: the file is then left
                                                    ' in the input directory and its .txt file is not
                                                    ' deleted.
                                                    Dim tablename As String = BookMaestra.GetHeaderTableName(BookName)

                                                    If (Not String.IsNullOrEmpty(tablename)) Then
                                                        Dim strSQL As String = String.Format("select top 1 * from {0} where num_doc > 0;", tablename)
                                                        ' The table name is looked up through this
                                                        ' instance's ConnectionString, but the configuration
                                                        ' row is read through
                                                        ' PROCNASA.GLOBAL.CONFIG.SystemConnectionString.
                                                        Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(strSQL, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)

                                                        If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                                                            ' The series feeds FolioSerie, the Serie lookup and
                                                            ' the output subfolder name.
                                                            Dim mSerie As String = dt.Rows(0)("Serie").ToString.Trim

                                                            Dim EntidadConfiguradaParaInterface As New CLS_InterfaseGenericOperationInfo
                                                            With EntidadConfiguradaParaInterface
                                                                ' Both dates are the import time; no date is read
                                                                ' from the PDF for these fields.
                                                                .FechaFactura = Now
                                                                .InvoiceDate = Now
                                                                .CondicionesPago = dt.Rows(0)("CondicionesPago").ToString.Trim
                                                                .FolioSerie = mSerie
                                                                .FormaPago = dt.Rows(0)("FormaPago").ToString.Trim
                                                                ' CStr fails on a DBNull value, which sends the file
                                                                ' to the error path. MetodoPago may be replaced
                                                                ' after the detail lines are read.
                                                                .MetodoPago = CStr(dt.Rows(0)("MetodoPago"))
                                                                .Moneda = "MXN"

                                                                ' Example: columns 50-79 of row 6 read "ORD-77" and
                                                                ' the text file is "0045.txt". Val("0045") gives 45,
                                                                ' so NumeroControl becomes "ORD-77/45". A file name
                                                                ' with no leading digits contributes "0". A page
                                                                ' with fewer than seven lines makes the row index
                                                                ' fail, and the file goes to the error path.
                                                                .NumeroControl = String.Format("{0}/{1}", GetMappedStringValue(data, 6, 50, 30), Val(System.IO.Path.GetFileNameWithoutExtension(mFileToRead)).ToString)
                                                                .NumeroOrden = GetMappedStringValue(data, 6, 50, 30)

                                                                ' PointOfStringInText returns the first row that
                                                                ' contains the label, with Col at the label's last
                                                                ' occurrence on that row. If the label is absent,
                                                                ' Found is False and Row and Col are 0.
                                                                Dim Point1 As Point = PointOfStringInText(data, "Fecha de Hoy:")

                                                                ' IIf evaluates both branches, so the helper runs
                                                                ' even when the label is missing; Row 0, Col 0 then
                                                                ' reads the first line, and the result is discarded.
                                                                ' Because the read starts at the label itself, the
                                                                ' 25 characters include "Fecha de Hoy:".
                                                                .Observaciones3 = IIf(Point1.Found, GetMappedStringValue(data, Point1.Row, Point1.Col, 25), "")

                                                                Point1 = PointOfStringInText(data, "Huesped:")

                                                                .Observaciones4 = IIf(Point1.Found, GetMappedStringValue(data, Point1.Row, Point1.Col, 50), "")

                                                                If Not IsDBNull(dt.Rows(0)("Paridad")) Then .Paridad = CDec(dt.Rows(0)("Paridad"))

                                                                Point1 = PointOfStringInText(data, "Sub Total:")
                                                                ' Example: "Sub Total:    1,234.50" reads the text
                                                                ' after the label as "    1,234.50". Commas are
                                                                ' removed and Val skips spaces, giving 1234.5. A
                                                                ' missing label gives 0.
                                                                .Subtotal = IIf(Point1.Found, GetMappedDecimalValue(data, Point1.Row, Point1.Col + Len("Sub Total:"), 50), 0)

                                                                Point1 = PointOfStringInText(data, "ISH ")
                                                                ' Exactly one character after "ISH " is read as the
                                                                ' rate, so the text must hold a single-digit rate
                                                                ' there. For "ISH 3%   150.00", the rate is "3" and
                                                                ' the amount read from four columns further on is "
                                                                ' 150.00", giving 150.
                                                                .ISHPorciento = IIf(Point1.Found, GetMappedDecimalValue(data, Point1.Row, Point1.Col + Len("ISH "), 1), 0)
                                                                Point1 = PointOfStringInText(data, "ISH ")
                                                                .ISHImporte = IIf(Point1.Found, GetMappedDecimalValue(data, Point1.Row, Point1.Col + Len("ISH ") + 4, 50), 0)

                                                                Point1 = PointOfStringInText(data, "IVA ")
                                                                ' Two characters after "IVA " are read as the rate,
                                                                ' and the amount starts four columns later. For "IVA
                                                                ' 16%  2,400.00", the rate is 16 and the amount is
                                                                ' 2400. For "IVA 8%", Val stops at "%" and gives 8.
                                                                .TasaIva = IIf(Point1.Found, GetMappedDecimalValue(data, Point1.Row, Point1.Col + Len("IVA "), 2), 0)
                                                                Point1 = PointOfStringInText(data, "IVA ")
                                                                .TotalIva = IIf(Point1.Found, GetMappedDecimalValue(data, Point1.Row, Point1.Col + Len("IVA ") + 4, 50), 0)

                                                                Point1 = PointOfStringInText(data, "TOTAL:")
                                                                ' InStrRev compares case-sensitively by default, so
                                                                ' "Sub Total:" does not match this "TOTAL:" search.
                                                                .TotalImporte = IIf(Point1.Found, GetMappedDecimalValue(data, Point1.Row, Point1.Col + Len("TOTAL:"), 50), 0)

                                                                Dim mTipoComprobante As New CLS_TipoComprobanteBAL
                                                                ' The lookup must return an object, because its
                                                                ' Descripcion is assigned on the next line. A
                                                                ' Nothing result sends the file to the error path.
                                                                .TipoComprobante = mTipoComprobante.GetTipoComprobanteByClave("F")
                                                                .TipoComprobante.Descripcion = "F"

                                                                Dim mSucursal As New BusinessLayer.CLS_SucursalBAL
                                                                ' The same branch object is reused as ExpedidoEn
                                                                ' further down.
                                                                .Sucursal = mSucursal.GetSucursal(CInt(dt.Rows(0)("SucursalId")))

                                                                Dim mSerieObj As New BusinessLayer.CLS_SerieBAL
                                                                .Serie = mSerieObj.GetSeriesBySerie(.FolioSerie)

                                                                ' Two page layouts are handled. When "DESCRIPTION"
                                                                ' appears, the receiver block ends on the line above
                                                                ' it and the RFC is on the line below it. Otherwise
                                                                ' "Conceptos" is the anchor: the RFC is one line
                                                                ' above it and the address ends two lines above it.
                                                                Point1 = PointOfStringInText(data, "DESCRIPTION")

                                                                If (Point1.Found) Then
                                                                    Point1 = PointOfStringInText(data, "DESCRIPTION")

                                                                    ' The RFC is read from columns 5-54 of the row right
                                                                    ' after "DESCRIPTION".
                                                                    .Receptor.Rfc = IIf(Point1.Found, GetMappedStringValue(data, Point1.Row + 1, 5, 50).Trim, "")
                                                                    Point1 = PointOfStringInText(data, "SA DE CV")
                                                                    ' The name is columns 1-50 of row 8. When "SA DE CV"
                                                                    ' is first found on row 9, the first Col+8
                                                                    ' characters of row 9, which reach past the end of
                                                                    ' that text, are appended. Both parts are trimmed
                                                                    ' and joined with no separator.
                                                                    mName = GetMappedStringValue(data, 8, 1, 50) & IIf(Point1.Found And Point1.Row = 9, GetMappedStringValue(data, 9, 1, Point1.Col + Len("SA DE CV")), "")
                                                                    Dim Point2 As Point = PointOfStringInText(data, "DESCRIPTION")
                                                                    ' Mid starting at Length-5 for 6 characters takes
                                                                    ' the last six characters of the line. For a line
                                                                    ' ending "ABC 12345", that is " 12345", trimmed to
                                                                    ' "12345".
                                                                    mCP = IIf(Point2.Found, GetMappedStringValue(data, Point2.Row - 1, data(Point2.Row - 1).Length() - 5, 6).Trim, .Receptor.DomicilioFical.CodigoPostal)

                                                                    Point2 = PointOfStringInText(data, "DESCRIPTION")
                                                                    ' For the same line ending "ABC 12345", the three
                                                                    ' characters starting at Length-8 are "ABC".
                                                                    mEstado = IIf(Point2.Found, GetMappedStringValue(data, Point2.Row - 1, data(Point2.Row - 1).Length() - 8, 3).Trim, "")

                                                                    ' Point1 now holds the "SA DE CV" position from the
                                                                    ' name lookup. The address starts just after that
                                                                    ' text, or at column 1 of row 9 when the text was
                                                                    ' missing or was on row 8. Example: a match at row
                                                                    ' 9, column 20 starts the address at row 9, column
                                                                    ' 28.
                                                                    Point1.Col = IIf(Not Point1.Found Or Point1.Row = 8, 1, Point1.Col + Len("SA DE CV"))
                                                                    ' The test above reads Point1.Row before the line
                                                                    ' below reassigns it, so the two lines must
                                                                    ' stay in this order.
                                                                    Point1.Row = IIf(Not Point1.Found Or Point1.Row = 8, 9, Point1.Row)
                                                                    ' The address runs from the start point to the end
                                                                    ' of each row, through the row above "DESCRIPTION",
                                                                    ' with a space added after each row. Resetting Col
                                                                    ' makes every row after the first start at column 1.
                                                                    For i = Point1.Row To Point2.Row - 1
                                                                        For k = Point1.Col To data(i).Length
                                                                            mDomicilio = mDomicilio & Mid(data(i), k, 1)
                                                                        Next
                                                                        Point1.Col = 1
                                                                        mDomicilio = mDomicilio & " "
                                                                    Next

                                                                    ' The last row of the address ends with the state
                                                                    ' and postal code, read separately above, and "ABC
                                                                    ' 12345" is 9 characters long; cutting 9 characters
                                                                    ' removes that tail. A trimmed address shorter than
                                                                    ' 9 characters gives Mid a negative length, which
                                                                    ' throws and sends the file to the error path.
                                                                    mDomicilio = Mid(mDomicilio.Trim, 1, Len(mDomicilio.Trim) - 9)

                                                                    .Receptor.RazonSocial = mName
                                                                    .Receptor.NombreComercial = mName
                                                                    .Receptor.DomicilioFical.Calle = mDomicilio.Trim
                                                                    .Receptor.DomicilioFical.Estado = mEstado
                                                                    .Receptor.DomicilioFical.CodigoPostal = mCP
                                                                    .Receptor.DomicilioFical.Pais = "México"
                                                                Else
                                                                    ' Layout without "DESCRIPTION": the RFC comes from
                                                                    ' the row above "Conceptos".
                                                                    Point1 = PointOfStringInText(data, "Conceptos")

                                                                    .Receptor.Rfc = IIf(Point1.Found, GetMappedStringValue(data, Point1.Row - 1, 5, 50).Trim, "")
                                                                    Point1 = PointOfStringInText(data, "SA DE CV")
                                                                    mName = GetMappedStringValue(data, 8, 1, 50) & IIf(Point1.Found And Point1.Row = 9, GetMappedStringValue(data, 9, 1, Point1.Col + Len("SA DE CV")), "")
                                                                    Dim Point2 As Point = PointOfStringInText(data, "Conceptos")
                                                                    ' Here the postal code and state line is two rows
                                                                    ' above "Conceptos". IIf evaluates data(Point2.Row -
                                                                    ' 2) even when the label is missing. With Row 0 that
                                                                    ' index is -2, which throws, so a page with neither
                                                                    ' anchor always ends in the error path.
                                                                    mCP = IIf(Point2.Found, GetMappedStringValue(data, Point2.Row - 2, data(Point2.Row - 2).Length() - 5, 6).Trim, .Receptor.DomicilioFical.CodigoPostal)

                                                                    Point2 = PointOfStringInText(data, "Conceptos")
                                                                    mEstado = IIf(Point2.Found, GetMappedStringValue(data, Point2.Row - 2, data(Point2.Row - 2).Length() - 8, 3).Trim, "")

                                                                    Point1.Col = IIf(Not Point1.Found Or Point1.Row = 8, 1, Point1.Col + Len("SA DE CV"))
                                                                    Point1.Row = IIf(Not Point1.Found Or Point1.Row = 8, 9, Point1.Row)
                                                                    ' The address rows stop two lines above "Conceptos",
                                                                    ' matching the postal code line read above. The
                                                                    ' 9-character tail is then cut as in the other
                                                                    ' layout.
                                                                    For i = Point1.Row To Point2.Row - 2
                                                                        For k = Point1.Col To data(i).Length
                                                                            mDomicilio = mDomicilio & Mid(data(i), k, 1)
                                                                        Next
                                                                        Point1.Col = 1
                                                                        mDomicilio = mDomicilio & " "
                                                                    Next
                                                                    mDomicilio = Mid(mDomicilio.Trim, 1, Len(mDomicilio.Trim) - 9)

                                                                    .Receptor.RazonSocial = mName
                                                                    .Receptor.NombreComercial = mName
                                                                    .Receptor.DomicilioFical.Calle = mDomicilio
                                                                    .Receptor.DomicilioFical.Estado = mEstado
                                                                    .Receptor.DomicilioFical.CodigoPostal = mCP
                                                                    .Receptor.DomicilioFical.Pais = "México"
                                                                End If

                                                                ' Only the IVA rate and amount become a tax entry;
                                                                ' the ISH values stay in their own fields.
                                                                Dim mImpuestoObject As New CLS_ImpuestoInfo
                                                                mImpuestoObject.Importe = .TotalIva
                                                                mImpuestoObject.Tasa = .TasaIva
                                                                .Impuestos.Add(mImpuestoObject)

                                                                .ExpedidoEn = .Sucursal
                                                                ' Stores the PDF's file name, not the name of the
                                                                ' generated text file.
                                                                .FacturakFileNameTXT = oFile.Name

                                                                ' CBool fails on DBNull, which sends the file to the
                                                                ' error path.
                                                                .esEditable = CBool(dt.Rows(0)("EsEditable"))

                                                                ' Detail lines are the rows strictly between
                                                                ' "Conceptos" and "Sub Total:". If "Conceptos" is
                                                                ' missing, the loop starts at row 1. If "Sub Total:"
                                                                ' is missing, its Row is 0 and the loop runs no
                                                                ' iterations.
                                                                Point1 = PointOfStringInText(data, "Conceptos")
                                                                Dim Point3 As Point = PointOfStringInText(data, "Sub Total:")
                                                                mConceptoPesca = ""
                                                                mPesca = True
                                                                .Detalle.Clear()

                                                                For i = Point1.Row + 1 To Point3.Row - 1
                                                                    Dim o As New CLS_OperacionDetalleInfo
                                                                    ' Fixed columns: reference 1-10, description 15-64,
                                                                    ' first amount 65-86, second amount 87-108.
                                                                    o.Observaciones = GetMappedStringValue(data, i, 1, 10)
                                                                    o.Cantidad = 1
                                                                    o.Unidades = "SERVICIO"
                                                                    o.Descripcion = GetMappedStringValue(data, i, 15, 50)
                                                                    o.ExtraNumerico1 = GetMappedDecimalValue(data, i, 65, 22)
                                                                    o.ExtraNumerico2 = GetMappedDecimalValue(data, i, 87, 22)

                                                                    ' Each line has quantity 1, so the first amount
                                                                    ' serves as both unit value and line total.
                                                                    o.ValorUnitario = o.ExtraNumerico1
                                                                    o.Importe = o.ExtraNumerico1

                                                                    ' A line is excluded when both amounts are non-zero.
                                                                    ' Example: lines A(100,0), B(50,50) and C(20,20)
                                                                    ' exclude B and C. B's description becomes
                                                                    ' mConceptoPesca, because mPesca turns False after
                                                                    ' the first match.
                                                                    o.ExcluirDelCFD = IIf(o.ExtraNumerico1 <> 0 And o.ExtraNumerico2 <> 0, True, False)

                                                                    If (o.ExtraNumerico1 <> 0 And o.ExtraNumerico2 <> 0 And mPesca) Then
                                                                        mConceptoPesca = o.Descripcion
                                                                        mPesca = False
                                                                    End If
                                                                    .Detalle.Add(o)
                                                                Next

                                                                ' MetodoPago keeps the value from the configuration
                                                                ' row unless some detail line had both amounts
                                                                ' non-zero.
                                                                .MetodoPago = IIf(mConceptoPesca.Trim <> String.Empty, mConceptoPesca, .MetodoPago)

                                                                '************************************************************************
                                                                '* CORE: Arma el nombre para el directorio de los documentos procesados
                                                                '************************************************************************
                                                                strOutputDirectory = String.Format("{0}{1}\{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), mSerie & "\")
                                                                ' The folder is the normalised input directory, then
                                                                ' "_" plus year and month (format "_yyyyMM"), then
                                                                ' the series as a subfolder. CreateDirectory also
                                                                ' creates the missing parent levels.
                                                                If Not System.IO.Directory.Exists(strOutputDirectory) Then
                                                                    System.IO.Directory.CreateDirectory(strOutputDirectory)
                                                                End If

                                                                Dim strNuevoDestino As String = System.IO.Path.Combine(strOutputDirectory, oFile.Name)
                                                                ' File.Move throws when the destination already
                                                                ' exists, so an earlier copy with the same name is
                                                                ' deleted first.
                                                                If (System.IO.File.Exists(strNuevoDestino)) Then System.IO.File.Delete(strNuevoDestino)
                                                                System.IO.File.Move(strFileNname, String.Format("{0}{1}", Funciones.mod_path_(strOutputDirectory), oFile.Name))

                                                                ' Deletes the generated text file, which mFileToRead
                                                                ' now points to, not the PDF.
                                                                System.IO.File.Delete(mFileToRead)

                                                                ' Insert runs after the PDF has already been moved
                                                                ' out of the input directory. A failure here reaches
                                                                ' the Catch with the file in the output folder.
                                                                Insert(EntidadConfiguradaParaInterface)
                                                            End With
                                                        End If
                                                    Else
                                                        Throw New System.Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                                                    End If
                                                End If
                                            End If
                                        Else
                                            Throw New System.Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Closes the reader if the error happened before it was closed
                                    ' after reading.
                                    If (Not mFile Is Nothing) Then mFile.Close() : mFile.Dispose()
                                    If (Not mFile2 Is Nothing) Then mFile2.Close() : mFile2.Dispose()
                                    Dim msgError As String = "ErrorImportacion:" & oFile.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, msgError)
                                    ' strOutputDirectory is declared outside the loop and set only
                                    ' once parsing reaches the folder step. For an early failure
                                    ' it is still "" on the first file, or holds the previous
                                    ' file's folder on later ones.
                                    CoreException.CoreException_MoverArchivosImportacion_AError(oFile.Name, strOutputDirectory)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & oFile.Name, "")
                                    SetNewMensaje(msgError)
                                End Try
                            Next
                        End If
                    Else
                        Throw New System.Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New System.Exception("Debe completar la configuración de la interface.")
                End If
            Catch exProcess As Exception
                ' The outer error is written to the console and rethrown as a new Exception that
                ' carries only the prefixed message.
                Dim Mensaje As String = String.Format("CLS_PDFBrisavanMeridaDAO.ImportDocuments: {0}", exProcess.Message)
                Console.WriteLine(Mensaje)

                Throw New Exception(Mensaje)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the whole stream and splits it on "|". A Nothing reader returns Nothing.
        ''' </summary>
        Private Function SplitDataIntoStrings(mFile As StreamReader) As String()
            Dim mData As String
            Dim Data() As String = Nothing

            If (Not mFile Is Nothing) Then
                mData = mFile.ReadToEnd

                If (Not mData Is Nothing) Then Data = mData.Split("|")
            End If
            Return Data
        End Function

        ''' <summary>
        ''' Converts only page 1, since the first and last page settings are both 1. The text goes
        ''' to a .txt file in the input directory named after the PDF, and that path is returned.
        ''' </summary>
        Private Function ConvertPdfToText(PdfFileName As String) As String
            Dim MaxPgNo As Integer = 1
            Dim MinPgNo As Integer = 1
            Dim mTextLayout As TextLayout = TextLayout.SingleString
            Dim mDetectEncodingFromByteOrderMarks As Boolean = False
            Dim mEncode As System.Text.Encoding = System.Text.Encoding.UTF8
            Dim mGenerateTextTagForNewLine As Boolean = False
            Dim mPwdOwner As String = String.Empty
            Dim mPasswords As String = Nothing

            Try
                '-----------------------------------------------------------------'
                'Variables----------------------------------------------------'
                '-----------------------------------------------------------------'
                'Convierte el PDF a texto
                '                MaxPgNo As Integer --> Número máximo de hojas
                '                MinPgNo As Integer --> Número mínimo de hojas
                '                mEncode As System.Text.Encoding --> UTF8
                '                mPasswords As String = Nothing --> Lista de Contraseñas

                Dim txtFile As String = System.IO.Path.GetFileNameWithoutExtension(PdfFileName)
                ' The text file is placed in the input directory rather than the PDF's own folder.
                ' Since the PDFs are listed from that directory, the two sit side by side.
                txtFile = Funciones.mod_path_(gSystemConfig.InputDirectory) & txtFile & ".txt"

                Dim converter As New PdfToTextConverter()

                ' mPasswords is Nothing here, so no password list is set on the converter.
                If (Not mPasswords Is Nothing) Then converter.DocumentOpenPasswordList = mPasswords

                converter.OutputTextLayout = mTextLayout

                converter.FirstPageToConvert = MaxPgNo
                converter.LastPageToConvert = MinPgNo

                converter.GenerateTextTagForNewLine = mGenerateTextTagForNewLine

                Dim PDFText As String = converter.ConvertToText(PdfFileName)
                ' Pieces are written with Write, not WriteLine. Any line breaks in the output come
                ' only from characters left inside the pieces, such as a line feed following each
                ' carriage return. Pieces that are blank after Trim are dropped, so the fixed row
                ' numbers used by ImportDocuments count only non-blank lines.
                Dim data() As String = PDFText.Split(vbCr)

                ' This StreamWriter constructor overwrites an existing file and writes UTF-8,
                ' matching the reader in ImportDocuments.
                Dim mFile As New StreamWriter(txtFile)
                For Each sLine As String In data
                    If (sLine.Trim <> String.Empty) Then
                        mFile.Write(sLine)
                    End If
                Next

                mFile.Close()

                Return txtFile
            Catch ex As Exception
                Dim Mensaje As String = String.Format("CLS_PDFBrisavanMeridaDAO.ConvertPdfToText: {0}", ex.Message)

                Throw New Exception(Mensaje)
            End Try
        End Function

        ''' <summary>
        ''' Row is a zero-based array index and Col a one-based character position. The default
        ''' value (Found False, Row 0, Col 0) stands for "not found".
        ''' </summary>
        Private Structure Point
            Public Row As Integer
            Public Col As Integer
            Public Found As Boolean
        End Structure

        ''' <summary>
        ''' Scans rows from the top and stops at the first row that contains the text. Within that
        ''' row, InStrRev gives the start of the last occurrence. Matching is case-sensitive, and a
        ''' Nothing or empty array returns the not-found value.
        ''' </summary>
        Private Function PointOfStringInText(DataArray() As String, StrToFind As String) As Point
            Dim mPoint As New Point
            Try
                If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                    Dim Col As Integer
                    For Row = 0 To DataArray.Length - 1
                        Col = InStrRev(DataArray(Row), StrToFind)
                        If (Col > 0) Then
                            mPoint.Row = Row
                            mPoint.Col = Col
                            mPoint.Found = True
                            Return mPoint
                        End If
                    Next
                End If
                Return mPoint
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Col 0 is treated as 1, so a not-found Point can be passed safely. A Col beyond the line
        ''' length gives "". A row outside the array throws, and the error is rethrown with this
        ''' method's name.
        ''' </summary>
        Private Function GetMappedStringValue(DataArray() As String, Row As Integer, Col As Integer, Len As Integer) As String
            Dim mResult As String
            Try
                If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                    Dim mLine = DataArray(Row)
                    mResult = Mid(mLine, IIf(Col = 0, 1, Col), Len)
                Else
                    Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
                End If
                Return mResult.Trim
            Catch ex As Exception
                Dim Mensaje As String = String.Format("CLS_PDFBrisavanMeridaDAO.GetMappedStringValue: {0}", ex.Message)

                Throw New Exception(Mensaje)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the string helper, Col 0 is not remapped; callers always add the label length, so
        ''' Col stays at 1 or more. Example: "  1,234.50 MXN" drops its commas, and Val skips blanks
        ''' and stops at "M", returning 1234.5. Text with no leading number gives 0.
        ''' </summary>
        Private Function GetMappedDecimalValue(DataArray() As String, Row As Integer, Col As Integer, Len As Integer) As Decimal
            Dim mResult As String
            Try
                If Not DataArray Is Nothing AndAlso DataArray.Length > 0 Then
                    Dim mLine = DataArray(Row)
                    mResult = Mid(mLine, Col, Len).Replace(",", "")
                Else
                    Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
                End If
                Return Val(mResult)
            Catch ex As Exception
                Dim Mensaje As String = String.Format("CLS_PDFBrisavanMeridaDAO.GetMappedDecimalValue: {0}", ex.Message)

                Throw New Exception(Mensaje)
            End Try
        End Function

        ''' <summary>
        ''' Returns num_doc from the first header-table row where num_doc &gt; 0, or 0 when there is
        ''' none. The stored value is returned as is, without any increment in this query. Unlike
        ''' ImportDocuments, it queries through this instance's ConnectionString.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                '***************************************************************************************************
                '** Obtiene el siguiente numero de documento disponible en el book 
                '***************************************************************************************************
                Dim BookMaestra As New CLS_MAESTRA
                BookMaestra.ConnectionString = ConnectionString
                Dim tablename As String = BookMaestra.GetHeaderTableName(BookName)

                If (Not String.IsNullOrEmpty(tablename)) Then
                    Dim strSQL As New StringBuilder
                    strSQL.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", tablename))
                    strSQL.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", tablename))
                    strSQL.AppendLine("else")
                    strSQL.AppendLine("select 0;")

                    Return CInt(SqlHelper.ExecuteScalar(strSQL.ToString, ConnectionString))
                Else
                    Throw New System.Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch exProcess As Exception
                ' Errors are written to the console and rethrown as a new Exception with the
                ' method name prefixed.
                Dim Mensaje As String = String.Format("CLS_PDFBrisavanMeridaDAO.GetDocumentId: {0}", exProcess.Message)
                Console.WriteLine(Mensaje)

                Throw New Exception(Mensaje)
            End Try
        End Function
    End Class
End Namespace
