' Imports a single electronic tax invoice XML file into the Guardata books, staging every record
' in in-memory DataTables before one bulk insert. ImportDocument first turns the file into a row
' of parsed values. The code then rejects duplicates by UUID, loads the file as a version 3.3 or
' 3.2 comprobante, and calls BuildDataBooksG to fill the books registered in DataAccess.BooksList.
' Payroll receipts go into the gRecibos table and can clone master and comprobante rows. The
' DataAccess counters (IdMaestra, IdComprobante, IdRecibo and others) are shared across all these
' steps as the next NUM_DOC values, and later code reads counter minus one as the index of the
' newest row. A log entry is saved whether or not the build succeeds, and InsertBooksG runs only
' when the UUID reached DocumentosInsertados.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports DevExpress.XtraEditors
Imports System.IO
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports CFDLib
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Namespace Forms
    Partial Public Class BulkXmlImportForm
        Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Methods "
#Region "Funciones Agregadas"

        ''' <summary>
        ''' Imports one electronic tax invoice XML file. It rejects the file when ImportDocument
        ''' reports a problem or the UUID already exists. Otherwise it builds master, voucher, tax,
        ''' payment and payroll rows in in-memory tables, saves a log entry, and then inserts all
        ''' tables in one bulk call. Exceptions that escape the inner steps are caught by the outer
        ''' handler and shown to the user.
        ''' </summary>
        Private Sub ImportarXMLBULKNormal(ByVal FilePath As String, ByVal MoveXML As Boolean)
            ' Everything below runs inside this Try, so a rejected file, a build error and a
            ' failed bulk insert all end in the same message box at the end. Nothing is returned
            ' to the caller, and the user sees only ex.Message.
            Try
                ' FileToProcessFullPath is assigned from FilePath inside the inner Try. UUID is
                ' captured from gMaestraInfo.uuid right after the version branch, before the
                ' payment loop can add suffixes to that property, so DocumentosInsertados always
                ' gets the UUID as it came from the file.
                Dim FileToProcessFullPath As String = String.Empty
                Dim UUID As String = String.Empty
                Dim IncluirTimbre As Boolean = False
                Dim IncluirOrigenCFD As Boolean = False
                Dim IncluirCadenaOriginal As Boolean = False
                Dim ComplementoComercioExteriorCheck As Boolean = False
                Dim ComercioExteriorEmpresaCheck As Boolean = False
                Dim CancelacionaCheck As Boolean = False
                Dim AddendaNumOrdenChecked As Boolean = False
                ' LogEntity is handed to ImportDocument and filled again in the inner Finally
                ' block before it is saved. If it comes back as Nothing, the Finally block creates
                ' a fresh instance so the log can still be written.
                Dim LogEntity As New CLS_BitacoraInfo
                Dim LogBusiness As New CLS_BitacoraBAL
                ' This first instance only carries the raw XML text into CreategComprobanteObject.
                ' Both version branches then replace it with the object that CreategMaestraObject
                ' builds from the parsed row, and that replacement is the object the books and
                ' payroll code use.
                Dim gMaestraInfo As New CLS_gMaestraInfo
                Dim gMaestraBusiness As New CLS_gMaestraBAL
                ' gMaestraDA and gComprobanteDA supply the book names used to fetch schemas and
                ' register books, and gMaestraDA also extracts taxes and payments. The instance
                ' that holds the staged tables and counters is the separate DataAccess object
                ' created further down.
                Dim gMaestraDA As New CLS_gMaestraDAL
                Dim gComprobanteDA As New CLS_gComprobanteDAL
                Dim CompaniaBal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim CompaniaInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                ' AddendaDatos and vales_del_despenso start as empty objects. The version branches
                ' replace them. The per-payment builds of version 3.3 pass Nothing in their place,
                ' so only a single build call carries addenda and food-voucher data.
                Dim AddendaDatos As New CLS_AddendaNumOrden_Info
                Dim vales_del_despenso As New Complementos.CLS_ValesDeDespensa_Info
                ' This company record becomes XMLBusiness.FacturakInfo. Only XMLBusiness gets it;
                ' ComprobanteXMLBusiness is created without it.
                CompaniaInfo = CompaniaBal.GetCompaniaInfo
                ' This list is the gate for the bulk insert. The file's UUID is added only after
                ' every build step and the payroll step have finished without throwing, so one
                ' file yields at most one entry. An empty list means nothing is written to the
                ' database.
                Dim DocumentosInsertados As New List(Of String)
                ' Each GetTableSchemaG call returns the table layout for a book, keyed by book
                ' name and a level string: "1" for a header table and "2" for a detail table. The
                ' rows are filled later by BuildDataBooksG and by the payroll code.
                Dim GMaestraDT As DataTable = gMaestraBusiness.GetTableSchemaG(gMaestraDA.BookName, "1")
                Dim gComprobanteDT As DataTable = gMaestraBusiness.GetTableSchemaG(gComprobanteDA.BookName, "1")
                ' The detail schema is requested with the header book name and level "2", but it
                ' is registered below under BookDetailName. The payroll code finds it by the
                ' literal "gComprobanteDET".
                Dim gComprobanteDetDT As DataTable = gMaestraBusiness.GetTableSchemaG(gComprobanteDA.BookName, "2")
                Dim gTrasladosDT As DataTable = gMaestraBusiness.GetTableSchemaG("gTraslados", "1")
                Dim gRetencionesDT As DataTable = gMaestraBusiness.GetTableSchemaG("gRetenciones", "1")
                Dim gComplementoPagoDT As DataTable = gMaestraBusiness.GetTableSchemaG("ComplementosPagosPago", "1")
                Dim gcomplementoPagoDoctoRelacionadoDT As DataTable = gMaestraBusiness.GetTableSchemaG("ComplementosPagosDoctoRelacionado", "1")
                Dim gcomplementoPagoImpuestosDT As DataTable = gMaestraBusiness.GetTableSchemaG("ComplementosPagosImpuestos", "1")
                Dim gcomplementoPagoTrasladoDT As DataTable = gMaestraBusiness.GetTableSchemaG("ComplementosPagosTraslado", "1")
                Dim gcomplementoPagoRetencionDT As DataTable = gMaestraBusiness.GetTableSchemaG("ComplementosPagosRetencion", "1")
                Dim gBitacora As DataTable = gMaestraBusiness.GetTableSchemaG("gBitacora", "1")
                Dim gReciboDT As DataTable = gMaestraBusiness.GetTableSchemaG("gRecibos", "1")
                Dim gComercioExteriorDT As DataTable = gMaestraBusiness.GetTableSchemaG("gComercioExterior", "1")
                Dim gcomercioExteriorMercanciaDT As DataTable = gMaestraBusiness.GetTableSchemaG("gComercioExteriorMercancia", "1")
                Dim gMercanciaDescripcionEspecificaDT As DataTable = gMaestraBusiness.GetTableSchemaG("gMercanciaDescripcionEspecifica", "1")
                ' gAddendaNumOrden is assigned only under IsMisatix. Its registration in
                ' BooksList sits under the same check, and the two must stay in step.
                Dim gAddendaNumOrden As DataTable
                If IsMisatix Then
                    gAddendaNumOrden = gMaestraBusiness.GetTableSchemaG("AddendaNumOrden", "1")
                End If
                ' The food-voucher header and detail use the same book name with levels "1" and
                ' "2". They are registered as "ValesDeDespensa" and "ValesDeDespensaDET".
                Dim gValesDeDespensa_Dt As DataTable = gMaestraBusiness.GetTableSchemaG("ValesDeDespensa", "1")
                Dim gValesDeDespensaDET_Dt As DataTable = gMaestraBusiness.GetTableSchemaG("ValesDeDespensa", "2")
                Dim XMLResultados As New DataTable
                Dim XMLValidations As New DataTable
                XMLValidations.Columns.Add("File")
                XMLValidations.Columns.Add("UUID")

                ' A null or empty path skips the whole import silently. No log entry is written
                ' and no message is shown.
                If Not String.IsNullOrEmpty(FilePath) Then
                    ' IIf evaluates both arguments, so the button-edit text is read even when
                    ' MoveXML is False; in that case the result is an empty string. IIf returns
                    ' Object, which is converted to String on assignment. ErrorPath is only passed
                    ' on to ImportDocument.
                    Dim ErrorPath As String = IIf(MoveXML, ImportErrorPathButtonEdit.Text, String.Empty)
                    Dim ProcessedPath As String = IIf(MoveXML, ImportProcesedPathButtonEdit.Text, String.Empty)
                    Dim gBusiness As New CLS_GeneralConfigBAL
                    ' The general configuration is used only as the first argument to
                    ' ImportDocument.
                    Dim configgeneraleInfo As CLS_GeneralConfigInfo = gBusiness.GetGeneralConfig()
                    Dim gtrasladosInfo As New CLS_gTrasladosInfo
                    Dim gRetencionesInfo As New CLS_gRetencionesInfo
                    ' n is used only for the splash-screen text, where the total is the literal 1.
                    ' With n = 1 the description reads "1 de 1".
                    Dim n As Integer = 1
                    Dim msg As String = String.Empty
                    Dim InsertStatus As Integer = 1
                    Dim insertmessage As String = String.Empty

                    ' DataAccess owns the registered books and the running counters for this file.
                    ' IsMisatix is copied onto it here, so its own handling of the addenda book
                    ' follows the same flag as the form.
                    Dim DataAccess As New CLS_gMaestraDAL With {.IsMisatix = IsMisatix}
                    DataAccess.BooksList = New List(Of CLS_gMaestraDAL.GuardataBooks)
                    ' Books are later looked up by name with List.Find, not by position. That only
                    ' works if the names registered here match the lookups: DataAccess.BookName
                    ' for the master book, "gComprobanteENC" and "gComprobanteDET" for the
                    ' comprobante books, and "gBitacora". If Find returns Nothing, the next
                    ' DataContent access throws and the file fails.
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(GMaestraDT, gMaestraDA.BookName))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gComprobanteDT, gComprobanteDA.BookName))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gComprobanteDetDT, gComprobanteDA.BookDetailName))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gTrasladosDT, "gTraslados"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gRetencionesDT, "gRetenciones"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gComplementoPagoDT, "ComplementosPagosPago"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gcomplementoPagoDoctoRelacionadoDT, "ComplementosPagosDoctoRelacionado"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gcomplementoPagoImpuestosDT, "ComplementosPagosImpuestos"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gcomplementoPagoTrasladoDT, "ComplementosPagosTraslado"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gcomplementoPagoRetencionDT, "ComplementosPagosRetencion"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gReciboDT, "gRecibos"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gBitacora, "gBitacora"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gComercioExteriorDT, "gComercioExterior"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gcomercioExteriorMercanciaDT, "gComercioExteriorMercancia"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gMercanciaDescripcionEspecificaDT, "gMercanciaDescripcionEspecifica"))
                    If IsMisatix Then
                        DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gAddendaNumOrden, "AddendaNumOrden"))
                    End If
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gValesDeDespensa_Dt, "ValesDeDespensa"))
                    DataAccess.BooksList.Add(DataAccess.AddDTToProcessG(gValesDeDespensaDET_Dt, "ValesDeDespensaDET"))
                    ' The counters start at zero and act as the next NUM_DOC for each book. The
                    ' payroll code treats IdMaestra - 1 and IdComprobante - 1 as row indexes into
                    ' the staged tables, which holds only while each counter equals its table's
                    ' row count. Any change to how rows are added must keep the two in step.
                    DataAccess.IdMaestra = 0
                    DataAccess.IdComprobante = 0
                    DataAccess.IdImpuestoTras = 0
                    DataAccess.IdImpuestoRet = 0
                    DataAccess.IdPago = 0
                    DataAccess.IdPagoDocto = 0
                    DataAccess.IdPagoImpuesto = 0
                    DataAccess.IdPagoRet = 0
                    DataAccess.IdPagoTras = 0
                    DataAccess.IdRecibo = 0
                    DataAccess.IdBitacora = 0
                    DataAccess.IdComercioExterior = 0
                    DataAccess.IdComercioExteriorMercancia = 0
                    DataAccess.IdMercanciaDescripcionEspecifica = 0
                    If IsMisatix Then
                        DataAccess.IdAddendanumOrden = 0
                    End If
                    DataAccess.IdValesDeDespensa = 0
                    DataAccess.IdValesDeDespensaDET = 0

                    Dim resultmessage As String = String.Empty
                    ' XMLBusiness carries the company record and is used for IsValid and, on
                    ' version 3.2, for SetImpuestoISH. Reading the file text and building the 3.3
                    ' comprobante go through the separate ComprobanteXMLBusiness instance.
                    Dim XMLBusiness As New CLS_IoXMLBAL With {
                        .FacturakInfo = CompaniaInfo
                    }
                    ' A non-empty ResultMessage from ImportDocument rejects the file. The throw
                    ' reaches the outer handler, which shows it, so no log entry is saved and
                    ' nothing is inserted.
                    Dim newrow As DataRow = Me.ImportDocument(configgeneraleInfo, FilePath, ErrorPath, LogEntity)

                    If Not String.IsNullOrEmpty(newrow("ResultMessage").ToString) Then
                        Throw New Exception(newrow("ResultMessage").ToString)
                    Else

                        ' parametros
                        ' _________________________________________________________________________
                        Try
                            ' Only the splash description is updated. The form's wait screen shows
                            ' "1 de 1" because this routine handles exactly one file.
                            SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1}", n, 1))
                            FileToProcessFullPath = FilePath
                            ' The UUID is trimmed before the lookup. On a duplicate, IsValid is
                            ' set to 2 and a Serie-Folio message is written. The throw then lands
                            ' in the Catch below, which overwrites ResultMessage with the
                            ' exception text, so the logged message is "El comprobante ya existe".
                            If gMaestraBusiness.ExistComprobante(newrow("UUID").ToString().Trim()) Then
                                newrow("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", newrow("Serie"), newrow("Folio"))
                                newrow("IsValid") = 2
                                Throw New System.Exception("El comprobante ya existe")
                            Else

                                ' A file that fails this check builds no records and raises an
                                ' exception. DocumentosInsertados stays empty, so the bulk insert
                                ' is skipped.
                                If XMLBusiness.IsValid(FileToProcessFullPath) Then
                                    ' "Procesando.." and "Creando detalle.." are progress texts on
                                    ' the row. On success the Finally block replaces them with
                                    ' "Importado ok". On failure the Catch replaces them with the
                                    ' error text.
                                    newrow("ResultMessage") = "Procesando.."

                                    ' Both comprobante objects start as empty instances. Only the
                                    ' one that matches the version is loaded from the file. The
                                    ' other stays empty and is never passed to the tax readers,
                                    ' because the If operator evaluates only the chosen branch.
                                    Dim xmlv3_3 As New Facturak.EntityObjects.cfdv3_3.Comprobante
                                    Dim xmlv3_2 As New Facturak.EntityObjects.cfdv3_2.Comprobante
                                    Dim ComprobanteXMLBusiness As New CLS_IoXMLBAL
                                    ' The raw file text is stored on the first gMaestraInfo so
                                    ' that CreategComprobanteObject can use it. It is read before
                                    ' the version branch, which replaces gMaestraInfo.
                                    gMaestraInfo.XML = ComprobanteXMLBusiness.ReadTextFile(FileToProcessFullPath, Nothing)

                                    Dim gcomprobanteInfo As New CLS_gComprobanteInfo
                                    ' This gives an initial comprobante object. The
                                    ' version-specific builders receive it and return the
                                    ' completed object.
                                    gcomprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Nothing, gMaestraInfo, 0)
                                    ' Setup gMaestraInfo 
                                    Dim version As String = newrow("Version")
                                    newrow("ResultMessage") = "Creando detalle.."
                                    If version = "3.3" Then
                                        xmlv3_3 = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileToProcessFullPath)
                                        ' The master object is rebuilt from the parsed row after
                                        ' the 3.3 load. Its uuid is what the duplicate-free path
                                        ' keeps as UUID and what the payment loop and the payroll
                                        ' code later extend with suffixes.
                                        gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(newrow)
                                        gcomprobanteInfo = ComprobanteXMLBusiness.CreategComprobanteObject3_3(gcomprobanteInfo, xmlv3_3, FileToProcessFullPath)
                                        UUID = gMaestraInfo.uuid

                                        ' Addenda data is read only under IsMisatix, matching the
                                        ' conditional addenda book.
                                        If IsMisatix Then
                                            AddendaDatos = GetAddendaNumOrden(gMaestraInfo, AddendaDatos)
                                        End If
                                        ' Food-voucher data is read in both branches whatever
                                        ' IsMisatix is. The result reaches the books only through
                                        ' a single BuildDataBooksG call, never through the
                                        ' per-payment calls.
                                        vales_del_despenso = GetComplementoValesDeDespensa(gMaestraInfo)

                                    Else
                                        xmlv3_2 = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileToProcessFullPath)
                                        gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(newrow)
                                        ' Only the 3.2 path calls SetImpuestoISH on the master
                                        ' object, and it does so before the comprobante is built
                                        ' from the same 3.2 document.
                                        XMLBusiness.SetImpuestoISH(gMaestraInfo, xmlv3_2)
                                        gcomprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(gcomprobanteInfo, xmlv3_2, FileToProcessFullPath)
                                        UUID = gMaestraInfo.uuid
                                        If IsMisatix Then
                                            AddendaDatos = GetAddendaNumOrden(gMaestraInfo, AddendaDatos)
                                        End If
                                        vales_del_despenso = GetComplementoValesDeDespensa(gMaestraInfo)

                                    End If

                                    Dim gTrasladosInfo_List As List(Of CLS_gTrasladosInfo)
                                    Dim gRetencionesInfo_List As List(Of CLS_gRetencionesInfo)
                                    Dim gPagos_List As List(Of Facturak.EntityObjects.Complementos.CLS_Pago)
                                    ' Taxes are read from the object the file was loaded into:
                                    ' any version other than "3.3" is built as 3.2 below.
                                    gTrasladosInfo_List = If(version = "3.3", gMaestraDA.GetImpuestosTrasladados33G(xmlv3_3), gMaestraDA.GetImpuestosTrasladados32G(xmlv3_2))
                                    gRetencionesInfo_List = If(version = "3.3", gMaestraDA.GetImpuestosRetenidos33G(xmlv3_3), gMaestraDA.GetImpuestosRetenidos32G(xmlv3_2))
                                    ' Payments are read only for 3.3. Other versions pass Nothing,
                                    ' which the single 3.2 build call below receives as its
                                    ' payments argument.
                                    gPagos_List = If(version = "3.3", gMaestraDA.GetPagosG(FileToProcessFullPath), Nothing)

                                    If version <> "3.3" Then
                                        ' For any version other than 3.3, one call builds every
                                        ' book, passing the file path, addenda and food vouchers.
                                        ' A non-empty return string is an error; it is thrown so
                                        ' the inner Catch records it, and DocumentosInsertados
                                        ' stays empty.
                                        Dim resultado As String = DataAccess.BuildDataBooksG(gMaestraInfo, gcomprobanteInfo, gTrasladosInfo_List, gRetencionesInfo_List, gPagos_List, ComplementoComercioExterior, FileToProcessFullPath, AddendaDatos, vales_del_despenso)
                                        If Not String.IsNullOrEmpty(resultado) Then
                                            Throw New Exception(resultado)
                                        End If
                                    End If

                                    ' Creando información adicional ________________________________________________________
                                    ' [27/01/2016]

                                    If version = "3.3" Then
                                        ' 3.3 hace 1 comprobante para cada pago
                                        If gPagos_List.Count = 0 Then
                                            ' A 3.3 file without payments is built exactly like
                                            ' the 3.2 case: one call that includes the file path,
                                            ' addenda and food vouchers.
                                            Dim resultado As String = DataAccess.BuildDataBooksG(gMaestraInfo, gcomprobanteInfo, gTrasladosInfo_List, gRetencionesInfo_List, gPagos_List, ComplementoComercioExterior, FileToProcessFullPath, AddendaDatos, vales_del_despenso)
                                            If Not String.IsNullOrEmpty(resultado) Then
                                                Throw New Exception(resultado)
                                            End If
                                        Else
                                            ' A 3.3 file with payments gets one build per payment,
                                            ' each given a list holding just that payment. With
                                            ' three payments and UUID U, the builds use U, U-1 and
                                            ' U-2. The same tax lists are passed on every
                                            ' iteration, while the file path is empty and addenda
                                            ' and vouchers are Nothing.
                                            Dim original_uuid As String = gMaestraInfo.uuid
                                            For x = 0 To gPagos_List.Count - 1
                                                Dim pago_list As New List(Of Facturak.EntityObjects.Complementos.CLS_Pago)
                                                pago_list.Add(gPagos_List(x))
                                                ' gMaestraInfo and gcomprobanteInfo are changed in
                                                ' place, so the first payment keeps the file's UUID.
                                                ' After the loop gMaestraInfo.uuid holds the last
                                                ' suffixed value, and the payroll code below reads
                                                ' that property. A failure mid-loop leaves earlier
                                                ' rows staged, but the bulk insert is skipped.
                                                If x > 0 Then
                                                    gMaestraInfo.uuid = String.Format("{0}-{1}", original_uuid, x.ToString)
                                                    gcomprobanteInfo.UUID = String.Format("{0}-{1}", original_uuid, x.ToString)
                                                End If
                                                Dim resultado As String = DataAccess.BuildDataBooksG(gMaestraInfo, gcomprobanteInfo, gTrasladosInfo_List, gRetencionesInfo_List, pago_list, ComplementoComercioExterior, "", Nothing, Nothing)
                                                If Not String.IsNullOrEmpty(resultado) Then
                                                    Throw New Exception(resultado)
                                                End If
                                            Next

                                        End If
                                    End If

                                    ' Creando Recibos ______________________________________________________________________
                                    ' [03/02/2016]

                                    Dim reciboDA As New CLS_ReciboBAL
                                    Dim comprobante32 As New Facturak.EntityObjects.cfdv3_2.Comprobante
                                    Dim nomina_list As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
                                    Dim nomina_entity As New CFDLib.Entities.NominaEntity
                                    ' Payroll receipts are built only when Origen equals this
                                    ' exact string, accent included. Any other origin skips
                                    ' straight to recording the UUID.
                                    If gMaestraInfo.Origen = "Recibos de Nómina" Then
                                        Dim errmsg As String = ""
                                        ' For 3.3, a 3.2-shaped comprobante is assembled from the
                                        ' 3.3 data so the receipt builders, which take a 3.2
                                        ' Comprobante, can be used for both versions. The
                                        ' complement's Any nodes are copied as they are, and the
                                        ' receiver address gets empty strings in every field.
                                        If version = "3.3" Then
                                            comprobante32.Complemento = New Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento
                                            comprobante32.Complemento.Any = xmlv3_3.Complemento.Any
                                            comprobante32.Emisor = New Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor With {.rfc = xmlv3_3.Emisor.Rfc, .nombre = xmlv3_3.Emisor.Nombre}
                                            comprobante32.Receptor = New Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor With {.rfc = xmlv3_3.Receptor.Rfc, .nombre = xmlv3_3.Receptor.Nombre}
                                            comprobante32.Receptor.Domicilio = New Facturak.EntityObjects.cfdv3_2.t_Ubicacion With {
                                                .calle = "",
                                                .noExterior = "",
                                                .noInterior = "",
                                                .referencia = "",
                                                .colonia = "",
                                                .localidad = "",
                                                .municipio = "",
                                                .estado = "",
                                                .pais = "",
                                                .codigoPostal = ""
                                            }
                                            comprobante32.serie = xmlv3_3.Serie
                                            comprobante32.folio = xmlv3_3.Folio
                                            comprobante32.Moneda = xmlv3_3.Moneda
                                            ' TipoCambio is turned into text because the 3.2
                                            ' object stores it as a string. The unit for each
                                            ' concept comes from ClaveUnidad.
                                            comprobante32.TipoCambio = xmlv3_3.TipoCambio.ToString
                                            comprobante32.metodoDePago = xmlv3_3.MetodoPago
                                            comprobante32.condicionesDePago = xmlv3_3.CondicionesDePago
                                            comprobante32.formaDePago = xmlv3_3.FormaPago
                                            comprobante32.subTotal = xmlv3_3.SubTotal
                                            comprobante32.total = xmlv3_3.Total

                                            comprobante32.Conceptos = New List(Of Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto)
                                            For Each concepto In xmlv3_3.Conceptos
                                                Dim concepto_32 As New Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto
                                                concepto_32.cantidad = concepto.Cantidad
                                                concepto_32.descripcion = concepto.Descripcion
                                                concepto_32.importe = concepto.Importe
                                                concepto_32.noIdentificacion = concepto.NoIdentificacion
                                                concepto_32.unidad = concepto.ClaveUnidad
                                                concepto_32.valorUnitario = concepto.ValorUnitario
                                                comprobante32.Conceptos.Add(concepto_32)
                                            Next
                                            ' Conceptos(0) must exist, because its description
                                            ' later becomes TipoNomina on every master row written
                                            ' by the payroll loop. A 3.3 payroll file without
                                            ' concepts would throw here.
                                            comprobante32.Conceptos(0).descripcion = xmlv3_3.Conceptos(0).Descripcion
                                        Else
                                            ' For 3.2 the loaded document is used directly, so any
                                            ' change to comprobante32 affects xmlv3_2 too.
                                            comprobante32 = xmlv3_2
                                        End If


                                        Dim ds As New DataSet
                                        ' DataSet.ReadXml infers tables from element names, so a
                                        ' "Nomina" table exists only when the file contains Nomina
                                        ' elements. The payroll version is taken from the first
                                        ' row's Version attribute.
                                        ds.ReadXml(FileToProcessFullPath)
                                        Dim nom_ds_list As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookDataset)
                                        Dim strVersion As String = String.Empty
                                        If ds IsNot Nothing AndAlso ds.Tables.Contains("Nomina") AndAlso ds.Tables("Nomina").Rows.Count > 0 Then
                                            If ds.Tables("Nomina").Columns.Contains("Version") Then
                                                ' "1.2" yields a list of book datasets, one for each
                                                ' payroll complement. Any other Version value is
                                                ' treated as "1.1" and yields a single dataset. If
                                                ' the Nomina table has no Version column, the list
                                                ' stays empty and no receipts are added.
                                                If ds.Tables("Nomina").Rows(0)("Version").ToString = "1.2" Then
                                                    strVersion = "1.2"
                                                    nom_ds_list = reciboDA.GetNomina12BookDataSet_List(FileToProcessFullPath, comprobante32, gMaestraInfo.uuid)
                                                Else
                                                    strVersion = "1.1"
                                                    Dim nom_ds As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = reciboDA.GetNominaBookDataSet(FileToProcessFullPath, comprobante32, gMaestraInfo.uuid)
                                                    nom_ds_list.Add(nom_ds)
                                                End If
                                            End If
                                        End If
                                        If nom_ds_list.Count > 0 Then
                                            Dim nomCont As Integer = 0
                                            For Each nom_item In nom_ds_list
                                                Dim version_n As String = strVersion
                                                ' ClaveNomina, FechaPago and PeriodicidadPago are
                                                ' read from the first header row of each dataset and
                                                ' later copied onto the master row. DBNull converts
                                                ' to an empty string, which leaves the value empty.
                                                Dim claveNomina As String = If(Not String.IsNullOrEmpty(nom_item.HeaderTable.Rows(0)("ClaveNomina").ToString), nom_item.HeaderTable.Rows(0)("ClaveNomina").ToString, String.Empty)
                                                If nomCont > 0 Then
                                                    ' For every dataset after the first, the hyphen-free
                                                    ' UUID inside the key gets the dataset index
                                                    ' appended. For UUID AB-CD, a key containing ABCD
                                                    ' becomes ABCD1 for the second dataset and ABCD2 for
                                                    ' the third.
                                                    claveNomina = claveNomina.Replace(gMaestraInfo.uuid.Replace("-", ""), String.Format("{0}{1}", gMaestraInfo.uuid.Replace("-", ""), nomCont.ToString))
                                                End If
                                                ' Convert.ToDateTime uses the current culture. The
                                                ' "H" specifier writes the hour without a leading
                                                ' zero.
                                                Dim fechaPago As String = If(Not String.IsNullOrEmpty(nom_item.HeaderTable.Rows(0)("FechaPago").ToString), System.Convert.ToDateTime(nom_item.HeaderTable.Rows(0)("FechaPago")).ToString("yyyy-MM-dd H:mm:ss"), String.Empty)
                                                Dim periodicidadPago_cve As String = If(Not String.IsNullOrEmpty(nom_item.HeaderTable.Rows(0)("PeriodicidadPago").ToString), nom_item.HeaderTable.Rows(0)("PeriodicidadPago").ToString, String.Empty)
                                                ' Each header row becomes one gRecibos row. Its
                                                ' NUM_DOC comes from IdRecibo, which is incremented
                                                ' after every add, so numbering runs on across all
                                                ' datasets of the file.
                                                For Each row As DataRow In nom_item.HeaderTable.Rows
                                                    Dim newRowNomRecibos = gReciboDT.NewRow
                                                    newRowNomRecibos("NUM_DOC") = DataAccess.IdRecibo
                                                    newRowNomRecibos("CVE_BLOQ") = 0
                                                    newRowNomRecibos("FHA_ALTA") = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss")
                                                    newRowNomRecibos("USUARIO") = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales
                                                    newRowNomRecibos("NUMDOCPADRE") = 0
                                                    newRowNomRecibos("BLQPADRE") = 0
                                                    newRowNomRecibos("CONT_ENC") = 1
                                                    newRowNomRecibos("ClaveNomina") = claveNomina
                                                    newRowNomRecibos("ComprobanteBookId") = 0
                                                    ' The first dataset points at the comprobante row
                                                    ' the build step just wrote (IdComprobante - 1).
                                                    ' Later datasets point at IdComprobante, the row the
                                                    ' cloning block below is about to add. With
                                                    ' IdComprobante = 1, the first receipts get 0 and
                                                    ' the second dataset's receipts get 1.
                                                    newRowNomRecibos("ComprobanteId") = DataAccess.IdComprobante - If(nomCont = 0, 1, 0)
                                                    ' Each field is copied only when the source header
                                                    ' table has a column of that name; otherwise DBNull
                                                    ' is stored. This lets 1.1 and 1.2 header tables,
                                                    ' which carry different column sets, fill the same
                                                    ' receipt schema.
                                                    newRowNomRecibos("TipoNomina") = If(row.Table.Columns.Contains("TipoNomina"), row("TipoNomina"), DBNull.Value)
                                                    newRowNomRecibos("EmisorCurp") = If(row.Table.Columns.Contains("EmisorCurp"), row("EmisorCurp"), DBNull.Value)
                                                    newRowNomRecibos("Sindicalizado") = If(row.Table.Columns.Contains("Sindicalizado"), row("Sindicalizado"), DBNull.Value)
                                                    newRowNomRecibos("ClaveEntFed") = If(row.Table.Columns.Contains("ClaveEntFed"), row("ClaveEntFed"), DBNull.Value)
                                                    newRowNomRecibos("SubRFCLabora") = If(row.Table.Columns.Contains("SubRFCLabora"), row("SubRFCLabora"), DBNull.Value)
                                                    newRowNomRecibos("TipoOtroPago") = If(row.Table.Columns.Contains("TipoOtroPago"), row("TipoOtroPago"), DBNull.Value)
                                                    newRowNomRecibos("OtroPagoClave") = If(row.Table.Columns.Contains("OtroPagoClave"), row("OtroPagoClave"), DBNull.Value)
                                                    newRowNomRecibos("Version") = If(row.Table.Columns.Contains("Version"), row("Version"), DBNull.Value)
                                                    newRowNomRecibos("Series_Folios") = If(row.Table.Columns.Contains("Series_Folios"), row("Series_Folios"), DBNull.Value)
                                                    newRowNomRecibos("ConceptoPago") = If(row.Table.Columns.Contains("ConceptoPago"), row("ConceptoPago"), DBNull.Value)
                                                    newRowNomRecibos("FormaPago") = If(row.Table.Columns.Contains("FormaPago"), row("FormaPago"), DBNull.Value)
                                                    newRowNomRecibos("CondicionesDePago") = If(row.Table.Columns.Contains("CondicionesDePago"), row("CondicionesDePago"), DBNull.Value)
                                                    newRowNomRecibos("MetodoPago") = If(row.Table.Columns.Contains("MetodoPago"), row("MetodoPago"), DBNull.Value)
                                                    newRowNomRecibos("ErrorMessage") = If(row.Table.Columns.Contains("ErrorMessage"), row("ErrorMessage"), DBNull.Value)
                                                    newRowNomRecibos("NoInterior") = If(row.Table.Columns.Contains("NoInterior"), row("NoInterior"), DBNull.Value)
                                                    newRowNomRecibos("IdOperation") = If(row.Table.Columns.Contains("IdOperation"), row("IdOperation"), DBNull.Value)
                                                    newRowNomRecibos("Folio") = If(row.Table.Columns.Contains("Folio"), row("Folio"), DBNull.Value)
                                                    newRowNomRecibos("TipoRegimen") = If(row.Table.Columns.Contains("TipoRegimen"), row("TipoRegimen"), DBNull.Value)
                                                    newRowNomRecibos("TipoPercepcion_Deduccion") = If(row.Table.Columns.Contains("TipoPercepcion_Deduccion"), row("TipoPercepcion_Deduccion"), DBNull.Value)
                                                    newRowNomRecibos("TipoMovimiento") = If(row.Table.Columns.Contains("TipoMovimiento"), row("TipoMovimiento"), DBNull.Value)
                                                    newRowNomRecibos("TipoJornada") = If(row.Table.Columns.Contains("TipoJornada"), row("TipoJornada"), DBNull.Value)
                                                    newRowNomRecibos("TipoHorasExtra") = If(row.Table.Columns.Contains("TipoHorasExtra"), row("TipoHorasExtra"), DBNull.Value)
                                                    newRowNomRecibos("TipoContrato") = If(row.Table.Columns.Contains("TipoContrato"), row("TipoContrato"), DBNull.Value)
                                                    newRowNomRecibos("Sucursal") = If(row.Table.Columns.Contains("Sucursal"), row("Sucursal"), DBNull.Value)
                                                    newRowNomRecibos("Serie") = If(row.Table.Columns.Contains("Serie"), row("Serie"), DBNull.Value)
                                                    newRowNomRecibos("RiesgoPuesto") = If(row.Table.Columns.Contains("RiesgoPuesto"), row("RiesgoPuesto"), DBNull.Value)
                                                    newRowNomRecibos("RFC") = If(row.Table.Columns.Contains("RFC"), row("RFC"), DBNull.Value)
                                                    newRowNomRecibos("RegistroPatronal") = If(row.Table.Columns.Contains("RegistroPatronal"), row("RegistroPatronal"), DBNull.Value)
                                                    newRowNomRecibos("RfcPatronOrigen") = If(row.Table.Columns.Contains("RfcPatronOrigen"), row("RfcPatronOrigen"), DBNull.Value)
                                                    newRowNomRecibos("Referencia") = If(row.Table.Columns.Contains("Referencia"), row("Referencia"), DBNull.Value)
                                                    newRowNomRecibos("RazonSocial") = If(row.Table.Columns.Contains("RazonSocial"), row("RazonSocial"), DBNull.Value)
                                                    newRowNomRecibos("Puesto") = If(row.Table.Columns.Contains("Puesto"), row("Puesto"), DBNull.Value)
                                                    newRowNomRecibos("PeriodicidadPago") = If(row.Table.Columns.Contains("PeriodicidadPago"), row("PeriodicidadPago"), DBNull.Value)
                                                    newRowNomRecibos("Pais") = If(row.Table.Columns.Contains("Pais"), row("Pais"), DBNull.Value)
                                                    newRowNomRecibos("NumSeguridadSocial") = If(row.Table.Columns.Contains("NumSeguridadSocial"), row("NumSeguridadSocial"), DBNull.Value)
                                                    newRowNomRecibos("NumEmpleado") = If(row.Table.Columns.Contains("NumEmpleado"), row("NumEmpleado"), DBNull.Value)
                                                    newRowNomRecibos("NoExterior") = If(row.Table.Columns.Contains("NoExterior"), row("NoExterior"), DBNull.Value)
                                                    newRowNomRecibos("NoControl") = If(row.Table.Columns.Contains("NoControl"), row("NoControl"), DBNull.Value)
                                                    newRowNomRecibos("Municipio") = If(row.Table.Columns.Contains("Municipio"), row("Municipio"), DBNull.Value)
                                                    newRowNomRecibos("Moneda") = If(row.Table.Columns.Contains("Moneda"), row("Moneda"), DBNull.Value)
                                                    newRowNomRecibos("Localidad") = If(row.Table.Columns.Contains("Localidad"), row("Localidad"), DBNull.Value)
                                                    newRowNomRecibos("Estado") = If(row.Table.Columns.Contains("Estado"), row("Estado"), DBNull.Value)
                                                    newRowNomRecibos("Email") = If(row.Table.Columns.Contains("Email"), row("Email"), DBNull.Value)
                                                    newRowNomRecibos("Departamento") = If(row.Table.Columns.Contains("Departamento"), row("Departamento"), DBNull.Value)
                                                    newRowNomRecibos("CURP") = If(row.Table.Columns.Contains("CURP"), row("CURP"), DBNull.Value)
                                                    newRowNomRecibos("Concepto") = If(row.Table.Columns.Contains("Concepto"), row("Concepto"), DBNull.Value)
                                                    newRowNomRecibos("Colonia") = If(row.Table.Columns.Contains("Colonia"), row("Colonia"), DBNull.Value)
                                                    newRowNomRecibos("CodigoPostal") = If(row.Table.Columns.Contains("CodigoPostal"), row("CodigoPostal"), DBNull.Value)
                                                    newRowNomRecibos("Clave") = If(row.Table.Columns.Contains("Clave"), row("Clave"), DBNull.Value)
                                                    newRowNomRecibos("CLABE") = If(row.Table.Columns.Contains("CLABE"), row("CLABE"), DBNull.Value)
                                                    newRowNomRecibos("Calle") = If(row.Table.Columns.Contains("Calle"), row("Calle"), DBNull.Value)
                                                    newRowNomRecibos("Banco") = If(row.Table.Columns.Contains("Banco"), row("Banco"), DBNull.Value)
                                                    newRowNomRecibos("CuentaBancaria") = If(row.Table.Columns.Contains("CuentaBancaria"), row("CuentaBancaria"), DBNull.Value)
                                                    newRowNomRecibos("Antiguedad") = If(row.Table.Columns.Contains("Antiguedad"), row("Antiguedad"), DBNull.Value)
                                                    newRowNomRecibos("OrigenRecurso") = If(row.Table.Columns.Contains("OrigenRecurso"), row("OrigenRecurso"), DBNull.Value)
                                                    newRowNomRecibos("OtroPagoConcepto") = If(row.Table.Columns.Contains("OtroPagoConcepto"), row("OtroPagoConcepto"), DBNull.Value)
                                                    newRowNomRecibos("FechaPago") = If(row.Table.Columns.Contains("FechaPago"), row("FechaPago"), DBNull.Value)
                                                    newRowNomRecibos("FechaInicioRelLaboral") = If(row.Table.Columns.Contains("FechaInicioRelLaboral"), row("FechaInicioRelLaboral"), DBNull.Value)
                                                    ' The raw value is copied first and reformatted only
                                                    ' when it is not empty. Absent columns remain
                                                    ' DBNull, because DBNull converts to an empty
                                                    ' string.
                                                    If Not String.IsNullOrEmpty(newRowNomRecibos("FechaInicioRelLaboral").ToString) Then
                                                        newRowNomRecibos("FechaInicioRelLaboral") = System.Convert.ToDateTime(row("FechaInicioRelLaboral")).ToString("yyyy-MM-dd H:mm:ss")
                                                    End If
                                                    newRowNomRecibos("FechaInicialPago") = If(row.Table.Columns.Contains("FechaInicialPago"), row("FechaInicialPago"), DBNull.Value)
                                                    newRowNomRecibos("FechaFinalPago") = If(row.Table.Columns.Contains("FechaFinalPago"), row("FechaFinalPago"), DBNull.Value)
                                                    newRowNomRecibos("IsInGuardata") = If(row.Table.Columns.Contains("IsInGuardata"), row("IsInGuardata"), DBNull.Value)
                                                    newRowNomRecibos("IsCanceled") = If(row.Table.Columns.Contains("IsCanceled"), row("IsCanceled"), DBNull.Value)
                                                    newRowNomRecibos("IdBitacora") = If(row.Table.Columns.Contains("IdBitacora"), row("IdBitacora"), DBNull.Value)
                                                    newRowNomRecibos("Procesado") = If(row.Table.Columns.Contains("Procesado"), row("Procesado"), DBNull.Value)
                                                    newRowNomRecibos("Total") = If(row.Table.Columns.Contains("Total"), row("Total"), DBNull.Value)
                                                    newRowNomRecibos("TipoIncapacidad") = If(row.Table.Columns.Contains("TipoIncapacidad"), row("TipoIncapacidad"), DBNull.Value)
                                                    newRowNomRecibos("TipodeCambio") = If(row.Table.Columns.Contains("TipodeCambio"), row("TipodeCambio"), DBNull.Value)
                                                    newRowNomRecibos("Subtotal") = If(row.Table.Columns.Contains("Subtotal"), row("Subtotal"), DBNull.Value)
                                                    newRowNomRecibos("SalarioDiarioIntegrado") = If(row.Table.Columns.Contains("SalarioDiarioIntegrado"), row("SalarioDiarioIntegrado"), DBNull.Value)
                                                    newRowNomRecibos("SalarioBaseCotApor") = If(row.Table.Columns.Contains("SalarioBaseCotApor"), row("SalarioBaseCotApor"), DBNull.Value)
                                                    newRowNomRecibos("NumDiasPagados") = If(row.Table.Columns.Contains("NumDiasPagados"), row("NumDiasPagados"), DBNull.Value)
                                                    newRowNomRecibos("IVAImporte") = If(row.Table.Columns.Contains("IVAImporte"), row("IVAImporte"), DBNull.Value)
                                                    newRowNomRecibos("ImportePagadoHorasExtra") = If(row.Table.Columns.Contains("ImportePagadoHorasExtra"), row("ImportePagadoHorasExtra"), DBNull.Value)
                                                    newRowNomRecibos("ImporteGravado") = If(row.Table.Columns.Contains("ImporteGravado"), row("ImporteGravado"), DBNull.Value)
                                                    newRowNomRecibos("ImporteExento") = If(row.Table.Columns.Contains("ImporteExento"), row("ImporteExento"), DBNull.Value)
                                                    newRowNomRecibos("HorasExtra") = If(row.Table.Columns.Contains("HorasExtra"), row("HorasExtra"), DBNull.Value)
                                                    newRowNomRecibos("DiasIncapacidad") = If(row.Table.Columns.Contains("DiasIncapacidad"), row("DiasIncapacidad"), DBNull.Value)
                                                    newRowNomRecibos("DiasHorasExtra") = If(row.Table.Columns.Contains("DiasHorasExtra"), row("DiasHorasExtra"), DBNull.Value)
                                                    newRowNomRecibos("DescuentoIncapacidad") = If(row.Table.Columns.Contains("DescuentoIncapacidad"), row("DescuentoIncapacidad"), DBNull.Value)
                                                    newRowNomRecibos("MontoRecursoPropio") = If(row.Table.Columns.Contains("MontoRecursoPropio"), row("MontoRecursoPropio"), DBNull.Value)
                                                    newRowNomRecibos("SubPorcentajeTiempo") = If(row.Table.Columns.Contains("SubPorcentajeTiempo"), row("SubPorcentajeTiempo"), DBNull.Value)
                                                    newRowNomRecibos("AccionValorMercado") = If(row.Table.Columns.Contains("AccionValorMercado"), row("AccionValorMercado"), DBNull.Value)
                                                    newRowNomRecibos("AccionPrecioAlOtorgarse") = If(row.Table.Columns.Contains("AccionPrecioAlOtorgarse"), row("AccionPrecioAlOtorgarse"), DBNull.Value)
                                                    newRowNomRecibos("JubTotalPagado") = If(row.Table.Columns.Contains("JubTotalPagado"), row("JubTotalPagado"), DBNull.Value)
                                                    newRowNomRecibos("JubTotalParcialidad") = If(row.Table.Columns.Contains("JubTotalParcialidad"), row("JubTotalParcialidad"), DBNull.Value)
                                                    newRowNomRecibos("JubMontoDiario") = If(row.Table.Columns.Contains("JubMontoDiario"), row("JubMontoDiario"), DBNull.Value)
                                                    newRowNomRecibos("JubIngresoAcumulable") = If(row.Table.Columns.Contains("JubIngresoAcumulable"), row("JubIngresoAcumulable"), DBNull.Value)
                                                    newRowNomRecibos("JubIngresoNoAcumulable") = If(row.Table.Columns.Contains("JubIngresoNoAcumulable"), row("JubIngresoNoAcumulable"), DBNull.Value)
                                                    newRowNomRecibos("SepTotalPagado") = If(row.Table.Columns.Contains("SepTotalPagado"), row("SepTotalPagado"), DBNull.Value)
                                                    newRowNomRecibos("SepNumAniosServicio") = If(row.Table.Columns.Contains("SepNumAniosServicio"), row("SepNumAniosServicio"), DBNull.Value)
                                                    newRowNomRecibos("SepUltimoSueldoMensOrd") = If(row.Table.Columns.Contains("SepUltimoSueldoMensOrd"), row("SepUltimoSueldoMensOrd"), DBNull.Value)
                                                    newRowNomRecibos("SepIngresoAcumulable") = If(row.Table.Columns.Contains("SepIngresoAcumulable"), row("SepIngresoAcumulable"), DBNull.Value)
                                                    newRowNomRecibos("SepIngresoNoAcumulable") = If(row.Table.Columns.Contains("SepIngresoNoAcumulable"), row("SepIngresoNoAcumulable"), DBNull.Value)
                                                    newRowNomRecibos("OtroPagoImporte") = If(row.Table.Columns.Contains("OtroPagoImporte"), row("OtroPagoImporte"), DBNull.Value)
                                                    newRowNomRecibos("OtroPagoSubsidioCausado") = If(row.Table.Columns.Contains("OtroPagoSubsidioCausado"), row("OtroPagoSubsidioCausado"), DBNull.Value)
                                                    newRowNomRecibos("CompensacionSaldoAFavor") = If(row.Table.Columns.Contains("CompensacionSaldoAFavor"), row("CompensacionSaldoAFavor"), DBNull.Value)
                                                    newRowNomRecibos("CompensacionAnio") = If(row.Table.Columns.Contains("CompensacionAnio"), row("CompensacionAnio"), DBNull.Value)
                                                    newRowNomRecibos("CompensacionRemanenteSalFav") = If(row.Table.Columns.Contains("CompensacionRemanenteSalFav"), row("CompensacionRemanenteSalFav"), DBNull.Value)
                                                    newRowNomRecibos("DeduccionImporte") = If(row.Table.Columns.Contains("DeduccionImporte"), row("DeduccionImporte"), DBNull.Value)
                                                    newRowNomRecibos("ImporteMonetario") = If(row.Table.Columns.Contains("ImporteMonetario"), row("ImporteMonetario"), DBNull.Value)

                                                    gReciboDT.Rows.Add(newRowNomRecibos)
                                                    DataAccess.IdRecibo += 1
                                                Next

                                                ' Every dataset after the first gets its own master
                                                ' row and comprobante row. The new master row is
                                                ' produced by AddGenericRowG from the master table
                                                ' and index IdMaestra - 1, and IdMaestra is then
                                                ' advanced. The comprobante row is produced the same
                                                ' way with IdComprobante - 1.
                                                If nomCont > 0 Then
                                                    DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows.Add(DataAccess.AddGenericRowG(DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent, DataAccess.IdMaestra - 1))
                                                    DataAccess.IdMaestra += 1
                                                    DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows.Add(DataAccess.AddGenericRowG(DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent, DataAccess.IdComprobante - 1))
                                                    ' Select returns a fixed array, so rows added inside
                                                    ' this loop are not visited again. Each detail line
                                                    ' of the previous comprobante (NUM_DOC =
                                                    ' IdComprobante - 1) is copied column by column and
                                                    ' renumbered to IdComprobante.
                                                    For Each r As DataRow In DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Select(String.Format("NUM_DOC={0}", DataAccess.IdComprobante - 1))
                                                        Dim row As DataRow = DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.NewRow
                                                        For Each c As DataColumn In DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Columns
                                                            row.Item(c.ColumnName) = r(c.ColumnName)
                                                        Next
                                                        DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Add(row)
                                                        DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).BeginEdit()
                                                        DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).Item("NUM_DOC") = DataAccess.IdComprobante
                                                        DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).EndEdit()
                                                    Next
                                                    ' After the increment, Rows(IdComprobante - 1) is
                                                    ' the comprobante row just added. Its IdgMaestra is
                                                    ' set to the new master row and its UUID gets the
                                                    ' dataset suffix. With nomCont = 1, IdMaestra = 2
                                                    ' and IdComprobante = 2, row 1 links to master 1
                                                    ' with UUID U-1.
                                                    DataAccess.IdComprobante += 1
                                                    DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(DataAccess.IdComprobante - 1).BeginEdit()
                                                    DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(DataAccess.IdComprobante - 1).Item("IdgMaestra") = DataAccess.IdMaestra - 1
                                                    DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(DataAccess.IdComprobante - 1).Item("UUID") = String.Format("{0}-{1}", gMaestraInfo.uuid, nomCont.ToString)
                                                    DataAccess.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(DataAccess.IdComprobante - 1).EndEdit()
                                                End If

                                                ' The newest master row gets the payroll fields. For
                                                ' the first dataset this is the row the build step
                                                ' wrote, which keeps the file's UUID. For later
                                                ' datasets it is the cloned row, and its UUID is
                                                ' given the same suffix as its comprobante row.
                                                DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows(DataAccess.IdMaestra - 1).BeginEdit()
                                                DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows(DataAccess.IdMaestra - 1).Item("ClaveNomina") = claveNomina
                                                DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows(DataAccess.IdMaestra - 1).Item("TipoNomina") = comprobante32.Conceptos(0).descripcion
                                                DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows(DataAccess.IdMaestra - 1).Item("FechaPago") = fechaPago
                                                DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows(DataAccess.IdMaestra - 1).Item("PeriodicidadPago") = periodicidadPago_cve
                                                If nomCont > 0 Then
                                                    DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows(DataAccess.IdMaestra - 1).Item("UUID") = String.Format("{0}-{1}", gMaestraInfo.uuid, nomCont.ToString)
                                                End If
                                                DataAccess.BooksList.Find(Function(x) x.BookName = DataAccess.BookName).DataContent.Rows(DataAccess.IdMaestra - 1).EndEdit()

                                                nomCont += 1
                                            Next
                                        End If
                                    End If

                                    ' Adding the UUID is what allows the bulk insert. It is
                                    ' reached only after the version build and the payroll step
                                    ' have both completed without throwing.
                                    DocumentosInsertados.Add(UUID)
                                    Dim vAdditionalBusiness As New CLS_AdditionalComponentsBAL
                                    ' Any exception in this first fill of the additional books is
                                    ' caught without action. It can neither abort the import nor
                                    ' change ResultMessage.
                                    Try
                                        vAdditionalBusiness.FillAdditionalBooks(gMaestraInfo.Origen, FileToProcessFullPath, ClientsDataset, SuppliersDataset, TrabajadorDataset, ProductDataset, SupplierProductDataset, TrabajadorProductDataset)
                                    Catch ex As Exception

                                    End Try
                                Else
                                    Throw New Exception("No se reconoce como archivo válido.")
                                End If
                            End If
                        Catch ex As Exception
                            ' The message is passed through StringLimit with 100 and "..." and
                            ' then through sqlEscape before it becomes ResultMessage. A non-empty
                            ' resultmessage is how the Finally block tells failure from success.
                            resultmessage = LORVAVEX.EVRERA.Funciones.sqlEscape(LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 100, "..."))
                            newrow("ResultMessage") = resultmessage
                        Finally
                            ' Procesando el Log de Información
                            ' _____________________________________________________________________
                            Dim newItem As DataRow = DataAccess.BooksList.Find(Function(x As CLS_gMaestraDAL.GuardataBooks) x.BookName = "gBitacora").DataContent.NewRow
                            newItem("NUM_DOC") = DataAccess.IdBitacora

                            If String.IsNullOrEmpty(resultmessage) Then
                                newItem("IdgMaestra") = DataAccess.IdMaestra - 1
                            End If
                            If String.IsNullOrEmpty(resultmessage) Then
                                newrow("ResultMessage") = "Importado ok"
                            End If

                            If LogEntity Is Nothing Then
                                LogEntity = New CLS_BitacoraInfo
                            End If
                            ' Each field falls back to a fixed text when the parsed row holds
                            ' DBNull, so an unparsable file still yields a complete log record.
                            LogEntity.FileName = IIf(Not IsDBNull(newrow("FileName")), newrow("FileName"), "Archivo Invalido")
                            LogEntity.FechaImportacion = Now.Date
                            LogEntity.XML = IIf(Not IsDBNull(newrow("XML")), newrow("XML"), "No se reconoce como archivo válido.")
                            LogEntity.FullFileName = IIf(Not IsDBNull(newrow("FullFileName")), newrow("FullFileName"), "Archivo Invalido")
                            LogEntity.Origen = IIf(Not IsDBNull(newrow("Origen")), newrow("Origen"), "Desconocido")
                            LogEntity.FechaDeEvento = Now.Date
                            ' The message logged is whatever ResultMessage holds at this point:
                            ' "Importado ok", the escaped error, or an exception message stored in
                            ' the row before any progress text.
                            LogEntity.Message = newrow("ResultMessage")
                            LogEntity.Usuario = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
                            LogEntity.Evento = "Importación"

                            ' The log is saved once per file attempt, before the bulk insert. If
                            ' Save throws, the outer handler catches the exception and the books
                            ' are never inserted.
                            LogBusiness.Save(LogEntity)
                            ' The second fill of the additional books depends on which entity
                            ' checkboxes the user ticked, in a fixed order: client, supplier,
                            ' worker, product, supplier product, worker product. An error here
                            ' replaces ResultMessage with the full exception text, but the log has
                            ' already been saved without it.
                            If Not IsDBNull(newrow("Origen")) AndAlso Not String.IsNullOrEmpty(newrow("Origen")) Then
                                Try
                                    Dim chsed As New List(Of Boolean)
                                    chsed.Add(ClienteCheckEdit.Checked)
                                    chsed.Add(ProveedorCheckEdit.Checked)
                                    chsed.Add(TrabajadorCheckEdit.Checked)
                                    chsed.Add(ProductoCheckEdit.Checked)
                                    chsed.Add(ProdProveedorCheckEdit.Checked)
                                    chsed.Add(ProdTrabajadorCheckEdit.Checked)

                                    Dim vAdditionalBusiness As New CLS_AdditionalComponentsBAL
                                    vAdditionalBusiness.FillAdditionalBooks(newrow("Origen"), newrow("FullFileName"), chsed)
                                Catch ex As Exception
                                    newrow("ResultMessage") = ex.ToString
                                End Try
                            End If
                        End Try
                    End If

                    ' The bulk insert runs only when the UUID was recorded. InsertBooksG returns
                    ' an empty string on success and an error text otherwise.
                    Dim resultado_insert As String = If(DocumentosInsertados.Count > 0, DataAccess.InsertBooksG(), String.Empty)
                    If String.IsNullOrEmpty(resultado_insert) Then
                        ' SAT status validation runs only after a successful insert and only when
                        ' the option is checked. It is given the master table.
                        If ChkEValidaEstatusSAT.Checked Then
                            ValidarDocumentosBULK(GMaestraDT)
                        End If

                    Else
                        ' An insert error is thrown so the outer handler shows it. The log entry
                        ' for the file has already been saved.
                        Throw New Exception(resultado_insert)
                    End If

                End If
            Catch ex As Exception
                ' This is where every escaping error ends up, including rejection messages from
                ' ImportDocument and insert failures. Only the exception's message text is shown.
                XtraMessageBox.Show(ex.Message)
            End Try

        End Sub

#End Region
#End Region
    End Class
End Namespace
