' Imports layout text files of tax receipts (comprobantes) found in a branch's import folder.
' Import_by_sucursal loads the company and general configuration, looks up the branch row by
' NUM_DOC in the "aud_sucursales" book, and scans that row's ImportFilePath for text files.
' ProcessFiles parses each file into a DataTable with one row per receipt. ImportComprobante then
' runs Import against the database configured for the issuer RFC, the receiver RFC, or the default
' database, swapping the global connection string while it does. Import either creates the master
' and receipt records or marks the row rejected, and it always saves a log (bitacora) entry. The
' configuration and CompanyInfo fields are shared state loaded at the start, and every step
' reports through SetProgramMessage to a daily log file.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA
Namespace BusinessLayer
    Public Class CLS_ImportLayoutTxt
        ''' <summary>
        ''' Import_by_sucursal fills these two fields. ProcessFiles loads them itself only when they
        ''' are still Nothing, so a run that skips Import_by_sucursal still gets the configuration
        ''' and its folders.
        ''' </summary>
        Private generalConfigBAL As CLS_GeneralConfigBAL
        Private generalConfigInfo As CLS_GeneralConfigInfo
        Private CompanyBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
        ''' <summary>
        ''' Replaced in Import_by_sucursal by the company of the default connection. Import falls
        ''' back to it when the currently selected database returns no company info.
        ''' </summary>
        Private CompanyInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        ''' <summary>
        ''' Lugar en el que se encuentra la instalación, se configura desde afuera, No se necesita configurar en el app.config. 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ExecutionPath As String
        ''' <summary>
        ''' Every failure is logged and then thrown again as a new Exception that carries only the
        ''' message text. The Finally block writes the end marker on every exit path, including the
        ''' early Exit Sub.
        ''' </summary>
        Public Sub Import_by_sucursal(ByVal SucursalId As Object)
            Try
                SetProgramMessage("===|IMPORTACIÓN POR SUCURSAL INICIADA|===========================================================================================")
                ' SucursalId is an Object, so this comparison is late-bound. Any id of zero or
                ' below stops the run before anything is loaded.
                If SucursalId <= 0 Then Throw New Exception("No se recibió el id de la sucursal.")
                SetProgramMessage("Cargando datos de la compañia... ")
                Me.CompanyInfo = Me.CompanyBAL.GetCompaniaInfo()
                If Me.CompanyInfo Is Nothing Then Throw New Exception("No se encontró la configuración de la compañia...")
                SetProgramMessage("Cargando configuración general...")
                generalConfigBAL = New CLS_GeneralConfigBAL
                generalConfigInfo = generalConfigBAL.GetGeneralConfig
                If generalConfigInfo Is Nothing Then Throw New Exception("No se encontró la configuración general.")
                With generalConfigInfo
                    ' The error and processed folders must exist before later steps move files
                    ' into subfolders of them.
                    If Not IO.Directory.Exists(.ImportErrorPath) Then IO.Directory.CreateDirectory(.ImportErrorPath)
                    If Not IO.Directory.Exists(.ImportProcesedPath) Then IO.Directory.CreateDirectory(.ImportProcesedPath)
                End With
                SetProgramMessage("Verificando sucursal...")
                Dim BookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                If Not BookBAL.ChkifBookExists("aud_sucursales") Then Throw New Exception("No existe el book de sucursales.")
                Dim brBAL As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("aud_sucursales", String.Empty)
                ' A book that exists but has no header rows is treated as having no branches
                ' configured.
                If brBAL Is Nothing OrElse Not (brBAL.HeaderTable.Rows.Count > 0) Then Throw New Exception("No se encontraron sucursales configuradas.")
                ' A missing ImportFilePath column is only logged, and the sub returns without an
                ' exception. The caller therefore cannot tell this case apart from a successful
                ' run except through the log.
                If Not brBAL.HeaderTable.Columns.Contains("ImportFilePath") Then
                    SetProgramMessage($"Esta opción no funcionará correctamente si no crea y configura el campo [ImportFilePath] del book [aud_sucursales].")
                    Exit Sub
                End If
                Dim DT As DataTable = brBAL.HeaderTable
                ' The id is inserted into the filter text as it stands. For example, id 5 gives
                ' "NUM_DOC = 5". Only the first matching row's path is used.
                Dim DRS() As DataRow = DT.Select($"NUM_DOC = {SucursalId}", "", DataViewRowState.CurrentRows)
                If DRS Is Nothing OrElse Not (DRS.Length > 0) Then Throw New Exception($"No se encontró la sucursal con el Id [{SucursalId}]")
                Dim ImportFilePath As String = DRS(0).Item("ImportFilePath").ToString
                ' MoveFiles is True and no date range is given, so files are moved to the
                ' configured folders and not filtered by creation time.
                GetDirectoryFiles(ImportFilePath, True)
            Catch ex As Exception
                Me.SetProgramMessage(ex.Message)
                Throw New Exception(ex.Message)
            Finally
                SetProgramMessage("===|IMPORTACIÓN POR SUCURSAL FINALIZADA|=========================================================================================" & Environment.NewLine)
            End Try
        End Sub
        ''' <summary>
        ''' Each DataColumn is built with a name only, so every column has the String type. Values
        ''' written by cargaSourceTable are stored as text, and Import converts them back with CDate
        ''' and CDbl.
        ''' </summary>
        Private Function CreateSourceTable() As DataTable
            Dim sourceTable As New DataTable
            Dim NewColuRows() As String = {"FechaFacturacion",
                                         "FechaTimbrado",
                                         "IsValid",
                                         "Origen",
                                         "uuid",
                                         "Serie",
                                         "RFCEmisor",
                                         "RFCReceptor",
                                         "RazonSocialEmisor",
                                         "RazonSocialReceptor",
                                         "Subtotal",
                                         "FullFileName",
                                         "Iva",
                                         "Total",
                                         "XML",
                                         "Folio",
                                         "TipoComprobante",
                                         "ResultMessage",
                                         "FileName",
                                         "IdBitacora",
                                         "Anio",
                                         "Mes",
                                         "Moneda",
                                         "TipoCambio",
                                         "Sucursal",
                                         "Version",
                                         "FormaDePago",
                                         "MetodoDePago",
                                         "TipoNomina",
                                         "ClaveNomina",
                                         "PeriocidadPago",
                                         "Cancelado"}
            For Each ColName In NewColuRows
                Dim ColumTmp As New DataColumn(ColName)
                sourceTable.Columns.Add(ColumTmp)
            Next
            Return sourceTable
        End Function
        ''' <summary>
        ''' ProcessedPath and ErrorPath are passed on to ImportTxtFile. ProcessFiles sends empty
        ''' strings for both when files are not to be moved. The result has one DataRow per parsed
        ''' record, in the order the parser returns them.
        ''' </summary>
        Private Function ImportDocument(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo, ByVal FilePath As String, ByVal ProcessedPath As String, ByVal ErrorPath As String, ByRef BitacoraInfo As CLS_BitacoraInfo) As DataTable
            Dim DRS() As DataRow = Nothing
            Dim BALFileImport As New CLS_ImportTxtFileBAL
            Dim List As New List(Of CLS_gMaestraInfo)
            ' The parser's list replaces the empty list created on the line above.
            List = BALFileImport.ImportTxtFile(FilePath, ProcessedPath, ErrorPath)
            'Creamos datatable
            Dim DT As DataTable = Me.CreateSourceTable()

            For Each gmI As CLS_gMaestraInfo In List
                Dim dr As DataRow = Me.cargaSourceTable(gmI, DT, FilePath)
                DT.Rows.Add(dr)
            Next gmI
            Return DT
        End Function

        Private Sub GetDirectoryFiles(ByVal Directory As String, ByVal MoveFiles As Boolean)
            ' Nothing converts to DateTime.MinValue for both bounds, and ProcessFiles treats that
            ' value as "no date filter".
            GetDirectoryFiles(Directory, MoveFiles, Nothing, Nothing)
        End Sub

        Private Sub GetDirectoryFiles(ByVal Directory As String, ByVal MoveFiles As Boolean, ByVal FechaInicial As DateTime, ByVal FechaFinal As DateTime)
            ' An empty path is rejected before the existence check, so the two kinds of bad input
            ' produce different messages.
            If String.IsNullOrWhiteSpace(Directory) Then Throw New Exception("No se recibió el directorio de entrada.")
            If Not IO.Directory.Exists(Directory) Then Throw New Exception($"No se encontró el directorio de entrada: {Directory}")
            Me.SetProgramMessage($"Obteniendo información del directorio: {Directory.Trim}")
            Dim Dir As New IO.DirectoryInfo(Directory)
            ' AllDirectories also picks up text files in subfolders of the branch folder, and all
            ' of them are processed as one batch.
            Dim Files() As IO.FileInfo = Dir.GetFiles("*.txt", System.IO.SearchOption.AllDirectories)
            ProcessFiles(Files, MoveFiles, FechaInicial, FechaFinal)
        End Sub

        Private Sub ProcessFiles(ByVal Files() As IO.FileInfo, ByVal MoveFiles As Boolean, ByVal FechaInicial As DateTime, ByVal FechaFinal As DateTime)
            SetProgramMessage($"Archivos encontrados: {If(Files Is Nothing, 0, Files.Length)}")
            ' When no files are found, the method returns before it touches the configuration.
            If Files Is Nothing OrElse Not (Files.Length > 0) Then Exit Sub
            If Me.generalConfigBAL Is Nothing Then generalConfigBAL = New CLS_GeneralConfigBAL
            If generalConfigInfo Is Nothing Then
                SetProgramMessage("Obteniendo información de la configuración general...")
                generalConfigInfo = generalConfigBAL.GetGeneralConfig
                If generalConfigInfo Is Nothing Then Throw New Exception("No se encontró la configuración general")
                With generalConfigInfo
                    If Not IO.Directory.Exists(.ImportErrorPath) Then IO.Directory.CreateDirectory(.ImportErrorPath)
                    If Not IO.Directory.Exists(.ImportProcesedPath) Then IO.Directory.CreateDirectory(.ImportProcesedPath)
                End With
            End If
            If generalConfigInfo Is Nothing Then Throw New Exception("No se encontró la configuración general.")
            ' Empty paths make MoverArchivoExcepcion and MoverToErrorPath return at once, so a run
            ' with MoveFiles False leaves files in place.
            Dim ErrorPath As String = If(MoveFiles, generalConfigInfo.ImportErrorPath, String.Empty)
            Dim ProcessedPath As String = If(MoveFiles, generalConfigInfo.ImportProcesedPath, String.Empty)
            SetProgramMessage("Inicia el ciclo entre los documentos..." & Environment.NewLine)
            ' Counter is the file position shown in the log and passed to ImportComprobante. A
            ' file skipped by Continue For never reaches the increment at the end of the loop. If
            ' the second of ten files is skipped, the next file is logged as "2 of 10".
            Dim Counter As Integer = 1
            For Each File As IO.FileInfo In Files
                Try
                    ' Comparing a DateTime with Nothing compares it with DateTime.MinValue. The
                    ' defaults from the two-argument overload therefore switch these checks off.
                    ' Both bounds are inclusive.
                    If Not (FechaInicial = Nothing AndAlso FechaFinal = Nothing) Then
                        If File.CreationTime < FechaInicial OrElse File.CreationTime > FechaFinal Then Continue For
                    End If
                    If Not (FechaInicial = Nothing) Then
                        If File.CreationTime < FechaInicial Then Continue For
                    End If
                    If Not (FechaFinal = Nothing) Then
                        If File.CreationTime > FechaFinal Then Continue For
                    End If
                    SetProgramMessage($"Procesando archivo {Counter} de {Files.Count}: {File.FullName}")
                    ' PrimeraParte: movemos a la tabla de fuente del libro de apoyo:
                    Dim BitacoraInfo As CLS_BitacoraInfo = Nothing
                    ' An exception raised while parsing the whole file jumps to the outer Catch.
                    ' That skips every row of the file and moves the file to the error folder when
                    ' moving is enabled.
                    Dim SourceTable As DataTable = Me.ImportDocument(generalConfigInfo, File.FullName, ProcessedPath, ErrorPath, BitacoraInfo)
                    SetProgramMessage($"Comprobantes encontrados: {SourceTable.Rows.Count}")
                    Dim FileCounter As Integer = 1
                    For Each Row As DataRow In SourceTable.Rows
                        ' Each row has its own Try, so one failing receipt is logged and the
                        ' remaining rows of the same file are still imported.
                        Try
                            Me.ImportComprobante(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                            ' Import writes its outcome into ResultMessage instead of throwing, so
                            ' this line reports both successes and rejections.
                            SetProgramMessage($"Importado ({FileCounter})({Row("uuid").ToString})... {Row("ResultMessage").ToString}")
                        Catch ex As Exception
                            SetProgramMessage($"Importado ({FileCounter})({Row("uuid").ToString})... {ex.Message}")
                        End Try
                        FileCounter += 1
                    Next
                Catch ex As Exception
                    SetProgramMessage($"Error al procesar archivo: {ex.Message}")
                    ' The file is moved from its own subdirectory. Because of the recursive
                    ' search, this can be below the branch folder.
                    If MoveFiles Then MoverToErrorPath(File.DirectoryName, ErrorPath, File.Name)
                Finally
                    ' A message that is exactly a newline is written without a timestamp, which
                    ' leaves a blank separator line between files in the log.
                    SetProgramMessage(Environment.NewLine)
                End Try
                Counter += 1
            Next
        End Sub
        ''' <summary>
        ''' Se realizó modificación para importar también los documentos de recepción
        ''' </summary>
        ''' <param name="Row"></param>
        ''' <param name="Counter"></param>
        ''' <param name="BitacoraInfo"></param>
        ''' <param name="ProcessedPath"></param>
        ''' <param name="ErrorPath"></param>
        ''' <remarks></remarks>
        Private Sub ImportComprobante(ByVal Row As DataRow, ByVal Counter As Integer, ByVal BitacoraInfo As CLS_BitacoraInfo, ByVal ProcessedPath As String, ByVal ErrorPath As String)
            ' The global connection string is saved here and restored in Finally, so each row
            ' starts from the system database, even after an exception.
            Dim DbC As String = Nothing
            Try
                'SegundaParte: recorremos la tabla de fuente y la implementamos 
                DbC = [GLOBAL].CONFIG.SystemConnectionString
                ' One log entry object is shared by every Import call for this row.
                BitacoraInfo = New CLS_BitacoraInfo
                Dim ComConBAL As New CLS_ComConBAL
                Dim ComConInfo As New List(Of CLS_CompConInfo)
                'emisor
                Dim ComConEmisor As String = ""
                'receptor
                Dim ComConReceptor As String = ""
                ' A failure while reading the RFC-to-connection list is swallowed. Both connection
                ' strings then stay empty, and the row goes to the default database.
                Try
                    ComConInfo = ComConBAL.GetEntityObjects
                    ' The Object cell is compared with the RFC string. If several entries share an
                    ' RFC, the last one in the list wins.
                    For Each ComConI As CLS_CompConInfo In ComConInfo
                        If ComConI.RFC = Row("RFCEmisor") Then ComConEmisor = ComConI.Conn
                        If ComConI.RFC = Row("RFCReceptor") Then ComConReceptor = ComConI.Conn
                    Next
                Catch ex As Exception

                End Try
                ' There are three cases. With no match, the row is imported into the current
                ' database. With one match, it is imported once into that database. When both RFCs
                ' match, the row is imported twice, once per connection. If both RFCs map to the
                ' same connection, the second pass finds the UUID already stored.
                If ComConEmisor = "" And ComConReceptor = "" Then Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                If ComConEmisor <> "" Then
                    [GLOBAL].CONFIG.SystemConnectionString = ComConEmisor
                    Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                End If
                If ComConReceptor <> "" Then
                    [GLOBAL].CONFIG.SystemConnectionString = ComConReceptor
                    Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                End If
            Finally
                [GLOBAL].CONFIG.SystemConnectionString = DbC
            End Try
        End Sub

        ''' <summary>
        ''' All lookups and saves use whatever connection string ImportComprobante has placed in the
        ''' global configuration.
        ''' </summary>
        Private Sub Import(ByVal Row As DataRow, ByVal Counter As Integer, ByVal BitacoraInfo As CLS_BitacoraInfo, ByVal ProcessedPath As String, ByVal ErrorPath As String)
            Dim BALgMaestra As New CLS_gMaestraBAL
            Dim gComprobanteInfo As CLS_gComprobanteInfo = Nothing
            Dim BALgComprobante As New CLS_gComprobanteBAL
            Dim BALbitacora As New CLS_BitacoraBAL
            Dim BALgTraslados As New CLS_gTrasladosBAL
            Dim BALgRetenciones As New CLS_gRetencionesBAL
            Dim BALioXML As New CLS_IoXMLBAL
            Dim gMaestra_Id As Integer = 0
            Try
                ' Verificamos si existe el comprobante
                Dim GMInfo As CLS_gMaestraInfo = BALgMaestra.GetEntityObjectsByUUID(Row("UUID"))
                ' A new receipt gets an unsaved master object. CreategMaestraObject maps the row's
                ' text values back to typed fields.
                If GMInfo Is Nothing Then ' creamos objeto
                    GMInfo = CreategMaestraObject(Row)
                Else
                    ' A master record that already exists keeps its id, so the receipt is attached
                    ' to it instead of creating a second master.
                    gMaestra_Id = GMInfo.ID
                    gComprobanteInfo = BALgComprobante.GetEntityObject(gMaestra_Id)
                End If

                ' This branch runs when there is no master, or when a master exists without a
                ' receipt. Only an existing receipt leads to the "already exists" branch.
                If gComprobanteInfo Is Nothing Then
                    ' This check compares against the company info of the database currently
                    ' selected, or the one loaded at the start of the run if none is found.
                    Dim CompaniaActual As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}.GetCompaniaInfo()
                    If CompaniaActual Is Nothing Then CompaniaActual = Me.CompanyInfo
                    ' A receipt is stored only when the selected company is its issuer or its
                    ' receiver, whichever database is currently connected.
                    If CompaniaActual.Rfc = Row("RFCEmisor") OrElse CompaniaActual.Rfc = Row("RFCReceptor") Then
                        gComprobanteInfo = New CLS_gComprobanteInfo
                        With gComprobanteInfo
                            ' The layout carries no address, seal or certificate data, so those
                            ' fields are saved as empty strings, and the discount is saved as
                            ' zero.
                            .CondicionesDePago = ""
                            .Descuento = 0.0
                            .EmisorCalle = ""
                            .EmisorCodigoPostal = ""
                            .EmisorColonia = ""
                            .EmisorEstado = ""
                            .EmisorMunicipio = ""
                            .EmisorNoExterior = ""
                            .EmisorPais = ""
                            .EmisorRazonSocial = Row("RazonSocialEmisor")
                            .EmisorRFC = Row("RFCEmisor")
                            .InvoiceDate = Row("FechaFacturacion")
                            ' FechaTimbrado comes out of the String column, so it is converted
                            ' back with CDate.
                            .FechaTimbrado = CDate(Row("FechaTimbrado"))
                            .Folio = Row("Folio")
                            .FormaDePago = Row("FormaDePago")
                            ' The master is saved only when it did not exist before. The value
                            ' Save returns becomes the link id, so this save happens while the
                            ' With block is being filled.
                            .IdgMaestra = If(gMaestra_Id > 0, gMaestra_Id, BALgMaestra.Save(GMInfo, Row("FullFileName"), Nothing))
                            .NoCertificadoSAT = ""
                            .ReceptorCalle = ""
                            .ReceptorCodigoPostal = ""
                            .ReceptorColonia = ""
                            .ReceptorEstado = ""
                            .ReceptorMunicipio = ""
                            .ReceptorNoExterior = ""
                            .ReceptorPais = ""
                            .ReceptorRazonSocial = Row("RazonSocialReceptor")
                            .ReceptorRFC = Row("RFCReceptor")
                            .SelloCFD = ""
                            .SelloSAT = ""
                            .Serie = Row("Serie")
                            .Subtotal = CDbl(Row("Subtotal"))
                            .Total = CDbl(Row("Total"))
                            .UUID = Row("UUID").ToString.ToUpper
                        End With
                        ' ResultMessage is set only after SaveLayout returns. If the save throws,
                        ' the Catch records the error message instead.
                        BALgComprobante.SaveLayout(gComprobanteInfo)
                        Row("ResultMessage") = "Importado ok"
                        BitacoraInfo.IdgMaestra = gComprobanteInfo.IdgMaestra
                        BitacoraInfo.Message = Row("ResultMessage")
                    Else
                        ' Rejected rows get IsValid 2. That value is distinct from the "1" and "0"
                        ' written by cargaSourceTable, so rejections can be told apart from parser
                        ' validity.
                        Row("ResultMessage") = "El comprobante no fue emitido por ni para esta empresa"
                        Row("IsValid") = 2
                        BitacoraInfo.IdgMaestra = gMaestra_Id
                        BitacoraInfo.Message = Row("ResultMessage")
                        ' With empty paths this move does nothing. Otherwise it looks for the file
                        ' under the processed folder and moves it to the error folder.
                        Me.MoverArchivoExcepcion(ProcessedPath, ErrorPath, Row("FileName"))
                    End If
                Else
                    Row("ResultMessage") = $"Ya existe el comprobante {Row("Serie")}-{Row("Folio")}"
                    Row("IsValid") = 2
                    BitacoraInfo.IdgMaestra = gMaestra_Id
                    BitacoraInfo.Message = Row("ResultMessage")
                    Me.MoverArchivoExcepcion(ProcessedPath, ErrorPath, Row("FileName"))
                End If
            Catch ex As Exception
                ' Exceptions are recorded on the row and not rethrown. ProcessFiles therefore logs
                ' this text as the row's result.
                Row("ResultMessage") = ex.Message
                Row("IsValid") = 2
                BitacoraInfo.Message = Row("ResultMessage")
            Finally
                ' The log entry is saved on every path, once per Import call. A row imported into
                ' two databases produces two saves.
                BALbitacora.Save(BitacoraInfo)
            End Try
        End Sub

        ''' <summary>
        ''' Builds one source-table row from a parsed record. The year and month columns follow the
        ''' TipoFecha setting of the general configuration.
        ''' </summary>
        Private Function cargaSourceTable(ByVal gMaestra As CLS_gMaestraInfo, ByVal DT As DataTable, ByVal FilePath As String) As DataRow
            Dim dR As DataRow = DT.NewRow()
            Dim FI As New IO.FileInfo(FilePath)
            Dim fileName As String = FI.Name
            'Busqueda en la configuracion de la fecha idemando deacuerdo a la config general [tipofecha]
            Dim Anio As Integer
            Dim Mes As String = ""
            Dim Configuracion_general_BAL As New Facturak.Data.CLS_GeneralConfigDAL
            ' The general configuration is read again for every record through the data-access
            ' class, separately from the field loaded at startup.
            Dim Configuracion As CLS_GeneralConfigInfo = Configuracion_general_BAL.GetEntityObjects

            ' With no configuration, Anio stays 0 and Mes stays empty.
            If Configuracion IsNot Nothing Then
                ' Only the exact text "Fecha de Timbrado" selects the stamping date, and any other
                ' value uses the invoice date. For example, a stamping date in month 3 gives Mes
                ' "Marzo".
                If Configuracion.TipoFecha = "Fecha de Timbrado" Then
                    Anio = Year(gMaestra.FechaTimbrado)
                    Mes = MesEsp(Month(gMaestra.FechaTimbrado))
                Else
                    Anio = Year(gMaestra.FechaFacturacion)
                    Mes = MesEsp(Month(gMaestra.FechaFacturacion))
                End If
            End If
            With gMaestra
                dR("FechaFacturacion") = .FechaFacturacion
                dR("FechaTimbrado") = .FechaTimbrado
                ' The parser's Boolean is stored as "1" or "0". Import later overwrites it with 2
                ' for rejected rows.
                dR("IsValid") = If(.IsValid, "1", "0")
                dR("Origen") = .Origen
                dR("uuid") = .uuid.ToUpper
                dR("Serie") = .Serie
                dR("RFCEmisor") = .RFCEmisor
                dR("RFCReceptor") = .RFCReceptor
                dR("RazonSocialEmisor") = .RazonSocialEmisor
                dR("RazonSocialReceptor") = .RazonSocialReceptor
                dR("Subtotal") = .Subtotal
                dR("FullFileName") = FilePath
                dR("Iva") = .Iva
                dR("Total") = .Total
                dR("XML") = ""
                dR("Folio") = .Folio
                ' TipoComprobante is uppercased here before CreategMaestraObject reads it back
                ' from the row.
                dR("TipoComprobante") = .TipoComprobante.ToUpper
                dR("ResultMessage") = ""
                dR("FileName") = fileName
                dR("IdBitacora") = ""
                dR("Anio") = Anio
                dR("Mes") = Mes
                dR("Moneda") = .Moneda
                dR("TipoCambio") = .TipoDeCambio
                dR("Sucursal") = ""
                dR("Version") = .Version
                dR("FormaDePago") = .FormaDePago
                dR("MetodoDePago") = .MetodoDePago
                dR("TipoNomina") = .TipoNomina
                dR("ClaveNomina") = .ClaveNomina
                dR("PeriocidadPago") = .PeriodicidadPago
                dR("Cancelado") = .Cancelado
            End With
            Return dR
        End Function

        ''' <summary>
        ''' Shared because it reads only the row and library classes. A Nothing row returns Nothing,
        ''' and any exception during the mapping is thrown again to Import.
        ''' </summary>
        Private Shared Function CreategMaestraObject(ByVal Row As DataRow) As CLS_gMaestraInfo
            'Convertimos los datos del archivo al objeto de entidad
            Try
                If Not (Row Is Nothing) Then
                    Dim gMaestraInfo As New CLS_gMaestraInfo
                    Dim BALAgrupaciones As New CLS_AgrupacionesBAL
                    With gMaestraInfo
                        .FechaTimbrado = Row("FechaTimbrado")
                        .Folio = If(Row("Folio") IsNot DBNull.Value, Row("Folio").ToString.Trim, "")
                        .FechaFacturacion = Row("FechaFacturacion")
                        .Iva = Row("Iva")
                        ' The comparison ignores case and accepts singular or plural. For example,
                        ' "PROVEEDOR" becomes "Proveedores". An unlisted origin leaves Origen
                        ' unset, which also affects the grouping lookup below.
                        Select Case Row("Origen").ToString.ToLower
                            Case "cliente", "clientes"
                                .Origen = "Clientes"
                            Case "proveedor", "proveedores"
                                .Origen = "Proveedores"
                            Case "pagos"
                                .Origen = "Pagos"
                            Case "recibonomina"
                                .Origen = "Recibos de Nómina"
                        End Select
                        .RazonSocialEmisor = Row("RazonSocialEmisor").ToString.Trim
                        .RazonSocialReceptor = Row("RazonSocialReceptor").ToString.Trim
                        .RFCEmisor = Row("RFCEmisor").ToString.Trim
                        .RFCReceptor = Row("RFCReceptor").ToString.Trim
                        .Serie = If(Row("Serie") IsNot DBNull.Value, Row("Serie").ToString, "")
                        .Subtotal = Row("Subtotal")
                        .Total = Row("Total")
                        .uuid = Row("uuid").ToString.ToUpper
                        .XML = Row("XML").ToString
                        .VersionCFDI = Row("Version").ToString
                        .ClaveNomina = Row("ClaveNomina")
                        .TipoNomina = Row("TipoNomina")
                        ' The one-letter codes map to lowercase names. For example, " N " is
                        ' trimmed to "N" and becomes "nomina". Any other value is lowercased as
                        ' is, so "INGRESO" becomes "ingreso".
                        If Trim(Row("TipoComprobante")) = "I" Then
                            .TipoComprobante = "ingreso"
                        ElseIf Trim(Row("TipoComprobante")) = "E" Then
                            .TipoComprobante = "egreso"
                        ElseIf Trim(Row("TipoComprobante")) = "T" Then
                            .TipoComprobante = "traslado"
                        ElseIf Trim(Row("TipoComprobante")) = "N" Then   '' si es la generacion es espacio entre el tipo es igual al original 
                            .TipoComprobante = "nomina"
                        ElseIf Trim(Row("TipoComprobante")) = "P" Then   '' si es la generacion es espacio entre el tipo es igual al original 
                            .TipoComprobante = "pago"
                        Else
                            .TipoComprobante = Row("TipoComprobante").ToString.ToLower
                        End If
                        .Año = Row("Anio")
                        .Mes = Row("Mes")
                        .Moneda = Row("Moneda").ToString.Trim
                        ' A non-numeric exchange rate, including an empty cell, leaves
                        ' TipoDeCambio at its default.
                        If IsNumeric(Row("TipoCambio")) Then .TipoDeCambio = If(IsDBNull(Row("TipoCambio")), 0, Row("TipoCambio"))
                        .Informacion = "No se ha validado este documento."
                        ' The unclassified grouping is found through a fallback chain. First the
                        ' exact type is tried, then "egreso" for payroll code N, and finally
                        ' "ingreso". If all three return Nothing, AgrupacionId is left unset.
                        Dim Agrupacion As CLS_AgrupacionesInfo = BALAgrupaciones.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)
                        If Trim(Row("TipoComprobante")) = "N" Then ' si es Nomina es porque es un egreso
                            If Agrupacion Is Nothing Then Agrupacion = BALAgrupaciones.GetAgrupacionSinClasificar(.Origen, "egreso")
                        End If
                        If Agrupacion Is Nothing Then Agrupacion = BALAgrupaciones.GetAgrupacionSinClasificar(.Origen, "ingreso")
                        If Agrupacion IsNot Nothing Then .AgrupacionId = Agrupacion.Id
                        .FormaDePago = Row("FormaDePago")
                        .MetodoDePago = Row("MetodoDePago")
                    End With
                    Return gMaestraInfo
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Maps month numbers 1 to 12 to Spanish month names. Any other number returns an empty
        ''' string.
        ''' </summary>
        Private Function MesEsp(ByVal Op As Integer) As String
            Dim respuesta As String = ""
            Select Case Op
                Case 1
                    respuesta = "Enero"
                Case 2
                    respuesta = "Febrero"
                Case 3
                    respuesta = "Marzo"

                Case 4
                    respuesta = "Abril"

                Case 5
                    respuesta = "Mayo"

                Case 6
                    respuesta = "Junio"

                Case 7
                    respuesta = "Julio"

                Case 8
                    respuesta = "Agosto"

                Case 9
                    respuesta = "Septiembre"

                Case 10
                    respuesta = "Octubre"

                Case 11
                    respuesta = "Noviembre"

                Case 12
                    respuesta = "Diciembre"

            End Select

            Return respuesta
        End Function

        ''' <summary>
        ''' Looks for the file in a subfolder of ProcessedPath named with an underscore, the year
        ''' and the month of the current time. It then moves the file into the matching subfolder of
        ''' ErrorPath and replaces any file with the same name there. Errors are only logged, so a
        ''' failed move never stops the import.
        ''' </summary>
        Private Sub MoverArchivoExcepcion(ByVal ProcessedPath As String, ByVal ErrorPath As String, ByVal FileName As String)
            Try
                If String.IsNullOrWhiteSpace(ProcessedPath) OrElse String.IsNullOrWhiteSpace(ErrorPath) Then Return
                If Not String.IsNullOrWhiteSpace(FileName) Then
                    Dim DirectoryPath As String = IO.Path.Combine(ProcessedPath, Format(Now, "_yyyyMM"))
                    Dim DirectoryPathErrors As String = IO.Path.Combine(ErrorPath, Format(Now, "_yyyyMM"))
                    ' Only the error subfolder is created. A missing processed subfolder simply
                    ' means the file is not found and nothing moves.
                    If Not IO.Directory.Exists(DirectoryPathErrors) Then
                        IO.Directory.CreateDirectory(DirectoryPathErrors)
                    End If
                    Dim FilePath As String = IO.Path.Combine(DirectoryPath, FileName)
                    Dim FilePathError As String = IO.Path.Combine(DirectoryPathErrors, FileName)
                    If IO.File.Exists(FilePath) Then
                        If IO.File.Exists(FilePathError) Then
                            IO.File.Delete(FilePathError)
                        End If
                        IO.File.Move(FilePath, FilePathError)
                    End If
                End If
            Catch ex As Exception
                SetProgramMessage(($"Error al tratar de mover archivo: {ex.Message}"))
            End Try
        End Sub

        ''' <summary>
        ''' Moves the file from its original directory into the error folder's current year-month
        ''' subfolder and replaces any earlier copy. Failures are logged and not thrown.
        ''' </summary>
        Private Sub MoverToErrorPath(ByVal FilePath As String, ByVal ErrorPath As String, ByVal FileName As String)
            Try
                If String.IsNullOrWhiteSpace(FilePath) OrElse String.IsNullOrWhiteSpace(ErrorPath) Then Return
                If Not String.IsNullOrWhiteSpace(FileName) Then
                    Dim DirectoryPathErrors As String = IO.Path.Combine(ErrorPath, Format(Now, "_yyyyMM"))
                    If Not IO.Directory.Exists(DirectoryPathErrors) Then
                        IO.Directory.CreateDirectory(DirectoryPathErrors)
                    End If
                    Dim FileName_Path As String = IO.Path.Combine(FilePath, FileName)
                    Dim FilePathError As String = IO.Path.Combine(DirectoryPathErrors, FileName)
                    If IO.File.Exists(FileName_Path) Then
                        If IO.File.Exists(FilePathError) Then
                            IO.File.Delete(FilePathError)
                        End If
                        IO.File.Move(FileName_Path, FilePathError)
                    End If
                End If
            Catch ex As Exception
                SetProgramMessage($"Error al tratar de mover archivo: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Appends to one log file per day named LOG_GAV_ plus the date, inside a GuardataTMP
        ''' folder. That folder sits under ExecutionPath when it is set, otherwise under the
        ''' process's current directory.
        ''' </summary>
        Private Sub SetProgramMessage(ByVal msg As String)
            Try
                Dim ApplicationPath As String = System.Environment.CurrentDirectory
                Dim WorkingPath As String = IO.Path.Combine(ApplicationPath, "GuardataTMP")
                If Not String.IsNullOrWhiteSpace(Me.ExecutionPath) Then WorkingPath = IO.Path.Combine(ExecutionPath, "GuardataTMP")
                Dim FileName As String = $"LOG_GAV_{Now.ToString("yyyyMMdd")}.txt"
                If Not IO.Directory.Exists(WorkingPath) Then IO.Directory.CreateDirectory(WorkingPath)
                ' Each message gets a time prefix with milliseconds and ends with a newline.
                Dim msgString As String = $"{Now.ToString("HH:mm:ss fff")} - {msg}{Environment.NewLine}{String.Empty}"
                If msg = Environment.NewLine Then
                    msgString = msg
                End If
                IO.File.AppendAllText(IO.Path.Combine(WorkingPath, FileName), msgString)
            Catch ex As Exception
                System.Console.WriteLine($"Log: {ex.Message}")
            End Try
        End Sub

    End Class
End Namespace
