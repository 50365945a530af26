' Sets up and serves the received-invoice (CFDI) side of the system. It provisions the series,
' books, views, email templates, import report and signature cycle the module relies on, and it
' provides lookups, PDF rendering and saving for received comprobantes. Most setup methods read an
' entity by a fixed key, create it only when it is absent, then save it, so a later run finds what
' an earlier run stored. Lookups for single comprobantes go through the shared DAO in dn, and the
' ConnectionString property keeps the two in step. The shared reporting members work without an
' instance: SendReceivedReport gathers per-company data through GetMultiCompanyReceivedData,
' writes it to a workbook with ExportMultiProjectDataSet and mails it.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Xml.Linq
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Namespace BusinessLayer
''' <summary>
''' Instance members share dn and its connection string. The shared members at the end read their
''' own client, interface and multi-company configuration instead, and they open per-project
''' connections.
''' </summary>
Public Class CLS_ReceivedComprobanteBAL


    ''' <summary>
    ''' Repositorio donde se almacenaran los documentos CFDI de los proveedores
    ''' </summary>
    Public Const BookName As String = "eFact_ReceivedCFD"
    ''' <summary>
    ''' Series name used by VerifyReceivedCFDRows. Through the pattern eFact_S{0}09 it becomes the
    ''' book name eFact_SRecibidas09, which CreateRecividasDatosExtraView opens by name.
    ''' </summary>
    Public Const DefaultSerie As String = "Recibidas"
    ''' <summary>
    ''' Series created by VerifySerieRECPAG. Formatted with eFact_S{0}09 it gives eFact_SRECPAG09,
    ''' the same text as BookNamePagos.
    ''' </summary>
    Public Const RECPAGSerie As String = "RECPAG"
    ''' <summary>
    ''' Series created by VerifySeriePAG under the issued-invoice direction. Its derived book name
    ''' is eFact_SPAG09.
    ''' </summary>
    Public Const PAGSerie As String = "PAG"

    ''' <summary>
    ''' Nombre de la vista que se utilizará para gestionar facturas 
    ''' </summary>
    Public Const DefaultViewName As String = "eFact_RecibidasView"
    Public Const DefaultViewName1 As String = "eFact_RECPAGView"


    ''' <summary>
    ''' Repositorio donde se almacenaran los documentos PAGOS de los proveedores
    ''' </summary>
    Public Const BookNamePagos As String = "eFact_SRECPAG09"


    ''' <summary>
    ''' Nombre del template de email con el resultado del proceso de importación
    ''' </summary>
    Public Const ImportResultSupplierTemplate As String = "ResultSupplierEmail"

    ''' <summary>
    ''' Nombre del template de email con el resultado del proceso de importación pare el administrador
    ''' </summary>
    Public Const ImportResultAdminTemplate As String = "ResultAdminEmail"

    ''' <summary>
    ''' Nombre del reporte que se enviará al proveedor
    ''' </summary>
    Public Const ImportReport As String = "ReporteDeImportacion"

    ''' <summary>
    ''' Data-access object behind the instance lookups: GetComprobante, GetXml, the PDF methods and
    ''' the existence checks. It is created with the instance and is not reassigned in this class,
    ''' so ConnectionString reads and writes pass through it.
    ''' </summary>
    Private dn As New CLS_ReceivedComprobanteDAO
#Region "Firmas"

    ''' <summary>
    ''' Nombre del ciclo de firmas
    ''' </summary>
    Public Const ClaveCicloDeFirmas As String = "FacturasRecibidas"
    ''' <summary>
    ''' Nombre del grupo de firmas
    ''' </summary>
    Public Const ClaveGrupoFirmante1 As String = "GrupoFBajo"
    ''' <summary>
    ''' Second and third signer groups. VerificaCicloDeFirmas gives them hierarchy orders 2 and 3,
    ''' after order 1 for ClaveGrupoFirmante1.
    ''' </summary>
    Public Const ClaveGrupoFirmante2 As String = "GrupoFMedio"
    Public Const ClaveGrupoFirmante3 As String = "GrupoFAlto"

    ''' <summary>
    ''' Clave de usuario de cuenta bancaria
    ''' </summary>
    Public Const ClaveUsuarioFirmante1 As String = "2"
    ''' <summary>
    ''' ClaveUsuarioFirmante1 goes to the user U.Firmante1 in the first group, and this value goes
    ''' to U.Firmante2 in the second group. This class attaches no user to the third group.
    ''' </summary>
    Public Const ClaveUsuarioFirmante2 As String = "1"

    ''' <summary>
    ''' Clave del subconjunto que contiene las facturas que se revisan y marcan como aprobados para firma
    ''' </summary>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidas As String = "FirmasFacturasRecibidas"

    ''' <summary>
    ''' Clave del subconjunto que contiene las facturas que se revisan y marcan como aprobados para firma
    ''' </summary>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidasGenerales As String = "FirmasFacturasGenerales"

    ''' <summary>
    ''' Clave del subconjunto que contiene las facturas que se revisan y marcan como aprobados para firma
    ''' </summary>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidasFirmadas As String = "FirmasFacturasFirmadas"

    ''' <summary>
    ''' Clave del subconjunto que contiene las facturas que se revisan y marcan como aprobados para firma
    ''' </summary>
    Public Const ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar As String = "FirmasFacturasPorFirmar"

#End Region

    ''' <summary>
    ''' Cadena de conexión que se utilizará para conectar con la BD de SQL SERVER
    ''' </summary>
    Private strConnectionString As String


    ''' <summary>
    ''' Directorio temporal que se usará para algunos procesos
    ''' </summary>
    Private strTempPath As String

    ''' <summary>
    ''' Obtiene o establece la cadena de conexión que se utilizará para conectar con la BD de SQL SERVER
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ' Because dn is set when the instance is built, the getter returns the DAO's
            ' connection string; the private field is read only when dn is Nothing. The setter
            ' writes both, so they cannot diverge. The PDF methods pass this value to every BAL
            ' they create, so set it before calling them.
            If dn IsNot Nothing Then
                Return dn.ConnectionString
            Else
                Return strConnectionString
            End If
        End Get
        Set(ByVal value As String)
            strConnectionString = value
            If dn IsNot Nothing Then dn.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Directorio temporal que se usará para algunos procesos
    ''' </summary>
    Public Property TempPath() As String
        Get
            Return strTempPath
        End Get
        Set(ByVal value As String)
            strTempPath = value
        End Set
    End Property

    ''' <summary>
    ''' Verifica que exista una serire dentro de facturas recibidas que se utilizará para emitir facturas
    ''' </summary>
    Public Function VerifySerieRECPAG() As Boolean
        ' Ensures the RECPAG series and its book exist. The method reads the comprobante types of
        ' the received direction, takes the entry at index 2 as the operation type, and builds an
        ' inactive series with one folio block from 1 to 100000. If the type list is Nothing or
        ' empty, nothing is created. Failures are rethrown with the series-creation message.
        Try
            Dim tdn As New CLS_TipoComprobanteInfo
            tdn.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            Dim tdnDAO As New CLS_TipoComprobanteDAO
            Dim tipoComprobanteList As List(Of CLS_TipoComprobanteInfo) = tdnDAO.FindBy(tdn)
            If tipoComprobanteList IsNot Nothing Then
                If tipoComprobanteList.Count > 0 Then
                    ' The type is chosen by its position in the list, so the result depends on the
                    ' order FindBy returns. Here it is the third entry.
                    Dim Tipodeocomprobante As CLS_TipoComprobanteInfo = tipoComprobanteList.Item(2)
                    Dim Serie As New CLS_SerieInfo
                    Serie.Rfc = String.Empty
                    Serie.Serie = "RECPAG"
                    Serie.ApprovalNumber = 1234
                    ' The approval year is the year at the moment of the call, so series created
                    ' in different years differ in this field.
                    Serie.ApprovalYear = Now.Year
                    Serie.FirstFolio = 1
                    Serie.LastFolio = 100000
                    Serie.SerialKey = "0"
                    Serie.Active = False
                    Serie.OperationType = Tipodeocomprobante.Id
                    Serie.TimbraFactura = "00000000000000000000"
                    ' The only folio block copies the series' approval data and range, so it
                    ' covers the whole folio span of the series.
                    Dim FolioNuevo As New CLS_FoliosInfo
                    FolioNuevo.ApprovalNumber = Serie.ApprovalNumber
                    FolioNuevo.ApprovalYear = Serie.ApprovalYear
                    FolioNuevo.FirstFolio = Serie.FirstFolio
                    FolioNuevo.LastFolio = Serie.LastFolio
                    FolioNuevo.SerialKey = "0"
                    Serie.Folios.Add(FolioNuevo)
                    ' Worked example: Serie is RECPAG, so the name becomes eFact_SRECPAG09. The
                    ' existence test below is keyed on this name.
                    Dim strBookName As String = String.Format("eFact_S{0}09", Serie.Serie)
                    Dim idLibro As Integer = New CLS_Book().GetId(strBookName)
                    ' The code treats an id of zero or less as "book absent". Only in that case is
                    ' the series saved with the flag that also builds its book, so a rerun does
                    ' not add a second series. Otherwise CheckFields runs against the existing
                    ' book.
                    If idLibro <= 0 Then
                        Call New CLS_SerieBAL().Save(Serie, True)
                    Else
                        Call New CLS_OperacionDAO().CheckFields(strBookName)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure is printed to the console and rethrown as a new exception. That
            ' exception carries the original message after the fixed series-creation text.
            Dim msgFormat As String = "Error al crear las series en la base de datos. {0}"
            Console.WriteLine(String.Format(msgFormat, ex.Message))
            Throw New Exception(String.Format(msgFormat, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Verifica que exista una serire dentro de facturas recibidas que se utilizará para emitir facturas
    ''' </summary>
    Public Function VerifySeriePAG() As Boolean
        ' Same provisioning steps as VerifySerieRECPAG, but for the PAG series. The type list is
        ' read for the issued direction, the entry at index 5 is used, and the series is stored as
        ' active. The name eFact_SPAG09 decides between creating the series and checking the
        ' book's fields, and a new series always creates its book.
        Try
            Dim tdn As New CLS_TipoComprobanteInfo
            tdn.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
            Dim tdnDAO As New CLS_TipoComprobanteDAO
            Dim tipoComprobanteList As List(Of CLS_TipoComprobanteInfo) = tdnDAO.FindBy(tdn)
            If tipoComprobanteList IsNot Nothing Then
                If tipoComprobanteList.Count > 0 Then
                    ' Position 5 is the sixth type of the issued-direction list. If the stored
                    ' types are reordered, the series becomes tied to a different type.
                    Dim Tipodeocomprobante As CLS_TipoComprobanteInfo = tipoComprobanteList.Item(5)
                    Dim Serie As New CLS_SerieInfo
                    Serie.Rfc = String.Empty
                    Serie.Serie = "PAG"
                    Serie.ApprovalNumber = 1234
                    Serie.ApprovalYear = Now.Year
                    Serie.FirstFolio = 1
                    Serie.LastFolio = 100000
                    Serie.SerialKey = "0"
                    ' Unlike the RECPAG and Recibidas series, this one is saved as active.
                    Serie.Active = True
                    Serie.OperationType = Tipodeocomprobante.Id
                    Serie.TimbraFactura = "00000000000000000000"
                    Dim FolioNuevo As New CLS_FoliosInfo
                    FolioNuevo.ApprovalNumber = Serie.ApprovalNumber
                    FolioNuevo.ApprovalYear = Serie.ApprovalYear
                    FolioNuevo.FirstFolio = Serie.FirstFolio
                    FolioNuevo.LastFolio = Serie.LastFolio
                    FolioNuevo.SerialKey = "0"
                    Serie.Folios.Add(FolioNuevo)
                    ' Here the format gives eFact_SPAG09.
                    Dim strBookName As String = String.Format("eFact_S{0}09", Serie.Serie)
                    Dim idLibro As Integer = New CLS_Book().GetId(strBookName)
                    If idLibro <= 0 Then
                        Call New CLS_SerieBAL().Save(Serie, True)
                    Else
                        Call New CLS_OperacionDAO().CheckFields(strBookName)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim msgFormat As String = "Error al crear las series en la base de datos. {0}"
            Console.WriteLine(String.Format(msgFormat, ex.Message))
            Throw New Exception(String.Format(msgFormat, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Verifica que exista una serire dentro de facturas recibidas que se utilizará para emitir facturas
    ''' </summary>
    Public Function VerifyReceivedCFDRows(Optional ByVal CreateBook As Boolean = False) As Boolean
        ' Provisions what the received-invoice import needs, in this order: the Recibidas series
        ' and book, two email templates, the import table's columns and the import report. Each
        ' step creates only what is missing, so the method can run again on a database that is
        ' already set up. CreateBook matters only when the Recibidas book does not yet exist. When
        ' the book exists, the flag is ignored and the book's fields are checked instead.
        Try
            Dim tdn As New CLS_TipoComprobanteInfo
            tdn.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
            Dim tdnDAO As New CLS_TipoComprobanteDAO
            Dim tipoComprobanteList As List(Of CLS_TipoComprobanteInfo) = tdnDAO.FindBy(tdn)
            If tipoComprobanteList IsNot Nothing Then
                If tipoComprobanteList.Count > 0 Then
                    ' The default series is tied to the first type of the received direction.
                    Dim Tipodeocomprobante As CLS_TipoComprobanteInfo = tipoComprobanteList.Item(0)
                    Dim Serie As New CLS_SerieInfo
                    Serie.Rfc = String.Empty
                    Serie.Serie = "Recibidas"
                    Serie.ApprovalNumber = 1234
                    Serie.ApprovalYear = Now.Year
                    Serie.FirstFolio = 1
                    ' This series spans folios 1 to 1000000, ten times the range of the RECPAG and
                    ' PAG series.
                    Serie.LastFolio = 1000000
                    Serie.SerialKey = "0"
                    Serie.Active = False
                    Serie.OperationType = Tipodeocomprobante.Id
                    Dim FolioNuevo As New CLS_FoliosInfo
                    FolioNuevo.ApprovalNumber = Serie.ApprovalNumber
                    FolioNuevo.ApprovalYear = Serie.ApprovalYear
                    FolioNuevo.FirstFolio = Serie.FirstFolio
                    FolioNuevo.LastFolio = Serie.LastFolio
                    FolioNuevo.SerialKey = "0"
                    Serie.Folios.Add(FolioNuevo)
                    ' Gives eFact_SRecibidas09, the same book that CreateRecividasDatosExtraView
                    ' later opens by name.
                    Dim strBookName As String = String.Format("eFact_S{0}09", Serie.Serie)
                    Dim idLibro As Integer = New CLS_Book().GetId(strBookName)
                    If idLibro <= 0 Then
                        ' The caller's CreateBook decides whether Save also builds the book.
                        Call New CLS_SerieBAL().Save(Serie, CreateBook)
                    Else
                        Call New CLS_OperacionDAO().CheckFields(strBookName)
                    End If
                End If
            End If

            ' This text equals ImportResultSupplierTemplate. The template is saved under the same
            ' name below, so a later run finds it and skips creation.
            Dim t As String = "ResultSupplierEmail"
            Dim emailTemplate As CLS_EmailTemplateInfo = New CLS_EmailTemplate().GetEmailTemplate(t)

            ' A template counts as missing when the lookup returns Nothing or returns one with an
            ' Id of zero or less. An empty object from the lookup therefore also leads to
            ' creation.
            If emailTemplate Is Nothing OrElse emailTemplate.Id <= 0 Then
                Dim objEmailTemplate As New CLS_EmailTemplateInfo With _
                            {.Subject = "Resultado de importación",
                            .Name = "ResultSupplierEmail",
                          .EmailSender = "reportes@notificaciones-cfdi.example",
                          .DisplayName = "Facturas Electrónicas"}
                ' The body is plain text built line by line. {CompanyLink} and {ContactEmail} are
                ' stored as literal text, and nothing in this class replaces them.
                Dim body As New StringBuilder("")
                body.AppendLine()
                body.AppendLine("Estimado Proveedor,")
                body.AppendLine()
                body.AppendLine("El resultado del proceso de importación de archivos se encuentra almacenado en la base de datos y puede accedera él en la siguiente dirección electrónica:")
                body.AppendLine()
                body.AppendLine("{CompanyLink}")
                body.AppendLine()
                body.AppendLine("Si tiene cualquier pregunta acerca de este reporte, por favor envíe un correo electrónico a la siguiente cuenta:")
                body.AppendLine()
                body.AppendLine("{ContactEmail}")
                body.AppendLine()
                body.AppendLine("Saludos cordiales.")
                body.AppendLine("Equipo de Soporte de Servicios Digitales Demo, SA de CV")
                body.AppendLine("")
                objEmailTemplate.Body = body.ToString()
                Call New CLS_EmailTemplate().Save(objEmailTemplate)
            End If
            'Plantilla de Email
            emailTemplate = (New CLS_EmailTemplate).GetEmailTemplate("ResultAdminEmail")
            ' Same existence test for the administrator template, whose name matches
            ' ImportResultAdminTemplate.
            If emailTemplate Is Nothing OrElse emailTemplate.Id <= 0 Then
                Dim objEmailTemplate As New CLS_EmailTemplateInfo With _
                            {.Subject = "Resultado de importación",
                            .Name = "ResultAdminEmail",
                          .EmailSender = "reportes@notificaciones-cfdi.example",
                          .DisplayName = "Facturas Electrónicas"}
                ' The administrator body holds {ResultTable} as literal text where the result
                ' table belongs, plus the same contact placeholder as the supplier body.
                Dim sb As New StringBuilder("")
                sb.AppendLine()
                sb.AppendLine("Resultado del proceso de importación.")
                sb.AppendLine()
                sb.AppendLine("{ResultTable}")
                sb.AppendLine()
                sb.AppendLine("Si tiene cualquier pregunta acerca de este reporte, por favor envíe un correo electrónico a la siguiente cuenta:")
                sb.AppendLine()
                sb.AppendLine("{ContactEmail}")
                sb.AppendLine()
                sb.AppendLine("Saludos cordiales.")
                sb.AppendLine("Equipo de Soporte de Servicios Digitales Demo, SA de CV")
                sb.AppendLine("")
                objEmailTemplate.Body = sb.ToString()
                Call New CLS_EmailTemplate().Save(objEmailTemplate)
            End If

            'Columnas de la tabla de importación
            CLS_ImportCFDBAL.CreateImportCFDXMLTable()

            ' The import report is looked up by the ImportReport name. It is built only when the
            ' lookup returns Nothing or a report with Id 0, and its SQL reads the
            ' oImportaCFDITable set up in the step just before.
            Dim reportBAL As New CLS_ReportBAL
            Dim report As CLS_ReportInfo = reportBAL.GetReport(ImportReport)
            If report Is Nothing OrElse report.Id = 0 Then
                report = New CLS_ReportInfo
                report.Name = ImportReport
                report.Description = "Reporte de resultados de importación de comprobantes recibidos."
                report.ReportType = CLS_ReportInfo.eReportType.SQLStatement
                ' The statement filters Fecha_Importacion between @Desde and @Hasta. The two
                ' questions below carry these exact names as FilterName, so renaming a parameter
                ' here means renaming its question too.
                report.SQLStatement = "SELECT * FROM oImportaCFDITable WHERE Fecha_Importacion BETWEEN @Desde AND @Hasta"
                Dim questionList As New List(Of CLS_ReportQuestionInfo)
                ' The first question is the lower bound (>=) and the second the upper bound (<=),
                ' which matches BETWEEN including both ends. Both are declared as string fields.
                Dim question1 As New CLS_ReportQuestionInfo
                question1.CompareOperator = ">="
                question1.FilterPrompt = "-"
                question1.FilterName = "@Desde"
                question1.FieldType = CLS_ReportQuestionInfo.FieldTypeString
                questionList.Add(question1)
                Dim question2 As New CLS_ReportQuestionInfo
                question2.CompareOperator = "<="
                question2.FilterPrompt = "-"
                question2.FilterName = "@Hasta"
                question2.FieldType = CLS_ReportQuestionInfo.FieldTypeString
                questionList.Add(question2)
                ' The report and its question list are saved in one call, so the questions are
                ' stored together with the new report.
                reportBAL.Save(report, questionList)
            End If
        Catch ex As Exception
            ' Same handling as the series methods: print to the console, then rethrow with only
            ' the message kept.
            Dim msgFormat As String = "Error al crear las series en la base de datos. {0}"
            Console.WriteLine(String.Format(msgFormat, ex.Message))
            Throw New Exception(String.Format(msgFormat, ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Crea la vista de facturas recibidas
    ''' </summary>
    Public Function CreateRecividasDatosExtraView() As Boolean
        ' Builds or updates the default view of the Recibidas book. It loads the book
        ' eFact_SRecibidas09 and starts the view's fields from the book's template. If a template
        ' keyed by the ReceivedView resource already exists, its Id is reused so Save overwrites
        ' that view instead of adding another. The identifying fields are then made read-only and
        ' the result of Save is returned. Errors are rethrown with the original exception attached
        ' as inner exception.
        Try

            ' Same name the series methods derive for the Recibidas series.
            Dim bookName As String = String.Format("eFact_S{0}09", "Recibidas")
            Dim bal As New CLS_View
            Dim book As CLS_BookInfo = (New CLS_Book).GetBook(bookName)
            Dim template As New CLS_Template(book.TemplateId)
            ' The view stored earlier is found by looking up a template with the resource text,
            ' and the Id it yields decides between insert and update.
            Dim templateViewD As New CLS_Template(My.Resources.ReceivedView)
            bal.Description = My.Resources.ReceivedView
            bal.Fields = template.Fields
            bal.BookId = book.Id
            bal.ParentTemplate = book.TemplateId
            ' When the lookup found a saved view (Id > 0), reusing its Id makes reruns update that
            ' same view.
            If templateViewD IsNot Nothing And templateViewD.Id > 0 Then bal.Id = templateViewD.Id
            ' Serie, Folio, UUID, stamp date and Version are shown but locked in this view.
            bal.Fields.GetField("Serie", "E"c).Read_Only = True
            bal.Fields.GetField("Folio", "E"c).Read_Only = True
            bal.Fields.GetField("UUID del Comprobante", "E"c).Read_Only = True
            bal.Fields.GetField("Fecha Timbrado", "E"c).Read_Only = True
            bal.Fields.GetField("Version", "E"c).Read_Only = True
            ' Fecha_Importacion stays editable and gets the text Now() as its default value.
            bal.Fields.GetField("Fecha_Importacion", "E"c).Read_Only = False
            bal.Fields.GetField("Fecha_Importacion", "E"c).DefaultValue = "Now()"
            Return bal.Save
        Catch ex As Exception
            Throw New Exception(String.Format("Error al guardar la vista predeterminada del Comprobante. {0}", ex.Message), ex)
        End Try
    End Function


    ''' <summary>
    ''' Obtiene el binario de un RPT para generar el pdf de un comprobante
    ''' </summary>
    ''' <param name="UUID">UUID del comprobante</param>
    ''' <param name="EmisorRFC">RFC del emisor</param>
    ''' <param name="Serie">Serie</param>
    ''' <param name="Folio">Folio</param>
    Public Function GetComprobantePDF(UUID As String, EmisorRFC As String, Serie As String, Folio As String) As Byte()
        ' Renders one comprobante to PDF bytes through its published Crystal report. TempPath is
        ' checked first, then the comprobante is read through dn; if it is not found, the method
        ' returns Nothing. Otherwise the method reads the comprobante's series, lets
        ' CLS_ComprobanteBAL build the report data set and resolve the RPT, exports to a file in
        ' TempPath and returns that file's bytes. A missing RPT raises an exception instead of
        ' returning Nothing.
        Dim ImageBytes As Byte() = Nothing
        ' This check runs before any database access, so a missing TempPath fails even when the
        ' comprobante does not exist.
        If String.IsNullOrEmpty(TempPath) Then
            Throw New Exception("No se ha especificado el path temporal")
        End If

        'Obtiene el comprobante
        Dim comprobanteInfo As CLS_ComprobanteInfo = dn.GetComprobante(UUID, EmisorRFC, Serie, Folio)

        ' A comprobante not found by UUID, RFC, series and folio leaves ImageBytes as Nothing, and
        ' that is what the method returns.
        If comprobanteInfo IsNot Nothing Then
            'Intenta buscar el RPT primero para ver si lo genera con la info del cfdi o busca el de la serie
            Dim idSerie As Integer = comprobanteInfo.SerieId
            ' Both helper BALs receive this instance's connection string, so they read from the
            ' same database as dn.
            Dim serieInfo As CLS_SerieInfo = (New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}).GetSerie(idSerie)

            Dim myCfdBal As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
            Dim reportDS As DataSet = myCfdBal.GetReportDataSource(comprobanteInfo, serieInfo)

            ' The output folder is created on demand. CreateDirectory also builds any missing
            ' parent folders.
            If Not System.IO.Directory.Exists(TempPath) Then
                System.IO.Directory.CreateDirectory(TempPath)
            End If

            ' The returned path is combined below with gSystemConfig.TempDirectory, not with
            ' TempPath. Only the exported PDF is written to TempPath.
            Dim sRptFilePath As String = myCfdBal.LookForRPTPublished(comprobanteInfo)

            If Not String.IsNullOrEmpty(sRptFilePath) Then
                sRptFilePath = IO.Path.Combine(gSystemConfig.TempDirectory, sRptFilePath)
                ' The Try/Finally closes and disposes the report document even when Load, the
                ' parameter step or Export fails.
                Dim crReportDocument As New ReportDocument
                Try
                crReportDocument.Load(sRptFilePath)
                ' The data set is attached after Load and before the QR parameters and Export,
                ' because the loaded report is what receives it.
                crReportDocument.SetDataSource(reportDS)
                ' QR code parameters are filled from comprobanteInfo after the data source is set.
                myCfdBal.LoadQRCodeParameters(crReportDocument, comprobanteInfo)


                Dim crDiskFileDestinationOptions As New DiskFileDestinationOptions()
                ' File names combine the time stamp (yyyyMMddHHmmss) with a unique suffix, so two
                ' exports in the same second target different files.
                Dim sFile As String = IO.Path.Combine(TempPath, String.Format("{0}_{1}.pdf", Format(Now, "yyyyMMddHHmmss"), Guid.NewGuid().ToString("N")))
                crDiskFileDestinationOptions.DiskFileName = sFile
                crReportDocument.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                ' The destination type, the format options, the format type and the destination
                ' object must all be set before Export, which writes the PDF to sFile.
                crReportDocument.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                crReportDocument.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                crReportDocument.ExportOptions.DestinationOptions = crDiskFileDestinationOptions
                crReportDocument.Export()
                crDiskFileDestinationOptions = Nothing
                ' The file is read into memory only after Export has finished writing it.
                ImageBytes = CLS_FileAccess.GetFileAsByteArray(sFile)
                Finally
                    crReportDocument.Close()
                    crReportDocument.Dispose()
                End Try
            Else
                ' When no RPT is published for the comprobante, the method throws instead of
                ' returning Nothing.
                Throw New Exception("No se ha especificado el RPT con el formato para PDF")
            End If


        End If
        Return ImageBytes
    End Function

    ''' <summary>
    ''' Obtiene el binario de un RPT para generar el pdf de un comprobante
    ''' </summary>
    ''' <param name="ComprobanteId">Identificador del comprobante</param>
    Public Function GetComprobantePDF(ComprobanteId As Integer) As Byte()
        ' Same rendering sequence as the overload above, except that the comprobante is read by
        ' its numeric Id. The same rules hold: Nothing when it is not found, and an exception when
        ' TempPath or the RPT is missing.
        Dim ImageBytes As Byte() = Nothing
        If String.IsNullOrEmpty(TempPath) Then
            Throw New Exception("No se ha especificado el path temporal")
        End If

        'Obtiene el comprobante
        Dim comprobanteInfo As CLS_ComprobanteInfo = dn.GetComprobante(ComprobanteId)

        If comprobanteInfo IsNot Nothing Then
            'Intenta buscar el RPT primero para ver si lo genera con la info del cfdi o busca el de la serie
            Dim idSerie As Integer = comprobanteInfo.SerieId
            Dim serieInfo As CLS_SerieInfo = (New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}).GetSerie(idSerie)

            Dim myCfdBal As New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
            Dim reportDS As DataSet = myCfdBal.GetReportDataSource(comprobanteInfo, serieInfo)

            If Not System.IO.Directory.Exists(TempPath) Then
                System.IO.Directory.CreateDirectory(TempPath)
            End If

            Dim sRptFilePath As String = myCfdBal.LookForRPTPublished(comprobanteInfo)

            If Not String.IsNullOrEmpty(sRptFilePath) Then
                ' As in the other overload, the RPT is resolved against
                ' gSystemConfig.TempDirectory.
                sRptFilePath = IO.Path.Combine(gSystemConfig.TempDirectory, sRptFilePath)

                Dim crReportDocument As New ReportDocument
                Try
                crReportDocument.Load(sRptFilePath)
                crReportDocument.SetDataSource(reportDS)
                myCfdBal.LoadQRCodeParameters(crReportDocument, comprobanteInfo)

                Dim crDiskFileDestinationOptions As New DiskFileDestinationOptions()
                ' The Guid's N format gives 32 hex digits with no hyphens, so the name is a
                ' 14-digit time stamp, an underscore, those digits and .pdf.
                Dim sFile As String = IO.Path.Combine(TempPath, String.Format("{0}_{1}.pdf", Format(Now, "yyyyMMddHHmmss"), Guid.NewGuid().ToString("N")))
                crDiskFileDestinationOptions.DiskFileName = sFile
                crReportDocument.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                crReportDocument.ExportOptions.ExportFormatOptions = New PdfRtfWordFormatOptions()
                crReportDocument.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                crReportDocument.ExportOptions.DestinationOptions = crDiskFileDestinationOptions
                crReportDocument.Export()
                crDiskFileDestinationOptions = Nothing
                ImageBytes = CLS_FileAccess.GetFileAsByteArray(sFile)
                Finally
                    crReportDocument.Close()
                    crReportDocument.Dispose()
                End Try
            Else
                Throw New Exception("No se ha especificado el RPT con el formato para PDF")
            End If


        End If
        Return ImageBytes
    End Function

    ''' <summary>
    ''' Guarda el comprobante y sus datos.
    ''' </summary>
    ''' <returns>Identificador del comprobante guardado</returns>
    Public Function SaveComprobanteCBB(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        ' Saves a received comprobante in three steps. It marks Version as Recibida, returns -100
        ' when VerificaComprobante finds a matching record, and otherwise inserts through
        ' InsertCBB. A positive Id then triggers upload of SatReport as an attachment on the
        ' SatReport field of the eFact_ReceivedCFD book, under the current user's initials.
        ' Callers must treat -100 as the duplicate signal. Exceptions come back wrapped in the
        ' save message.
        Dim Id As Integer
        Try
            Dim ComprobanteDAO As New CLS_ReceivedComprobanteDAO
            Dim operationData As New CLS_OperacionInfo
            ' Version is set on the caller's object before the duplicate check, so it is changed
            ' even when -100 is returned.
            ComprobanteInfo.Version = "Recibida"
            If VerificaComprobante(ComprobanteInfo) = True Then
                Return -100
            End If

            ' A new DAO instance, not dn, performs the insert, and its return value is the
            ' method's result when no exception occurs.
            Id = ComprobanteDAO.InsertCBB(ComprobanteInfo)

            If Id > 0 Then
                Dim bookBal As New CLS_Book
                Dim fileBal As New CLS_FileFieldAttachmentBAL
                ' SatReport must not be Nothing, because Trim is called on it. A blank value skips
                ' the upload.
                If Not String.IsNullOrEmpty(ComprobanteInfo.SatReport.Trim) Then
                    ' The book id is looked up by name on every save, and the Id from the insert
                    ' ties the attachment to this record.
                    fileBal.UploadFile(bookBal.GetId("eFact_ReceivedCFD"), "eFact_ReceivedCFD", Id, "SatReport", gUsuario.Iniciales, ComprobanteInfo.SatReport)
                End If
            End If
            Return Id
        Catch ex As Exception
            Throw New Exception(String.Format("Error al guardar el comprobante. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Verifica si el comprobante existe en la base y su estatus
    ''' </summary>
    ''' <param name="comprobante">comprobante para buscar si ya existe</param>
    ''' <returns>en caso de ya existir se envia true si no hay ninguno se envia false</returns>
    Private Function VerificaComprobante(comprobante As CLS_ComprobanteInfo) As Boolean
        ' Duplicate test for SaveComprobanteCBB. Any non-Nothing result from GetComprobanteCBB
        ' counts as existing, whatever that record's status. Errors pass up to the caller, whose
        ' handler wraps them.
        Try
            Dim ComprobanteDAO As New CLS_ReceivedComprobanteDAO
            If ComprobanteDAO.GetComprobanteCBB(comprobante) IsNot Nothing Then

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#Region "Firmas"


    ''' <summary>
    ''' Verifica si existe el ciclo de firmas y las llaves. Devuelve true si actualizó catalogos de firmas
    ''' </summary>
    Public Function VerificaCicloDeFirmas() As Boolean
        ' Builds the signature workflow for received invoices, but only when the eFact_ReceivedCFD
        ' book exists; otherwise nothing is touched. Each entity is fetched by its key, created
        ' empty when missing, given fixed values and saved. The Id returned by one Save becomes
        ' the parent of the next level: the cycle, then three signer groups, then two users, then
        ' three read-only subsets backed by reports built for the cycle, each with an approve
        ' button and a reject button.
        Dim idLibro As Integer = New CLS_Book().GetId("eFact_ReceivedCFD")

        If idLibro > 0 Then
            Dim cicloDeFirmasBal As New CLS_CicloDeFirmasBAL
            Dim cicloFirmas As CLS_CicloDeFirmasInfo = cicloDeFirmasBal.GetEntityObject(ClaveCicloDeFirmas)

            ' An existing cycle is updated in place, so every run resets its descriptive fields to
            ' these values.
            If cicloFirmas Is Nothing Then
                Dim cicloDeFirmasNuevo As New CLS_CicloDeFirmasInfo
                cicloFirmas = cicloDeFirmasNuevo
            End If

            cicloFirmas.BookId = idLibro
            cicloFirmas.Clave = ClaveCicloDeFirmas
            cicloFirmas.Descripcion = "Ciclo de firmas de Facturas Recibidas"
            cicloFirmas.Nombre = "Facturas Recibidas"
            ' The cycle is of the sequential type, and the groups below carry orders 1, 2 and 3.
            cicloFirmas.TipodeCiclo = CLS_CicloDeFirmasInfo.eTipoDeCiclo.Secuencial

            ' idCiclo is the parent key for every group, report and subset built below.
            Dim idCiclo As Integer = cicloDeFirmasBal.Save(cicloFirmas)
            Dim gruposFirmantesBal As New CLS_GruposFirmantesBAL
            Dim gruposFirmantesInfo As CLS_GruposFirmantesInfo = gruposFirmantesBal.GetEntityObject(ClaveGrupoFirmante1)
            If gruposFirmantesInfo Is Nothing Then
                Dim gruposFirmantesNuevo As New CLS_GruposFirmantesInfo
                gruposFirmantesInfo = gruposFirmantesNuevo
            End If

            ' The key stored in Clave is the same value used for the lookup. That is what lets a
            ' rerun find and update the group instead of adding a new one.
            gruposFirmantesInfo.CicloId = idCiclo
            gruposFirmantesInfo.Clave = ClaveGrupoFirmante1
            gruposFirmantesInfo.Descripcion = "Grupo B"
            gruposFirmantesInfo.Nombre = "Grupo B"
            gruposFirmantesInfo.OrdenJerarquico = 1

            ' idGrupo and idGrupo2 are kept for the user assignments below. The Id of the third
            ' group is not captured, since no user is attached to it.
            Dim idGrupo As Integer = gruposFirmantesBal.Save(gruposFirmantesInfo)

            Dim gruposFirmantesInfo2 As CLS_GruposFirmantesInfo = gruposFirmantesBal.GetEntityObject(ClaveGrupoFirmante2)
            If gruposFirmantesInfo2 Is Nothing Then
                Dim gruposFirmantesNuevo As New CLS_GruposFirmantesInfo
                gruposFirmantesInfo2 = gruposFirmantesNuevo
            End If


            gruposFirmantesInfo2.CicloId = idCiclo
            gruposFirmantesInfo2.Clave = ClaveGrupoFirmante2
            gruposFirmantesInfo2.Descripcion = "Grupo M"
            gruposFirmantesInfo2.Nombre = "Grupo M"
            gruposFirmantesInfo2.OrdenJerarquico = 2

            Dim idGrupo2 As Integer = gruposFirmantesBal.Save(gruposFirmantesInfo2)

            Dim gruposFirmantesInfo3 As CLS_GruposFirmantesInfo = gruposFirmantesBal.GetEntityObject(ClaveGrupoFirmante3)
            If gruposFirmantesInfo3 Is Nothing Then
                Dim gruposFirmantesNuevo3 As New CLS_GruposFirmantesInfo
                gruposFirmantesInfo3 = gruposFirmantesNuevo3
            End If

            gruposFirmantesInfo3.CicloId = idCiclo
            gruposFirmantesInfo3.Clave = ClaveGrupoFirmante3
            gruposFirmantesInfo3.Descripcion = "Grupo A"
            gruposFirmantesInfo3.Nombre = "Grupo A"
            gruposFirmantesInfo3.OrdenJerarquico = 3

            gruposFirmantesBal.Save(gruposFirmantesInfo3)

            Dim usuariosFirmantesBal As New CLS_UsuariosFirmantesBAL
            ' Users are looked up by the same text that is later stored in Nombre.
            Dim UsuariosFirmantes1 As CLS_UsuariosFirmantesInfo = usuariosFirmantesBal.GetEntityObject("U.Firmante1")
            If UsuariosFirmantes1 Is Nothing Then
                Dim UsuariosFirmantesNuevo As New CLS_UsuariosFirmantesInfo
                UsuariosFirmantes1 = UsuariosFirmantesNuevo
            End If
            UsuariosFirmantes1.IdGrupo = idGrupo
            ' IdUsuario receives the string constant as it is. This user belongs to the group with
            ' order 1, and the second user below belongs to order 2.
            UsuariosFirmantes1.IdUsuario = ClaveUsuarioFirmante1
            UsuariosFirmantes1.Iniciales = "UF1"
            UsuariosFirmantes1.Nombre = "U.Firmante1"


            usuariosFirmantesBal.Save(UsuariosFirmantes1)

            Dim UsuariosFirmantes2 As CLS_UsuariosFirmantesInfo = usuariosFirmantesBal.GetEntityObject("U.Firmante2")
            If UsuariosFirmantes2 Is Nothing Then
                Dim UsuariosFirmantesNuevo2 As New CLS_UsuariosFirmantesInfo
                UsuariosFirmantes2 = UsuariosFirmantesNuevo2
            End If
            UsuariosFirmantes2.IdGrupo = idGrupo2
            UsuariosFirmantes2.IdUsuario = ClaveUsuarioFirmante2
            UsuariosFirmantes2.Iniciales = "uf2"
            UsuariosFirmantes2.Nombre = "U.Firmante2"
            usuariosFirmantesBal.Save(UsuariosFirmantes2)


            ' First subset: the general list of received invoices for signing.
            Dim subSetBAL As New CLS_SubSet()
            Dim subsetInfo As CLS_SubsetInfo
            subsetInfo = subSetBAL.GetSubSetConfiguration(ClaveSubConjuntoFirmasFacturasRecibidasGenerales)
            If subsetInfo Is Nothing Then
                subsetInfo = New CLS_SubsetInfo()
            End If

            Dim reportsBAL As New CLS_BasicReportsBAL()
            ' The report is built for this cycle before the subset is saved, so its Id can become
            ' SourceId.
            Dim reportTabla2 As Integer = reportsBAL.ReporteBaseFirmasDeFacturasRecibidasGenerales(idCiclo)

            ' Each subset here is read-only, with no new, edit, grid-edit or delete actions, while
            ' the email, Excel and preview buttons stay visible.
            subsetInfo.AllowDelete = False
            subsetInfo.AllowEdit = False
            subsetInfo.AllowEditOnGrid = False
            subsetInfo.AllowNew = False
            subsetInfo.IdCicloDeFirmas = idCiclo
            subsetInfo.Code = ClaveSubConjuntoFirmasFacturasRecibidasGenerales
            subsetInfo.DisplayEmailButton = True
            subsetInfo.DisplayExcelButton = True
            subsetInfo.DisplayPreviewButton = True
            subsetInfo.ReadOnly = True
            subsetInfo.SourceId = reportTabla2
            subsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report
            subsetInfo.Title = "Facturas Recibidas Generales"

            ' The subset Id keys the buttons created next.
            Dim idSubConjunto As Integer = subSetBAL.Save(subsetInfo)

            'Creación de botones para aprobar o rechazar firma (uno para cada grupo de firma).
            Dim buttonsBAL As New CLS_Button
            ' The search filter combines program name, section, subset Id and description. Each
            ' subset therefore gets at most one button per description, and on reruns a match
            ' skips both creation and icon upload.
            Dim filterButton As New CLS_ButtonInfo With {.ProgramName = CLS_ButtonInfo.eProgramName.SubSet.ToString(), .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Screen.ToString(), .IdConfiguracion = idSubConjunto, .Description = "Aprobar para firma"}
            Dim buttonList As List(Of CLS_ButtonInfo) = buttonsBAL.FindBy(filterButton)

            If buttonList Is Nothing OrElse buttonList.Count <= 0 Then
                ' The filter object itself is completed and saved, so the stored button carries
                ' exactly the values the next run searches for.
                filterButton.ExeFullPath = "aprobarfirmaicon"
                filterButton.ExeParameters = "45"
                filterButton.ProcessType = CLS_ButtonInfo.eType.Generic
                filterButton.Prompt = "Aprobar para firma"

                Dim buttonId As Integer = buttonsBAL.Save(filterButton)

                ' Icon handling: the embedded PNG resource is written to an Images folder under
                ' the current directory, uploaded to the button, then deleted. Any failure in this
                ' block is swallowed, so the button stays saved even without an icon.
                Try

                    Dim ImagesDir As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Images")

                    If Not System.IO.Directory.Exists(ImagesDir) Then
                        System.IO.Directory.CreateDirectory(ImagesDir)
                    End If

                    ' Each icon file is deleted right after its upload, before the next button
                    ' writes a file whose time-stamped name may be identical.
                    Dim ImageFile As String = System.IO.Path.Combine(ImagesDir, String.Format("openbook-{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    CLS_FileAccess.WriteFile(ImageFile, CLS_Image.ConvertImageToByteArray(My.Resources.fileapprove, Drawing.Imaging.ImageFormat.Png))

                    buttonsBAL.UploadIconImageFile(buttonId, ImageFile, gUsuario.Iniciales)

                    IO.File.Delete(ImageFile)
                Catch ex As Exception

                End Try

            End If



            ' Reject button for the same subset, found or created through the same four-field
            ' filter.
            Dim filterButton2 As New CLS_ButtonInfo With {.ProgramName = CLS_ButtonInfo.eProgramName.SubSet.ToString(), .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Screen.ToString(), .IdConfiguracion = idSubConjunto, .Description = "Rechazar firma"}
            Dim buttonList2 As List(Of CLS_ButtonInfo) = buttonsBAL.FindBy(filterButton2)

            If buttonList2 Is Nothing OrElse buttonList2.Count <= 0 Then
                filterButton2.ExeFullPath = "pdtfprentIcono"
                filterButton2.ExeParameters = "unapproveicon"
                filterButton2.ProcessType = CLS_ButtonInfo.eType.Generic
                filterButton2.Prompt = "Rechazar firma"
                Dim buttonId As Integer = buttonsBAL.Save(filterButton2)

                Try

                    Dim ImagesDir As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Images")

                    If Not System.IO.Directory.Exists(ImagesDir) Then
                        System.IO.Directory.CreateDirectory(ImagesDir)
                    End If

                    Dim ImageFile As String = System.IO.Path.Combine(ImagesDir, String.Format("openbook-{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    CLS_FileAccess.WriteFile(ImageFile, CLS_Image.ConvertImageToByteArray(My.Resources.fileunapprove, Drawing.Imaging.ImageFormat.Png))

                    buttonsBAL.UploadIconImageFile(buttonId, ImageFile, gUsuario.Iniciales)

                    IO.File.Delete(ImageFile)
                Catch ex As Exception

                End Try

            End If

            ' Second subset: invoices already signed, backed by a report built for the same cycle
            ' by ReporteBaseFirmasDeFacturasRecibidasFirmadas.
            Dim subSetBAL2 As New CLS_SubSet()
            Dim subsetInfo2 As CLS_SubsetInfo
            subsetInfo2 = subSetBAL2.GetSubSetConfiguration(ClaveSubConjuntoFirmasFacturasRecibidasFirmadas)

            If subsetInfo2 Is Nothing Then
                subsetInfo2 = New CLS_SubsetInfo()
            End If

            Dim reportsBAL2 As New CLS_BasicReportsBAL()
            Dim reporteFirmadas As Integer = reportsBAL2.ReporteBaseFirmasDeFacturasRecibidasFirmadas(idCiclo)

            subsetInfo2.AllowDelete = False
            subsetInfo2.AllowEdit = False
            subsetInfo2.AllowEditOnGrid = False
            subsetInfo2.AllowNew = False
            subsetInfo2.IdCicloDeFirmas = idCiclo
            subsetInfo2.Code = ClaveSubConjuntoFirmasFacturasRecibidasFirmadas
            subsetInfo2.DisplayEmailButton = True
            subsetInfo2.DisplayExcelButton = True
            subsetInfo2.DisplayPreviewButton = True
            subsetInfo2.ReadOnly = True
            subsetInfo2.SourceId = reporteFirmadas
            subsetInfo2.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report
            subsetInfo2.Title = "Facturas Recibidas Autorizadas"

            Dim idSubConjunto2 As Integer = subSetBAL2.Save(subsetInfo2)

            'Creación de botones para aprobar o rechazar firma (uno para cada grupo de firma).
            Dim filterButton3 As New CLS_ButtonInfo With {.ProgramName = CLS_ButtonInfo.eProgramName.SubSet.ToString(), .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Screen.ToString(), .IdConfiguracion = idSubConjunto2, .Description = "Aprobar para firma"}
            ' The buttons for the second subset repeat the same find-or-create and icon steps,
            ' keyed by idSubConjunto2.
            Dim buttonList3 As List(Of CLS_ButtonInfo) = buttonsBAL.FindBy(filterButton3)

            If buttonList3 Is Nothing OrElse buttonList3.Count <= 0 Then
                filterButton3.ExeFullPath = "aprobarfirmaicon"
                filterButton3.ExeParameters = "45"
                filterButton3.ProcessType = CLS_ButtonInfo.eType.Generic
                filterButton3.Prompt = "Aprobar para firma"
                Dim buttonId As Integer = buttonsBAL.Save(filterButton3)

                Try

                    Dim ImagesDir As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Images")

                    If Not System.IO.Directory.Exists(ImagesDir) Then
                        System.IO.Directory.CreateDirectory(ImagesDir)
                    End If

                    Dim ImageFile As String = System.IO.Path.Combine(ImagesDir, String.Format("openbook-{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    CLS_FileAccess.WriteFile(ImageFile, CLS_Image.ConvertImageToByteArray(My.Resources.fileapprove, Drawing.Imaging.ImageFormat.Png))

                    buttonsBAL.UploadIconImageFile(buttonId, ImageFile, gUsuario.Iniciales)

                    IO.File.Delete(ImageFile)
                Catch ex As Exception

                End Try

            End If

            Dim filterButton4 As New CLS_ButtonInfo With {.ProgramName = CLS_ButtonInfo.eProgramName.SubSet.ToString(), .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Screen.ToString(), .IdConfiguracion = idSubConjunto2, .Description = "Rechazar firma"}
            Dim buttonList4 As List(Of CLS_ButtonInfo) = buttonsBAL.FindBy(filterButton4)

            If buttonList4 Is Nothing OrElse buttonList4.Count <= 0 Then
                filterButton4.ExeFullPath = "pdtfprentIcono"
                filterButton4.ExeParameters = "unapproveicon"
                filterButton4.ProcessType = CLS_ButtonInfo.eType.Generic
                filterButton4.Prompt = "Rechazar firma"
                Dim buttonId As Integer = buttonsBAL.Save(filterButton4)

                Try

                    Dim ImagesDir As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Images")

                    If Not System.IO.Directory.Exists(ImagesDir) Then
                        System.IO.Directory.CreateDirectory(ImagesDir)
                    End If

                    Dim ImageFile As String = System.IO.Path.Combine(ImagesDir, String.Format("openbook-{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    CLS_FileAccess.WriteFile(ImageFile, CLS_Image.ConvertImageToByteArray(My.Resources.fileunapprove, Drawing.Imaging.ImageFormat.Png))

                    buttonsBAL.UploadIconImageFile(buttonId, ImageFile, gUsuario.Iniciales)

                    IO.File.Delete(ImageFile)
                Catch ex As Exception

                End Try

            End If


            ' Third subset: invoices still pending signature, backed by the report for pending
            ' items in this cycle.
            Dim subSetBAL3 As New CLS_SubSet()
            Dim subsetInfo3 As CLS_SubsetInfo
            subsetInfo3 = subSetBAL3.GetSubSetConfiguration(ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar)
            If subsetInfo3 Is Nothing Then
                subsetInfo3 = New CLS_SubsetInfo()
            End If

            Dim reportsBAL3 As New CLS_BasicReportsBAL()
            Dim reportDocs As Integer = reportsBAL3.ReporteBaseFirmasDeFacturasRecibidasPorRealizar(idCiclo)

            subsetInfo3.AllowDelete = False
            subsetInfo3.AllowEdit = False
            subsetInfo3.AllowEditOnGrid = False
            subsetInfo3.AllowNew = False
            subsetInfo3.IdCicloDeFirmas = idCiclo
            subsetInfo3.Code = ClaveSubConjuntoFirmasFacturasRecibidasPorFirmar
            subsetInfo3.DisplayEmailButton = True
            subsetInfo3.DisplayExcelButton = True
            subsetInfo3.DisplayPreviewButton = True
            subsetInfo3.ReadOnly = True
            subsetInfo3.SourceId = reportDocs
            subsetInfo3.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report
            subsetInfo3.Title = "Facturas Recibidas Por Firmar"

            Dim idSubConjunto3 As Integer = subSetBAL3.Save(subsetInfo3)

            ' Approve and reject buttons for the third subset follow the same pattern, keyed by
            ' idSubConjunto3.
            Dim filterButton5 As New CLS_ButtonInfo With {.ProgramName = CLS_ButtonInfo.eProgramName.SubSet.ToString(), .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Screen.ToString(), .IdConfiguracion = idSubConjunto3, .Description = "Aprobar para firma"}
            Dim buttonList5 As List(Of CLS_ButtonInfo) = buttonsBAL.FindBy(filterButton5)

            If buttonList5 Is Nothing OrElse buttonList5.Count <= 0 Then
                filterButton5.ExeFullPath = "aprobarfirmaicon"
                filterButton5.ExeParameters = "45"
                filterButton5.ProcessType = CLS_ButtonInfo.eType.Generic
                filterButton5.Prompt = "Aprobar para firma"

                Dim buttonId As Integer = buttonsBAL.Save(filterButton5)

                Try

                    Dim ImagesDir As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Images")

                    If Not System.IO.Directory.Exists(ImagesDir) Then
                        System.IO.Directory.CreateDirectory(ImagesDir)
                    End If

                    Dim ImageFile As String = System.IO.Path.Combine(ImagesDir, String.Format("openbook-{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    CLS_FileAccess.WriteFile(ImageFile, CLS_Image.ConvertImageToByteArray(My.Resources.fileapprove, Drawing.Imaging.ImageFormat.Png))

                    buttonsBAL.UploadIconImageFile(buttonId, ImageFile, gUsuario.Iniciales)

                    IO.File.Delete(ImageFile)
                Catch ex As Exception

                End Try

            End If

            Dim filterButton6 As New CLS_ButtonInfo With {.ProgramName = CLS_ButtonInfo.eProgramName.SubSet.ToString(), .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Screen.ToString(), .IdConfiguracion = idSubConjunto3, .Description = "Rechazar firma"}
            Dim buttonList6 As List(Of CLS_ButtonInfo) = buttonsBAL.FindBy(filterButton6)

            If buttonList6 Is Nothing OrElse buttonList6.Count <= 0 Then
                filterButton6.ExeFullPath = "pdtfprentIcono"
                filterButton6.ExeParameters = "unapproveicon"
                filterButton6.ProcessType = CLS_ButtonInfo.eType.Generic
                filterButton6.Prompt = "Rechazar firma"
                Dim buttonId As Integer = buttonsBAL.Save(filterButton6)

                Try

                    Dim ImagesDir As String = System.IO.Path.Combine(Environment.CurrentDirectory, "Images")

                    If Not System.IO.Directory.Exists(ImagesDir) Then
                        System.IO.Directory.CreateDirectory(ImagesDir)
                    End If

                    Dim ImageFile As String = System.IO.Path.Combine(ImagesDir, String.Format("openbook-{0}.png", Date.Now.ToString("yyyyMMddHHmmss")))
                    CLS_FileAccess.WriteFile(ImageFile, CLS_Image.ConvertImageToByteArray(My.Resources.fileunapprove, Drawing.Imaging.ImageFormat.Png))

                    buttonsBAL.UploadIconImageFile(buttonId, ImageFile, gUsuario.Iniciales)

                    IO.File.Delete(ImageFile)
                Catch ex As Exception

                End Try

            End If

        End If

        ' True is returned whether or not the book existed.
        Return True

    End Function

#End Region
    ''' <summary>
    ''' Actuliza la referencia de un comentario por proveedor segun el uuid
    ''' </summary>
    ''' <param name="uuid">uuid del comprobante</param>
    ''' <param name="docsap">numero de documento sap</param>
    ''' <param name="referencia">referencia</param>
    Public Function UpdateReferencia(uuid As String, docsap As String, referencia As String) As Boolean
        ' Uses a new DAO instance rather than dn, passes uuid, docsap and referencia unchanged and
        ' returns its result.
        Dim recbDAO As New CLS_ReceivedComprobanteDAO
        Return recbDAO.UpdateReferencia(uuid, docsap, referencia)
    End Function
    ''' <summary>
    ''' Agrega columnas a las tablas de receibido para poder guardar mas datos
    ''' </summary>
    ''' <returns>necesita actualizar</returns>
    Public Function Addcolumns() As Boolean
        ' Adds extra columns by sending one SQL batch. The batch targets the header table of the
        ' eFact_ReceivedCFD book and the name formed by appending ##VERSION to it. The physical
        ' header name comes from CLS_MAESTRA using this instance's connection string. The result
        ' is True when the count reported by ExecuteNonQuery is nonzero, and any exception returns
        ' False instead of propagating.
        Try
            Dim tableName As String = "eFact_ReceivedCFD"
            Dim strSQL As New StringBuilder
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' Example: if the lookup returns H, the statements target the texts H and H##VERSION,
            ' each with its own list of columns.
            Dim headerTableName As String = Maestra.GetHeaderTableName(tableName)
            ' Each column is added once per table. A run that meets an existing column raises an
            ' error, and the Catch turns that into False.
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION ADD CustomsAdditionalInstructions Varchar(3100)")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_Bedel1 int NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_EstimatedPackaging int NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION  ADD Custom_Value varchar(50) NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_AduanaId int NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION  ADD Custom_Representation text NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_RepresentationTypeId int NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION  ADD Custom_ShipmentAmount varchar(50) NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_AduanaNombre text NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION ADD Custom_ShipmentTypeId int NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_ShipmentType varchar(50)  NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION ADD Custom_TransportId int NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_Transport varchar(50) NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION ADD Custom_Weight  int NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_NumeroPedimento  varchar(50) NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION ADD Custom_CountryOrigin int NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_CountryOriginText nvarchar(max) NULL")
            strSQL.AppendLine("GO")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "##VERSION ADD Custom_CountryDestination int NULL")
            strSQL.AppendLine("ALTER TABLE " & headerTableName & "  ADD Custom_CountryDestinationText nvarchar(max) NULL")
            strSQL.AppendLine("GO")
            Return (SqlHelper.ExecuteNonQuery(strSQL.ToString, ConnectionString) <> 0)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Obtiene un comprobante mediante el uuid del timbre fiscal   
    ''' </summary>
    ''' <param name="UUID">UUID del comprobante</param>
    Public Function GetComprobante(UUID As String) As CLS_ComprobanteInfo
        Try
            ' Thin wrapper over dn. The DAO's exception message is carried into the new
            ' exception's text.
            Return dn.GetComprobante(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener el comprobante. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Busca el xml del comprobante en cuestión
    ''' </summary>
    ''' <param name="UUID">Identificador del comprobante</param>
    ''' <returns>XML correspondiente al comprobante solicitado</returns>
    Public Function GetXml(UUID As String) As String
        Try
            ' Returns the stored XML text for the UUID exactly as the DAO gives it.
            Dim xml As String = dn.GetXml(UUID)
            Return xml
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener el xml. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el acuse de cancelaci[on del cfdi seleccionado
    ''' </summary>
    ''' <param name="UUID">identificador del cfdi</param>
    ''' <returns>xml del acuse de cancelación</returns>
    Public Function GetXmlAcuseCancelado(UUID As String) As String
        Try
            ' Returns the cancellation acknowledgement XML for the UUID as provided by dn.
            Return dn.GetXmlAcuseCancelado(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener el acuse de cancelación. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Verifica si existe un comprobante con el identificador proporcionado
    ''' </summary>
    ''' <param name="UUID">Identificador del comprobante</param>
    ''' <returns>True si existe</returns>
    Public Function ExisteComprobante(UUID As String) As Boolean
        Try
            ' Existence is decided by the DAO. A lookup failure becomes an exception, not a False
            ' result.
            Return dn.ExisteComprobante(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("No se encontró comprobante proporcionado. {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Verifica si existe una lista de comprobantes con la lista de uuid's proporcionada
    ''' </summary>
    Public Function ExisteListaComprobante(UUIDList As List(Of String)) As Boolean
        Try
            ' The list is passed through unchanged, and the DAO decides what "exists" means for a
            ' whole list.
            Return dn.ExisteListaComprobante(UUIDList)
        Catch ex As Exception
            Throw New Exception(String.Format("Se produjo un error al extraer la lista de comprobantes. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Obtiene la lista de Comprobantes recibidos que no se han firmado.
    ''' </summary>
    Public Function GetPendingCFD() As DataTable
        Try
            ' Returns the DAO's DataTable of received comprobantes not yet signed, wrapping any
            ' error in the pending-report message.
            Return dn.GetPendingCFD()
        Catch ex As Exception
            Throw New Exception(String.Format("Se produjo un error al extraer el reporte de comprobantes pendientes por aprobar. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Verifica si existe los email templates
    ''' </summary>
    Public Shared Sub VerifyMailTemplate()
        ' Shared setup of the two notification templates read by SendReceivedReport. Their names
        ' equal the constants in EmailTemplateNames. Each template is created only when the lookup
        ' returns Nothing; unlike VerifyReceivedCFDRows, a returned template with Id 0 is not
        ' recreated. Failures are appended to the received-comprobantes log file instead of being
        ' thrown.
        Try
            Dim emailBAL As New CLS_EmailTemplate
            Dim emailTemplate As CLS_EmailTemplateInfo = emailBAL.GetEmailTemplate("RecibidosImportados")
            If emailTemplate Is Nothing Then
                emailTemplate = New CLS_EmailTemplateInfo
                emailTemplate.Name = "RecibidosImportados"
                emailTemplate.EmailSender = "soporte@soporte-cfdi.example"
                emailTemplate.DisplayName = "eFacturas"
                emailTemplate.Subject = "Comprobantes recibidos importados"
                emailTemplate.Body = "El presente emalil es para notificarle que los comprobantes que se recibieron de sus proveedores se han importado satisfactoriamente al sistema."
                emailBAL.Save(emailTemplate)
            End If

            ' The same emailBAL instance serves the second lookup and save.
            emailTemplate = emailBAL.GetEmailTemplate("RecibidosConError")
            If emailTemplate Is Nothing Then
                emailTemplate = New CLS_EmailTemplateInfo
                emailTemplate.Name = "RecibidosConError"
                emailTemplate.EmailSender = "soporte@soporte-cfdi.example"
                emailTemplate.DisplayName = "eFacturas"
                emailTemplate.Subject = "Error en proceso: Comprobantes recibidos"
                emailTemplate.Body = "El presente emalil es para notificarle que los comprobantes que se recibieron de sus proveedores no han podido ser exportados."
                emailBAL.Save(emailTemplate)
            End If

        Catch ex As Exception
            ' The log line has the current time in brackets, then the fixed text naming both
            ' templates, then the exception message.
            System.IO.File.AppendAllLines(MOD_Paths.ReceivedComprobantesLogFile, {String.Format("[{0}] Error en la verificación de las plantillas de correo electrónico RecibidosImportados y RecibidosConError. {1}", Now.ToString(), ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Envía el respectivo reporte de cfdi's recibidos con éxito o con error de una fecha especificada.
    ''' </summary>
    ''' <param name="_fecha">Fecha de importación del cfdi.</param>
    ''' <param name="tipoReporte">Tipo de reporte</param>
    Public Shared Sub SendReceivedReport(_fecha As Date, tipoReporte As CLS_ReceivedComprobanteDAO.TipoReporteRecibidos)
        ' Emails the received-import report to the administrator addresses. The checks run in
        ' order: client configuration present, SmtpLogin present and a valid address, interface
        ' configuration present; each failure throws. If no valid recipient is found, nothing is
        ' sent and no error is raised. tipoReporte picks the template: Importados selects
        ' RecibidosImportados, and every other value selects RecibidosConError. All exceptions are
        ' rewrapped with one common message.
        Try
            Dim clientConfigBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
            Dim clientConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = clientConfigBAL.GetConfig()
            If clientConfig Is Nothing Then
                Throw New Exception("No se ha especificado la configuración del sistema.")
            Else
                ' SmtpLogin serves as both the SMTP user and the sender address in the send call
                ' below, so it must be a valid address.
                If String.IsNullOrWhiteSpace(clientConfig.SmtpLogin) OrElse Not CLS_Email.IsValidEmailAddress(clientConfig.SmtpLogin) Then
                    Throw New Exception("No se ha especificado un e-mail de administrador electrónico válido.")
                Else
                    ' Declared As Object, so GetInterfaseConfig is bound at run time and its
                    ' result is then converted to CLS_InterfaseBetaConfigInfo.
                    Dim interfaseBal As Object = New CLS_InterfaseBetaConfigBAL
                    Dim beneConfig As CLS_InterfaseBetaConfigInfo = interfaseBal.GetInterfaseConfig()

                    If beneConfig Is Nothing Then
                        Throw New Exception("No se ha especificado la configuración del sistema.")
                    Else

                        Dim adminEmailList As New List(Of String)
                        If Not String.IsNullOrWhiteSpace(beneConfig.EmailForResults) Then
                            ' Example: a value with two addresses separated by ";;" and a trailing
                            ' ";" splits into just two entries, because empty entries are removed.
                            ' Each entry must still pass IsValidEmailAddress, and an invalid one
                            ' is skipped silently.
                            Dim emailArray() As String = beneConfig.EmailForResults.Split({";"}, StringSplitOptions.RemoveEmptyEntries)
                            Dim email As String = String.Empty
                            For index = 0 To emailArray.Length - 1
                                email = emailArray(index)
                                If Not String.IsNullOrWhiteSpace(email) AndAlso CLS_Email.IsValidEmailAddress(email) Then
                                    adminEmailList.Add(email)
                                End If
                            Next
                        End If

                        ' With zero valid recipients the method returns without sending and
                        ' without an error.
                        If adminEmailList.Count > 0 Then

                            ' The same If expression chooses the template name here and in the
                            ' error message below.
                            Dim adminEmailTemplate As CLS_EmailTemplateInfo = (New CLS_EmailTemplate).GetEmailTemplate(If(tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, EmailTemplateNames.RecibidosImportados, EmailTemplateNames.RecibidosConError))
                            If adminEmailTemplate Is Nothing Then
                                Throw New Exception(String.Format("No se ha especificado la plantilla {0}.", If(tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, EmailTemplateNames.RecibidosImportados, EmailTemplateNames.RecibidosConError)))
                            Else

                                Dim attachmentFileList As New List(Of String)
                                ' The file name is Reporte_ followed by today's date as yyyyMMdd
                                ' and .xlsx, inside RecibidosTemp under the current directory. The
                                ' date is the sending date; _fecha only selects the data.
                                Dim sFileName As String = String.Format("Reporte_{0}.xlsx", Now.ToString("yyyyMMdd"))
                                Dim sDirectory As String = IO.Path.Combine(Environment.CurrentDirectory, "RecibidosTemp")
                                Dim sFileFullPath As String = IO.Path.Combine(sDirectory, sFileName)
                                ' Data is gathered across all configured companies before the
                                ' folder is created.
                                Dim multiReportDS As DataSet = GetMultiCompanyReceivedData(_fecha, tipoReporte)

                                ' An empty DataSet, where no company had rows, counts as no data.
                                ' The body then gets a notice appended, and the mail goes out with
                                ' no attachment.
                                If multiReportDS IsNot Nothing AndAlso multiReportDS.Tables.Count > 0 Then
                                    If Not IO.Directory.Exists(sDirectory) Then
                                        IO.Directory.CreateDirectory(sDirectory)
                                    End If


                                    ' The exporter gets the folder and the name without extension,
                                    ' and it appends .xlsx itself. The file is attached only when
                                    ' the exporter returns True.
                                    If ExportMultiProjectDataSet(multiReportDS, sDirectory, IO.Path.GetFileNameWithoutExtension(sFileName), tipoReporte) Then
                                        attachmentFileList.Add(sFileFullPath)
                                    End If
                                Else
                                    ' The notice is added only to the template object loaded in
                                    ' memory; nothing saves it back.
                                    adminEmailTemplate.Body += vbNewLine & "NO SE ENCONTRARON DATOS QUE PRESENTAR EN EL REPORTE QUE ACOMPAÑA EL CORREO ELECTRÓNICO."
                                End If

                                ' The Finally removes the workbook whether or not sending
                                ' succeeds. A failed delete is ignored, so it cannot replace an
                                ' exception from the send.
                                Try
                                    ' Arguments in order: SMTP server, port, login and password,
                                    ' then SmtpLogin again as sender with the template's display
                                    ' name, then the recipients, subject, body, two flags, the
                                    ' attachment list and the SSL setting.
                                    CLS_Email.SendEmailMessage(clientConfig.SmtpServer, clientConfig.SmtpPort, clientConfig.SmtpLogin, clientConfig.SmtpPass, _
                                    clientConfig.SmtpLogin, adminEmailTemplate.DisplayName, adminEmailList, _
                                    adminEmailTemplate.Subject, adminEmailTemplate.Body, _
                                    False, True, attachmentFileList, clientConfig.SmtpSSL)
                                Finally
                                    Try
                                        If IO.File.Exists(sFileFullPath) Then
                                            IO.File.Delete(sFileFullPath)
                                        End If
                                    Catch
                                    End Try
                                End Try
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Error al enviar reporte con éxito. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene todos los comprobantes importados o con error a partir de la fecha solicitada
    ''' </summary>
    Public Shared Function GetMultiCompanyReceivedData(Fecha As Date, tipoReporte As CLS_ReceivedComprobanteDAO.TipoReporteRecibidos) As DataSet
        ' Collects one DataTable per configured project, each read with that project's own
        ' connection string. Only projects that return rows are added, so the result can be an
        ' empty DataSet. Nothing is returned only when there is no configuration or its project
        ' list is empty. Failures are rewrapped with the multi-company message.
        Try
            Dim configInfo As CLS_MultiCompanyConfigInfo = CLS_MultiCompanyConfigInfo.LoadConfig

            If configInfo IsNot Nothing Then
                If configInfo.ProjectsConfigList.Count > 0 Then
                    Dim multiCompanyDS As New DataSet
                    For Each proj As CLS_MultiCompanyConfigInfo.ProjectConfigInfo In configInfo.ProjectsConfigList
                        Dim connStr As String = GetProjectConnectionString(proj.ProjectId)
                        Dim dt As DataTable = CLS_ReceivedComprobanteDAO.GetReceivedData(Fecha, tipoReporte, connStr)
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            If tipoReporte = CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Errores Then
                                ' For error reports the UUID Importado column is dropped before
                                ' the table is added.
                                dt.Columns.Remove("UUID Importado")
                            End If
                            ' Each table is named after the project's RFC, which becomes the
                            ' worksheet name. Table names within a DataSet must be unique, so two
                            ' projects with the same RFC make Tables.Add throw.
                            dt.TableName = proj.RFC
                            multiCompanyDS.Tables.Add(dt)
                        End If
                    Next

                    Return multiCompanyDS
                End If
            End If

            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo obtener los comprobantes importados de todas las compañías. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Importa el dataset al documento de excel y para cada tabla crea un sheet y se le da como el nombre de la tabla
    ''' </summary>
    ''' <param name="multiReportDS">dataset con las tablas de datos a meeter al libro de excel </param>
    ''' <param name="sDirectory">directorio donde se almacenara el libro de excel</param>
    ''' <param name="FileName">nombre del archivo </param>
    Private Shared Function ExportMultiProjectDataSet(multiReportDS As DataSet, sDirectory As String, FileName As String, _tipoReporte As DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos) As Boolean
        ' Writes each table of the DataSet to its own worksheet in a new workbook and saves it as
        ' an OpenXML .xlsx file. Returns False without writing when the DataSet, folder or file
        ' name is missing or the name is blank. Any export error is printed to the console and
        ' rethrown.
        Try
            If multiReportDS IsNot Nothing AndAlso sDirectory IsNot Nothing AndAlso FileName IsNot Nothing AndAlso FileName.Trim <> String.Empty Then

                ' The workbook is created for the current culture. A new workbook already holds
                ' one worksheet, and the first table uses it.
                Dim workbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(System.Globalization.CultureInfo.CurrentCulture)
                Dim sheetIdx As Integer = 0
                Dim columLetters() As Char = "ABCDEFGHIJKLMNOPQRSTUVWXYZAAABACADAEAFAGAHAIAJAKALAMANAOAPAQARASATAUAVAW".ToCharArray()


                For Each dt As DataTable In multiReportDS.Tables
                    ' Example: with three tables, the first uses the initial sheet at index 0, and
                    ' two more are added for indices 1 and 2.
                    If sheetIdx <> 0 Then
                        workbook.Worksheets.Add()
                    End If
                    Dim worksheet As SpreadsheetGear.IWorksheet = workbook.Worksheets(sheetIdx)
                    With worksheet.Cells.Item("A1")
                        ' Copying at A1 with no flags puts the column names in row 1 and the data
                        ' from row 2 down.
                        .CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None)
                        ' The header bold range ends at the letter at index Count minus 1. For
                        ' example, 5 columns give E and the range A1:E1.
                        .Item(String.Format("A1:{0}1", columLetters(dt.Columns.Count - 1).ToString())).Font.Bold = True
                        .Item(String.Format("D2:{0}{1}", If(_tipoReporte = DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "D", "I"), dt.Rows.Count.ToString())).EntireColumn.NumberFormat = "dd/MM/yyyy hh:mm tt"
                        .Item(String.Format("E2:{0}{1}", If(_tipoReporte = DataLayer.CLS_ReceivedComprobanteDAO.TipoReporteRecibidos.Importados, "E", "H"), dt.Rows.Count.ToString())).EntireColumn.NumberFormat = "dd/MM/yyyy"
                    End With
                    ' AutoFit runs after the data and formats are in place, so column widths match
                    ' the formatted text.
                    worksheet.UsedRange.Columns.AutoFit()
                    ' The sheet takes the table's name, which is the company RFC set in
                    ' GetMultiCompanyReceivedData.
                    worksheet.Name = dt.TableName
                    sheetIdx += 1
                Next

                ' The folder is passed through mod_path_ before the name and .xlsx are appended.
                ' SendReceivedReport attaches Path.Combine(folder, name.xlsx), so both paths must
                ' point to the same file.
                Dim sPath As String = String.Concat(PROCNASA.Funciones.mod_path_(sDirectory), FileName, ".xlsx")
                workbook.SaveAs(sPath, SpreadsheetGear.FileFormat.OpenXMLWorkbook)
                ' The workbook is closed after SaveAs, and True is returned only after the save
                ' has completed.
                workbook.Close()

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("CLS_ReceivedComprobanteBAL.ExportMultiProjectDataSet(): {0}", ex.ToString))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Estructura utilizada para nombrar correctamente cada una de las plantillas de email de uso para la importación de documentos recibidos.
    ''' </summary>
    Public Structure EmailTemplateNames
        ''' <summary>
        ''' A VB Structure must declare at least one instance field, and this byte provides it. The
        ''' Const members have no access modifier, and inside a Structure they default to Public,
        ''' which lets SendReceivedReport read them.
        ''' </summary>
        Private reserved As Byte
        ''' <summary>
        ''' Nombre de la plantilla que notifica al administrador electrónico que los documentos recibidos se han importado exitosamente.
        ''' </summary>
        Const RecibidosImportados As String = "RecibidosImportados"
        ''' <summary>
        ''' Nombre de la plantilla que notifica al administrador electrónico que los documentos recibidos no han sido exportados exitosamente.
        ''' </summary>
        Const RecibidosConError As String = "RecibidosConError"
    End Structure

    ''' <summary>
    ''' Diccionario de variables que son usadas para insertar valores dinámicos en las plantillas de correo electrónico.
    ''' </summary>
    Public Class EmailVariables
        ''' <summary>
        ''' Etiqueta que es utilizada en las plantillas de correo electrónico para mapear el resultado de la importación del comprobante.
        ''' </summary>
        Public Const ResultTable As String = "{@ResultTable}"
        ''' <summary>
        ''' Etiqueta que es usada en las plantillas de correo electrónico para mapear el nombre de la compañía.
        ''' </summary>
        Public Const CompanyName As String = "{@CompanyName}"
        ''' <summary>
        ''' Etiqueta que se utiliza en las plantillas de correo electrónico para mapear el RFC del emisor del documento XML.
        ''' </summary>
        Public Const SupplierRFC As String = "{@EmisorRFC}"
        ''' <summary>
        ''' Etiqueta que se utiliza en las plantillas de correo electrónico para mapear el nombre del emisor del documento XML.
        ''' </summary>
        Public Const SupplierName As String = "{@EmisorRazonSocial}"
        ''' <summary>
        ''' Etiqueta que se utiliza en las plantillas de correo electrónico para mapear el inicio de sesión de un proveedor.
        ''' </summary>
        Public Const SupplierUserName As String = "{@UserName}"
        ''' <summary>
        ''' Etiqueta que es utilizada en las plantillas de correo electrónico para mapear la contraseña de acceso de un usuario proveedor.
        ''' </summary>
        Public Const SupplierPassword As String = "{@Password}"
        ''' <summary>
        ''' Etiqueta que se utiliza en las plantillas de correo electrónico para mapear el identificador de una factura emitida por una compañía.
        ''' </summary>
        Public Const FolioNumber As String = "{@FolioNumber}"
        ''' <summary>
        ''' Etiqueta que es utilizada en las plantillas de correo electrónico para mapear el identificador de serie que ha sido utilizado para facturas los comprobantes emitidos.
        ''' </summary>
        Public Const FolioSerie As String = "{@FolioSerie}"
        ''' <summary>
        ''' Etiqueta que es utilizada en las plantillas de correo electrónico para mapear el tipo de comprobante.
        ''' </summary>
        Public Const TypeVoucher As String = "{@TypeVoucher}"
    End Class

End Class
End Namespace
