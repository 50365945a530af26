' Manages the fiscal-voucher books for the business layer: it checks that they exist, creates
' them, keeps their fields in line, finds the report file for printing, and copies operations
' between books. VerifyComprobanteBook is the entry point for book upkeep. It calls
' CheckIfBookExists and CreateComprobanteBook once per year, for the current year and the next.
' Each of those walks the same fourteen book names: the base book, the general book, and twelve
' monthly books whose names end in the year and a two-digit month. The copy methods all follow one
' pattern: load the source voucher, open a Book_Document on the target book, import the operation,
' reset the header fields of row 0, then save.
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation

Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

    ''' <summary>
    ''' Returns only a file name, relative to gSystemConfig.TempDirectory, so the caller must
    ''' combine it with that directory. It returns an empty string when OperationType is zero or
    ''' less, or when the attached file is still absent after the download attempt.
    ''' </summary>
    Public Function LookForRPTPublished(ComprobanteInfo As CLS_ComprobanteInfo) As String
        Dim RptFileName As String = String.Empty
        Try
            Dim Rptpath As String = String.Empty
            If ComprobanteInfo.OperationType > 0 Then
                Dim FileAttachBAL As New eBOOK.DataLayer.CLS_FileAttach With {
                    .ConnectionString = Me.ConnectionString
                }
                ' The attachment is looked up by module name and operation type. An empty FileName
                ' means no custom report has been published, so the embedded default report is
                ' used instead.
                Dim FileAttachInfo As eBook.EntityObjects.CLS_FileAttachInfo = FileAttachBAL.GetFileAttach(gSystemConfig.ModuleName, ComprobanteInfo.OperationType, False)
                If FileAttachInfo.FileName = String.Empty Then
                    'Busca reporte default.
                    RptFileName = System.IO.Path.Combine(gSystemConfig.TempDirectory, "REP_FacturaPAC.rpt")
                    ' The directory is created and then tested again, so a directory that cannot
                    ' be created surfaces as the exception below rather than as a failed file
                    ' write.
                    If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                        System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If

                    If System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                        ' The embedded resource is written only once. An existing
                        ' REP_FacturaPAC.rpt in the temp directory is reused as it is.
                        If Not System.IO.File.Exists(RptFileName) Then
                            Dim FileData As Byte() = My.Resources.REP_FacturaPAC
                            PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(RptFileName, FileData)
                        End If
                    Else
                        Throw New Exception("No fue posible acceder al directorio de envio de archivos.")
                    End If
                    Rptpath = "REP_FacturaPAC.rpt"

                Else

                    RptFileName = System.IO.Path.Combine(gSystemConfig.TempDirectory, FileAttachInfo.FileName)
                    If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                        System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                    Dim fData As Byte()
                    If System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then

                        ' The cached copy in the temp directory is treated as the local store of
                        ' the server file. A missing copy is always downloaded.
                        If Not System.IO.File.Exists(RptFileName) Then
                            'Leer desde el servidor
                            fData = FileAttachBAL.GetFileData(FileAttachInfo.Id)
                            PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(RptFileName, fData)
                        Else
                            ' The server copy is fetched again only when the attachment's FileSize
                            ' is known and the local length differs. For example, a FileSize of
                            ' 20480 against a local file of 20000 bytes triggers a new download. A
                            ' FileSize of zero leaves any existing local file in place.
                            If FileAttachInfo.FileSize > 0 Then
                                fData = System.IO.File.ReadAllBytes(RptFileName)
                                If Not fData Is Nothing Then
                                    If fData.Length <> FileAttachInfo.FileSize Then
                                        'Leer desde el servidor
                                        fData = FileAttachBAL.GetFileData(FileAttachInfo.Id)
                                        PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(RptFileName, fData)
                                    End If
                                End If
                            End If
                        End If

                        If System.IO.File.Exists(RptFileName) Then
                            Rptpath = FileAttachInfo.FileName
                        End If
                    Else
                        Throw New Exception("No fue posible acceder al directorio de envio de archivos.")
                    End If
                End If
            End If

            Return Rptpath

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Checks the books for the current calendar year.
    ''' </summary>
    Public Function CheckIfBookExists() As Boolean
        Return CheckIfBookExists(Now.Year)
    End Function

    ''' <summary>
    ''' Every one of the fourteen names is checked, with no early exit. Result starts as True and is
    ''' ANDed with BookMissing for each absent book, so a single missing book gives False.
    ''' </summary>
    Public Function CheckIfBookExists(Year As Integer) As Boolean
        Dim result As Boolean
        Dim BookFound As Boolean = True
        Dim BookMissing As Boolean = False
        Try
            result = True
            Dim BookName As String = String.Format(gSystemConfig.CodeMask, CLS_ComprobanteDAO.BookName)
            Dim BookBAL As New eBook.BusinessLayer.CLS_Book With {
                .ConnectionString = ConnectionString
            }
            If BookBAL.ChkifBookExists(BookName) Then
                result = result And BookFound
            Else
                result = result And BookMissing
            End If

            BookName = String.Format(gSystemConfig.CodeMask, My.Resources.eFacturaGeneral)
            If BookBAL.ChkifBookExists(BookName) Then
                result = result And BookFound
            Else
                result = result And BookMissing
            End If

            ' For a four-digit year the "00" format leaves it unchanged, and months become "01" to
            ' "12". For example, 2024 and month 3 give the suffix "202403", which is placed into
            ' CodeMask after the base book name.
            Dim sYear As String = Format(Year, "00")
            Dim i As Integer = 1

            Do
                Dim sMonth As String = Format(i, "00")
                BookName = String.Format(gSystemConfig.CodeMask, CLS_ComprobanteDAO.BookName & sYear & sMonth)
                If BookBAL.ChkifBookExists(BookName) Then
                    result = result And BookFound
                Else
                    result = result And BookMissing
                End If

                i += 1
            Loop While i <= 12
        Catch ex As Exception
            Throw ex
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns True or throws. Any failure is rewrapped with a Spanish message and also written to
    ''' the console.
    ''' </summary>
    Public Function VerifyComprobanteBook() As Boolean
        Try
            Dim template As New eBook.DataLayer.CLS_Template("eFacturasBook")
            ' A migration is due only when the template exists (Cve_Doc greater than 0) and its
            ' Version sorts below "3.0.34" in a case-insensitive text comparison. For example,
            ' "3.0.33" qualifies. The version is compared as text, not numerically.
            Dim NeedsBookMigration As Boolean = Not template.Cve_Doc <= 0 AndAlso String.Compare("3.0.34", template.Version, True) > 0
            Dim CLS_ComprobanteDAO As New CLS_ComprobanteDAO()
            If NeedsBookMigration Then

                ' Existing books are migrated before any missing ones are created, so new books
                ' never pass through the migration.
                CLS_ComprobanteDAO.VerifyExistingCFDBooks()
            End If

            Dim i As Integer = Now.Year
            Dim NextYear As Integer = Now.Year + 1

            ' Books for the next year are created ahead of time as well as the current year's, so
            ' the turn of the year never finds them missing.
            While i <= NextYear

                If Not CheckIfBookExists(i) Then
                    CreateComprobanteBook(i)
                End If

                i += 1
            End While

            ' The version is stamped only after every book check has succeeded. If anything above
            ' throws, the migration runs again on the next call.
            If NeedsBookMigration Then
                template.Version = "3.0.34"
                template.Update()
            End If
            Return True
        Catch ex As Exception
            Dim mensaje As String = String.Format("Error al verificar la existencia de los libros de eFactura. Message: {0}", ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
    End Function

    Public Function CreateComprobanteBook() As Integer
        Return CreateComprobanteBook(Now.Year)
    End Function

    ''' <summary>
    ''' The return value is the result of the last creation call that ran, or 0 when every book
    ''' already existed. Because Result carries over between steps, CheckFields can also run on
    ''' books that already existed, whenever an earlier step returned a positive value.
    ''' </summary>
    Public Function CreateComprobanteBook(Year As Integer) As Integer
        Dim Result As Integer
        Try
            Dim BookName As String = String.Format(gSystemConfig.CodeMask, CLS_ComprobanteDAO.BookName)
            Dim BookBAL As New eBook.BusinessLayer.CLS_Book With {
                .ConnectionString = ConnectionString
            }
            If Not BookBAL.ChkifBookExists(BookName) Then
                ' The base book must exist first, because the template read below is looked up by
                ' the base book name. The general and monthly books are built from that template.
                Result = CreateBook(BookName, "Libro almacenamiento de comprobantes fiscales", True, False, 370, ConnectionString)
                If Result > 0 Then
                    m_ComprobanteDAO.CheckFields(BookName)
                End If
            End If

            Dim selTemplate As New eBook.BusinessLayer.CLS_Template(CLS_ComprobanteDAO.BookName)

            ' Without a valid template none of the general or monthly books can be built, so the
            ' method throws here.
            If selTemplate.Id > 0 Then
                BookName = String.Format(gSystemConfig.CodeMask, My.Resources.eFacturaGeneral)
                If Not BookBAL.ChkifBookExists(BookName) Then
                    Result = CreateBookOnlyWithFixedFields(BookName, "Libro general de consulta.", False, selTemplate.Id, ConnectionString)
                End If
                If Result > 0 Then
                    m_ComprobanteDAO.CheckFields(BookName)
                End If

                Dim sYear As String = Format(Year, "00")
                Dim sMonth As String
                For i As Integer = 1 To 12
                    sMonth = Format(i, "00")
                    BookName = String.Format(gSystemConfig.CodeMask, CLS_ComprobanteDAO.BookName & sYear & sMonth)
                    If Not BookBAL.ChkifBookExists(BookName) Then
                        ' Each monthly book gets a description made of the Spanish (Mexico) month
                        ' name and the year, for example "<month> de 2024".
                        Result = CreateBookOnlyWithFixedFields(BookName, String.Format("{0} de {1}", PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(i), sYear), False, selTemplate.Id, ConnectionString)
                    End If
                    If Result > 0 Then
                        m_ComprobanteDAO.CheckFields(BookName)
                    End If
                Next

            Else
                Throw New Exception("No se encontró una plantilla general válida libro de eFactura.")
            End If

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the field check on the current year's books.
    ''' </summary>
    Public Shared Function CheckFields() As Integer
        Return CheckFields(Now.Year)
    End Function

    ''' <summary>
    ''' Runs CLS_ComprobanteDAO.CheckFields on the same fourteen book names that CheckIfBookExists
    ''' uses. Only the result for the December book is returned, because each call overwrites
    ''' Result.
    ''' </summary>
    Public Shared Function CheckFields(Year As Integer) As Integer
        Try
            Dim BookName As String = String.Format(gSystemConfig.CodeMask, CLS_ComprobanteDAO.BookName)

            Dim comprobanteDAO As New CLS_ComprobanteDAO()
            Dim Result As Integer = comprobanteDAO.CheckFields(BookName)

            BookName = String.Format(gSystemConfig.CodeMask, My.Resources.eFacturaGeneral)
            Result = comprobanteDAO.CheckFields(BookName)

            For i As Integer = 1 To 12
                Dim sYear As String = Year.ToString
                ' Pads the month to two digits by hand, for example 3 becomes "03", matching the
                ' "00" format used elsewhere for the monthly book names.
                Dim sMonth As String = IIf(i < 10, "0" & i.ToString, i.ToString)
                BookName = String.Format(gSystemConfig.CodeMask, CLS_ComprobanteDAO.BookName & sYear & sMonth)
                Result = comprobanteDAO.CheckFields(BookName)
            Next

            Return Result

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Each call replaces m_ComprobanteDAO with a new instance. Later members of this class that
    ''' use that field see this new object.
    ''' </summary>
    Public Function GetComprobanteTableSchema() As DataTable
        Try
            Me.m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return Me.m_ComprobanteDAO.GetComprobanteTableSchema()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This also resets m_ComprobanteDAO before querying the given year and month.
    ''' </summary>
    Public Function GetComprobantesNoEnviadosConcentradorTable(anio As Integer, mes As Integer) As DataTable
        Try
            Me.m_ComprobanteDAO = New CLS_ComprobanteDAO
            Return Me.m_ComprobanteDAO.GetComprobantesNoEnviadosConcentradorTable(anio, mes)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns True whenever no exception occurs, even if the import yields no header row and
    ''' nothing is saved.
    ''' </summary>
    Public Function CopyAndCreateOperationFromComprobante(ComprobanteId As Integer, ComprobanteBookId As Integer, SerieName As String) As Boolean
        Try
            Dim comprobanteBll As New CLS_ComprobanteBAL()
            ' The source voucher is identified by its Id, book and series. The series record then
            ' supplies the target BookId into which the operation is imported.
            Dim comprobanteinfo As CLS_ComprobanteInfo = comprobanteBll.GetComprobante(New CLS_ComprobanteInfo() With {.Id = ComprobanteId, .ComprobanteBookId = ComprobanteBookId, .FolioSeries = SerieName})
            Dim serieinfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(SerieName)
            Dim book_D As New eBook.BusinessLayer.CLS_Book_Document(New eBook.BusinessLayer.CLS_Book().GetBook(serieinfo.BookId))


            book_D.ImportDocument(serieinfo.BookId, comprobanteinfo.OperationId)

            If book_D.dtEnc IsNot Nothing Then
                'Datos por default para crear el comprobante.
                If book_D.dtEnc.Rows.Count > 0 Then
                    ' The copied header is reset so the new voucher starts unsent and unstamped,
                    ' with zero attempts. Its type, series, folio, certificate, dates, recipients
                    ' and stamping data are cleared so they can be assigned again when it is
                    ' issued.
                    book_D.dtEnc.Rows(0)("DocumentoEnviado") = False
                    book_D.dtEnc.Rows(0)("DocumentoTimbrado") = False
                    book_D.dtEnc.Rows(0)("FechaEnvio") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Intentos") = 0
                    book_D.dtEnc.Rows(0)("TipoDocumento") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Serie") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Certificado") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Folio") = DBNull.Value
                    book_D.dtEnc.Rows(0)("FechaComprobante") = DBNull.Value
                    book_D.dtEnc.Rows(0)("ReceptorGrupo") = 0
                    book_D.dtEnc.Rows(0)("PlantillaReportesId") = 0
                    book_D.dtEnc.Rows(0)("CorreoAlterno") = DBNull.Value
                    book_D.dtEnc.Rows(0)("CorreoAdmin") = DBNull.Value
                    book_D.dtEnc.Rows(0)("TimbradoPor") = DBNull.Value
                    book_D.dtEnc.Rows(0)("LugarExpedicion") = DBNull.Value
                    book_D.dtEnc.Rows(0)("FolioFiscal") = DBNull.Value
                    book_D.dtEnc.Rows(0)("NombreArchivoCBB") = DBNull.Value
                    book_D.dtEnc.Rows(0)("CadenaOriginalSAT") = DBNull.Value

                    book_D.Save()
                End If
            End If

            Return True

        Catch ex As Exception
            Dim message As String = String.Format("Lorvavex ERROR al copiar y crear un comprobante desde el libro eFacturasFijas al libro de cuentas por cobrar de eFacturas/eFE. Message:{0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the id produced by Save, or 0 when the import gives no header row. Errors are
    ''' rewrapped, logged to the console and rethrown, so 0 never means failure.
    ''' </summary>
    Public Function CopyAndCreateOperationFromComprobanteRefacturacion(ComprobanteId As Integer, ComprobanteBookId As Integer, SerieName As String, TipoRelacion As String, UUIDRelacion As String, FHAFacturaOriginalRefact As Date) As Integer
        Dim operationId As Integer = 0
        Try
            Dim comprobanteBll As New CLS_ComprobanteBAL()
            Dim comprobanteinfo As CLS_ComprobanteInfo = comprobanteBll.GetComprobante(New CLS_ComprobanteInfo() With {.Id = ComprobanteId, .ComprobanteBookId = ComprobanteBookId, .FolioSeries = SerieName})
            Dim serieinfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(SerieName)

            Dim book_D As New eBook.BusinessLayer.CLS_Book_Document(New eBook.BusinessLayer.CLS_Book().GetBook(serieinfo.BookId))
            book_D.ImportDocument(serieinfo.BookId, comprobanteinfo.OperationId)
            If book_D.dtEnc IsNot Nothing Then
                'Datos por default para crear el comprobante.
                If book_D.dtEnc.Rows.Count > 0 Then
                    book_D.dtEnc.Rows(0)("DocumentoEnviado") = False
                    book_D.dtEnc.Rows(0)("DocumentoTimbrado") = False
                    book_D.dtEnc.Rows(0)("FechaEnvio") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Intentos") = 0
                    book_D.dtEnc.Rows(0)("TipoDocumento") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Serie") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Certificado") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Folio") = DBNull.Value
                    book_D.dtEnc.Rows(0)("FechaComprobante") = DBNull.Value
                    book_D.dtEnc.Rows(0)("ReceptorGrupo") = 0
                    book_D.dtEnc.Rows(0)("PlantillaReportesId") = 0
                    book_D.dtEnc.Rows(0)("CorreoAlterno") = DBNull.Value
                    book_D.dtEnc.Rows(0)("CorreoAdmin") = DBNull.Value
                    book_D.dtEnc.Rows(0)("TimbradoPor") = DBNull.Value
                    book_D.dtEnc.Rows(0)("LugarExpedicion") = DBNull.Value
                    book_D.dtEnc.Rows(0)("FolioFiscal") = DBNull.Value
                    book_D.dtEnc.Rows(0)("NombreArchivoCBB") = DBNull.Value
                    book_D.dtEnc.Rows(0)("CadenaOriginalSAT") = DBNull.Value
                    ' Beyond the standard reset, the copy records the relation type, the related
                    ' UUID and the original invoice date that the new voucher refers to.
                    book_D.dtEnc.Rows(0)("eFacturas_TipoRelacion_R") = TipoRelacion
                    book_D.dtEnc.Rows(0)("eFacturas_UUIDRelacion_R") = UUIDRelacion
                    book_D.dtEnc.Rows(0)("eFacturas_FHAFact_R") = FHAFacturaOriginalRefact

                    operationId = book_D.Save()

                End If
            End If


        Catch ex As Exception
            Dim message As String = String.Format("Lorvavex ERROR al copiar y crear un comprobante desde el libro eFacturasFijas al libro de cuentas por cobrar de eFacturas/eFE. Message:{0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return operationId
    End Function

    ''' <summary>
    ''' Unlike the other copy methods, the target book is always the one named by eFacturasGenerico.
    ''' The series book is used only as the import source.
    ''' </summary>
    Public Function SendOperationToFacturasFijas(ComprobanteId As Integer, ComprobanteBookId As Integer, SerieName As String, AplicationDate As Date) As Boolean
        Try
            Dim comprobanteBLL As New CLS_ComprobanteBAL
            Dim infoComprobante As CLS_ComprobanteInfo = comprobanteBLL.GetComprobante(New CLS_ComprobanteInfo() With {.Id = ComprobanteId, .ComprobanteBookId = ComprobanteBookId, .FolioSeries = SerieName})
            Dim serieinfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(SerieName)
            Dim facturasFijasBLL As New CLS_FacturasFijasBAL()
            ' VerifyFacturasFijas runs before the target book is loaded and the document imported.
            facturasFijasBLL.VerifyFacturasFijas()
            Dim book_D As New eBook.BusinessLayer.CLS_Book_Document(New eBook.BusinessLayer.CLS_Book().GetBook(My.Resources.eFacturasGenerico))
            book_D.ImportDocument(serieinfo.BookId, infoComprobante.OperationId)

            If book_D.dtEnc IsNot Nothing Then
                'Datos por default para crear la factura fija.
                If book_D.dtEnc.Rows.Count > 0 Then
                    ' TipoDocumento is not cleared here, unlike in the other copy methods, so the
                    ' copy keeps the source document type.
                    book_D.dtEnc.Rows(0)("DocumentoEnviado") = False
                    book_D.dtEnc.Rows(0)("DocumentoTimbrado") = False
                    book_D.dtEnc.Rows(0)("FechaEnvio") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Intentos") = 0
                    book_D.dtEnc.Rows(0)("Serie") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Certificado") = DBNull.Value
                    book_D.dtEnc.Rows(0)("Folio") = DBNull.Value
                    book_D.dtEnc.Rows(0)("FechaComprobante") = DBNull.Value
                    book_D.dtEnc.Rows(0)("ReceptorGrupo") = 0
                    book_D.dtEnc.Rows(0)("PlantillaReportesId") = 0
                    book_D.dtEnc.Rows(0)("CorreoAlterno") = DBNull.Value
                    book_D.dtEnc.Rows(0)("CorreoAdmin") = DBNull.Value

                    ' The dt001 and dt002 fields are set only for a real date after 1900-01-01. An
                    ' unset Date parameter (year 1) falls below that limit and leaves both fields
                    ' as imported.
                    If IsDate(AplicationDate) AndAlso AplicationDate > New DateTime(1900, 1, 1) Then
                        book_D.dtEnc.Rows(0)("dt001") = 2
                        book_D.dtEnc.Rows(0)("dt002") = AplicationDate
                    End If

                    book_D.dtEnc.Rows(0)("TimbradoPor") = DBNull.Value
                    book_D.dtEnc.Rows(0)("LugarExpedicion") = DBNull.Value
                    book_D.dtEnc.Rows(0)("FolioFiscal") = DBNull.Value
                    book_D.dtEnc.Rows(0)("NombreArchivoCBB") = DBNull.Value
                    book_D.dtEnc.Rows(0)("CadenaOriginalSAT") = DBNull.Value
                    book_D.Save()
                End If
            End If

            Return True

        Catch ex As Exception
            Dim message As String = String.Format("Lorvavex ERROR al copiar y crear un comprobante desde el libro eFactura al libro de eFacturasFijas. Message:{0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

End Class
End Namespace
