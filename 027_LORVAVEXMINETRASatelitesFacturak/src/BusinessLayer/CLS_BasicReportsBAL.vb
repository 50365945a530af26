Imports ClosedXML
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Etiquetas
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Publics
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Reportes
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

Namespace BusinessLayer
''' <summary>
''' Registers the add-on's fixed reports with their prompts and Excel templates, and the OLAP cubes
''' built on them. Reports are found by name, so each name decides whether a run reuses an existing
''' entry or creates a new one.
''' </summary>
Public Class CLS_BasicReportsBAL

    ''' <summary>
    ''' Key passed to GetHeaderTableName to resolve the table that replaces
    ''' [FirmasFacturasRecibidas_FACTURAS] in the cycle reports.
    ''' </summary>
    Public Const ReporteCicloFirmasRecibidas As String = "FirmasFacturasRecibidas"
    Public Const ReporteCicloFirmasGenerales As String = "FirmasFacturasGenerales"
    Public Const ReporteCicloFirmasFirmadas As String = "FirmasFacturasFirmadas"
    Public Const ReporteCicloFirmasPorFirmar As String = "FirmasFacturasPorFirmar"

    Public Class CubeName
        ''' <summary>
        ''' Each cube name is both the lookup key in AddCubeReports and the cube description.
        ''' Renaming one makes the next run create a second cube instead of renaming the old one.
        ''' </summary>
        Public Const InvoicesByClient As String = "FACTURAS X CLIENTE"
        Public Const InvoicesByClientDetail As String = "FACTURAS X CLIENTE DETALLADO"
        Public Const InvoicesBySeriesClient As String = "FACTURAS X SERIE - CLIENTE"
        Public Const InvoicesByClientMonth As String = "FACTURAS X CLIENTE - MES"
        Public Const InvoicesByYearMonth As String = "FACTURAS X ANIO-MES"
    End Class

    Public Class CubeLayoutXmlFileName
        ''' <summary>
        ''' Each file name is an embedded resource, paired with the cube of the same member name in
        ''' CubeName.
        ''' </summary>
        Public Const InvoicesByClient As String = "OlapCube_Fctrk_CFDxByClient_1.xml"
        Public Const InvoicesByClientDetail As String = "OlapCube_Fctrk_CFDxByClientDet_2.xml"
        Public Const InvoicesBySeriesClient As String = "OlapCube_Fctrk_CFDxBySerieClient_3.xml"
        Public Const InvoicesByClientMonth As String = "OlapCube_Fctrk_CFDxByClientMonth_4.xml"
        Public Const InvoicesByYearMonth As String = "OlapCube_Fctrk_CFDxByYearMonth_5.xml"
    End Class

    ''' <summary>
    ''' Used as the report Description and also as the key for finding its menu entry, so both stay
    ''' tied to this text.
    ''' </summary>
    Public Shared ReadOnly REPORTNAME_INVOICE_CONSECUTIVE As String = "Reporte de Consecutivo de Facturas"

    Public Shared Sub CreateFacturakReports()
        Try
            'Se genera el reporte para obtener la ultima Factura Emitida del Cliente.
            ReporteFcturasConsecutivo()

            'Se genera el reporte de infromación de CFDIs
            ReporteCFDI()

            'Se genera el reporte de Facturas por Cliente
            ReporteFacturaPorRFC()

            'Se genera el reporte de Facturas de Clientes Mayores
            ReporteFacturasClienteMayor()

            'Se genera el reporte de información de Productos por Cliente.
            ReporteProductoPorRFC()

            ' These two reports check their stored procedure before saving and attach their own
            ' templates.
            ReporteResultadoArchivo()

            ReporteImportResult()

            ' All five cubes read from the report built by ReporteCFDIsActvs. Its id travels as
            ' text and is turned back with CInt, e.g. 42 becomes "42" and then 42 again. If that
            ' function returns 0, every newly created cube gets ReportSourceId 0.
            Dim IDR6 As Integer = 0

            IDR6 = ReporteCFDIsActvs()

            'Se generan los cubos
            AddCubeReports(CubeName.InvoicesByClient, CStr(IDR6), CubeLayoutXmlFileName.InvoicesByClient)
            AddCubeReports(CubeName.InvoicesByClientDetail, CStr(IDR6), CubeLayoutXmlFileName.InvoicesByClientDetail)
            AddCubeReports(CubeName.InvoicesBySeriesClient, CStr(IDR6), CubeLayoutXmlFileName.InvoicesBySeriesClient)
            AddCubeReports(CubeName.InvoicesByClientMonth, CStr(IDR6), CubeLayoutXmlFileName.InvoicesByClientMonth)
            AddCubeReports(CubeName.InvoicesByYearMonth, CStr(IDR6), CubeLayoutXmlFileName.InvoicesByYearMonth)

        Catch ex As Exception
            ' A failure in any step stops all later reports and cubes, and reports saved earlier
            ' stay saved. The new exception carries only the original message, with no inner
            ' exception.
            Dim errMsg As String = $"Ocurrio un error al generar los reportes de Fctrk.{vbNewLine}Error: {ex.Message}"
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Se genera el reporte para obtener la ultima Factura Emitida del Cliente.
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Private Shared Function ReporteFcturasConsecutivo() As Integer
        ' ID del reporte maestro
        Dim reportID As Integer = 0

        ' Objeto para definir el nuevo reporte
        Dim objReport As CLS_ReportInfo

        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        ' Objeto de reporte
        objReport = objReportBAL.GetReport(BasicReportsBAL.Name.FacturasConsecutivo)
        ' Unlike the other reports, this one is compared with its stored script and rebuilt when
        ' the two differ.
        Dim SPScript As String = CLS_BasicReportsDAO.GetBasicReportInvoicesConsecutiveScript()

        Dim blnSave As Boolean

        'Verificar si el reporte ya existe
        If objReport Is Nothing Then
            blnSave = True
        Else
            ' The loaded report counts as changed when its SQLStatement text differs from the
            ' new script. String.Compare is case-sensitive, so a change only in letter case also
            ' takes the delete-and-recreate path. The script is written to SQLStatement below.
            blnSave = String.Compare(objReport.SQLStatement, SPScript) <> 0
            reportID = objReport.Id
        End If

        'Verificar si el reporte ya existe
        If reportID <= 0 OrElse blnSave Then
            ' When the report is new or its script changed, a fresh CLS_ReportInfo replaces the
            ' loaded one, so the old Id is not carried over. reportID still holds the old Id for
            ' the Delete below.
            objReport = New CLS_ReportInfo()
        End If

        With objReport
            .Name = BasicReportsBAL.Name.FacturasConsecutivo
            .Description = REPORTNAME_INVOICE_CONSECUTIVE
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = SPScript
        End With

        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company_Consec
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Id_Company_Op
        End With

        'Agregar la primer pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Facturas_De
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Periodo
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Facturas_De_Op
        End With

        'Agregar la segunda pregunta a la lista
        questions.Add(question)

        ' Rebuild path: the old report is deleted, saved again as a new entry, and the menu entry
        ' that opens it is pointed at the new id. When no report existed, Delete receives 0. On
        ' the other path the loaded report is saved back without checking ActualizarPorChk, unlike
        ' the other reports in this class.
        If blnSave Then
            ' Se elimina el reporte
            objReportBAL.Delete(reportID)

            'Busca el menu para actualizar los parámetros del mismo
            Dim menuBAL As New CLS_MENU_FILE

            Dim objMenuOptionInfo As New CLS_MenuOptionInfo

            With objMenuOptionInfo
                .ItemType = CLS_MenuOptionInfo.eMenuItemType.Report
                .ShortDescription = REPORTNAME_INVOICE_CONSECUTIVE
            End With

            ' The menu entry is found by item type Report plus the short description
            ' REPORTNAME_INVOICE_CONSECUTIVE. If that constant is renamed, this lookup no longer
            ' finds entries created under the old text.
            Dim optionMenu As List(Of CLS_MenuOptionInfo) = menuBAL.FindBy(objMenuOptionInfo, False)

            ' Se inserta el nuevo reporte
            If objReport.ActualizarPorChk Then reportID = objReportBAL.Save(objReport, questions)

            If Not optionMenu Is Nothing AndAlso optionMenu.Count > 0 Then

                'Actualizar menú
                objMenuOptionInfo = optionMenu.First

                ' Menu Parameters holds the report id as text, e.g. id 57 is stored as "57". It is
                ' set after the Save above so that it takes the id from that Save. When several
                ' entries match, only the first one is updated.
                objMenuOptionInfo.Parameters = reportID.ToString

                menuBAL.Save(objMenuOptionInfo)
            End If
        Else
            ' Se inserta el nuevo reporte
            reportID = objReportBAL.Save(objReport, questions)
        End If

        'Reporte ya existe
        If objReport.Id > 0 Then reportID = objReport.Id

        'Si debe guardar el archivo de plantilla
        If objReport.ActualizarPorChk Then
            ' Adjuntar plantilla
            Dim AttachFile As Byte() = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaAdjunta.LoadFile

            Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim attachedFile As New CLS_FileAttachInfo

            With attachedFile
                .ProgramSec = Etiquetas.ProgramSec.Minetra_SAL_GRP_JURIDIC
                .IdSec = reportID
                .AttachDate = Now
                .FileName = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaAdjunta.FileName
                .FileData = AttachFile
            End With
            fileBAL.Save(attachedFile)
        End If

        Return reportID
    End Function

    ''' <summary>
    ''' Reporte de CFDIs. (Sin Imagen).
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Private Shared Function ReporteCFDI() As Integer
        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo

        Dim SPScript As String = CLS_BasicReportsDAO.GetBasicReportScript()

        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        'Verificar si el reporte ya existe
        objReport = objReportBAL.GetReport(BasicReportsBAL.Name.CFDIFacturasRecibidas)

        ' Reusing the loaded object keeps its Id for the Save below, so no second report with the
        ' same name is built here. The questions are rebuilt from scratch on every run.
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()
        End If

        ' Atributos del reporte
        With objReport
            .Name = BasicReportsBAL.Name.CFDIFacturasRecibidas
            .Description = BasicReportsBAL.Label.CfdiRec
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = SPScript
        End With

        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Id_Company_Op
        End With

        ' Se agrega la primera pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo

        ' Atributos del reporte
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_CfdiPeriodo
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Periodo
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Facturas_De_Op
        End With

        ' Se agrega la segunda pregunta a la lista
        questions.Add(question)

        'Si se va a guardar el reporte
        If objReport.ActualizarPorChk Then
            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)
        End If

        'Reporte ya existe
        If objReport.Id > 0 Then
            ' A loaded report keeps its own Id. A new one takes the id returned by Save, which
            ' stays 0 when ActualizarPorChk is false.
            intReportId = objReport.Id
        Else
            intReportId = intReportId
        End If

        'Si debe guardar el archivo de plantilla
        If objReport.ActualizarPorChk Then

            'Adjuntar plantilla
            Dim AttachFile As Byte() = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaSinImagenAdjunta.LoadFile

            'Guardar archivo seleccionado
            Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim attachedFile As New CLS_FileAttachInfo

            With attachedFile
                .ProgramSec = Etiquetas.ProgramSec.Minetra_SAL_GRP_JURIDIC
                ' The template is keyed by the report id settled above. It is saved only when
                ' ActualizarPorChk is set, on every such run.
                .IdSec = intReportId
                .AttachDate = Now
                .FileName = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaSinImagenAdjunta.FileName
                .FileData = AttachFile
            End With
            fileBAL.Save(attachedFile)
        End If

        Return intReportId
    End Function


    ''' <summary>
    ''' Reporte de Facturas por RFC
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Private Shared Function ReporteFacturaPorRFC() As Integer
        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo

        Dim SPScript As String = CLS_BasicReportsDAO.GetBasicReportByClientScript()

        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        'Verificar si el reporte ya existe
        objReport = objReportBAL.GetReport(BasicReportsBAL.Name.FacturasPorCliente)

        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()
        End If

        ' Atributos del reporte
        With objReport
            .Name = BasicReportsBAL.Name.FacturasPorCliente
            .Description = BasicReportsBAL.Label.FactClie
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = SPScript
        End With

        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Id_Company_Op
        End With

        ' Se agrega la primera pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo

        ' Atributos del reporte
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_CfdiPeriodo
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Periodo
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Facturas_De_Op
        End With

        ' Se agrega la segunda pregunta a la lista
        questions.Add(question)

        'Objeto que va a contener la tercer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Customer
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Clie
            .FieldType = BasicReportsBAL.Tags.Cust_Id_Type
            .CompareOperator = BasicReportsBAL.Tags.Cust_Id_Op
            ' GetOrCreateRFCHelp is called on every run, before ActualizarPorChk is checked.
            .HelpId = DefaultBooks.Client.GetOrCreateRFCHelp()
        End With

        'Agregar la tercer pregunta a la lista
        questions.Add(question)


        'Si se va a guardar el reporte
        If objReport.ActualizarPorChk Then
            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)
        End If

        'Reporte ya existe
        If objReport.Id > 0 Then
            intReportId = objReport.Id
        Else
            intReportId = intReportId
        End If

        'Si debe guardar el archivo de plantilla
        If objReport.ActualizarPorChk Then
            ' Adjuntar plantilla
            Dim AttachFile As Byte() = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaAdjunt.LoadFile


            ' Guardar archivo seleccionado
            Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim attachedFile As New CLS_FileAttachInfo

            With attachedFile
                .ProgramSec = Etiquetas.ProgramSec.Minetra_SAL_GRP_JURIDIC
                .IdSec = intReportId
                .AttachDate = Now
                .FileName = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaAdjunt.FileName
                .FileData = AttachFile
            End With
            fileBAL.Save(attachedFile)
        End If

        Return intReportId
    End Function

    ''' <summary>
    ''' Reporte de Productos Por Cliente.
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Private Shared Function ReporteProductoPorRFC() As Integer
        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo

        Dim SPScript As String = CLS_BasicReportsDAO.GetBasicReportProdByClientScript()

        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        'Verificar si el reporte ya existe
        objReport = objReportBAL.GetReport(BasicReportsBAL.Name.ProductoXCliente)

        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()
        End If

        ' Atributos del reporte
        With objReport
            .Name = BasicReportsBAL.Name.ProductoXCliente
            .Description = BasicReportsBAL.Label.ProdClie
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = SPScript
        End With

        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company_Prod
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Id_Company_Op
        End With

        ' Se agrega la primera pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo

        ' Atributos del reporte
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_CfdiPerio_Prod
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Periodo
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Facturas_De_Op
        End With

        ' Se agrega la segunda pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la tercera pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Customer_Prod
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Clie
            .FieldType = BasicReportsBAL.Tags.Cust_Id_Type
            .CompareOperator = BasicReportsBAL.Tags.Cust_Id_Op
            .HelpId = DefaultBooks.Client.GetOrCreateRFCHelp()
        End With

        'Agregar la tercer pregunta a la lista
        questions.Add(question)

        'Si se va a guardar el reporte
        If objReport.ActualizarPorChk Then
            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)
        End If

        'Reporte ya existe
        If objReport.Id > 0 Then
            intReportId = objReport.Id
        Else
            intReportId = intReportId
        End If

        'Si debe guardar el archivo de plantilla
        If objReport.ActualizarPorChk Then
            ' Adjuntar plantilla
            Dim AttachFile As Byte() = BasicReportsByPlaform.Platforms.Istmo.Clientes.Plantillaxprod.LoadFile


            ' Guardar archivo seleccionado
            Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim attachedFile As New CLS_FileAttachInfo

            With attachedFile
                .ProgramSec = Etiquetas.ProgramSec.Minetra_SAL_GRP_JURIDIC
                .IdSec = intReportId
                .AttachDate = Now
                .FileName = BasicReportsByPlaform.Platforms.Istmo.Clientes.Plantillaxprod.FileName
                .FileData = AttachFile
            End With
            fileBAL.Save(attachedFile)
        End If

        Return intReportId
    End Function

    ''' <summary>
    ''' Reporte de Facturas Cliente Mayor.
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Private Shared Function ReporteFacturasClienteMayor() As Integer
        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo

        Dim SPScript As String = CLS_BasicReportsDAO.GetBasicReportByClienteMayorScript()

        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        'Verificar si el reporte ya existe
        objReport = objReportBAL.GetReport(BasicReportsBAL.Name.FacturasClientesMayores)

        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()
        End If

        ' Atributos del reporte
        With objReport
            .Name = BasicReportsBAL.Name.FacturasClientesMayores
            .Description = BasicReportsBAL.Label.FactByCust
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = SPScript
        End With

        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Id_Company_Op
        End With

        ' Se agrega la primera pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo

        ' Atributos del reporte
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_CfdiPeriodo
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Periodo
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Facturas_De_Op
        End With

        ' Se agrega la segunda pregunta a la lista
        questions.Add(question)

        'Si se va a guardar el reporte
        If objReport.ActualizarPorChk Then
            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)
        End If

        'Reporte ya existe
        If objReport.Id > 0 Then
            intReportId = objReport.Id
        Else
            intReportId = intReportId
        End If

        'Si debe guardar el archivo de plantilla
        If objReport.ActualizarPorChk Then
            ' Adjuntar plantilla
            Dim AttachFile As Byte() = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaxclienteMayor.LoadFile


            ' Guardar archivo seleccionado
            Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim attachedFile As New CLS_FileAttachInfo

            With attachedFile
                .ProgramSec = Etiquetas.ProgramSec.Minetra_SAL_GRP_JURIDIC
                .IdSec = intReportId
                .AttachDate = Now
                .FileName = BasicReportsByPlaform.Platforms.Istmo.Clientes.PlantillaxclienteMayor.FileName
                .FileData = AttachFile
            End With
            fileBAL.Save(attachedFile)
        End If

        Return intReportId
    End Function

    ''' <summary>
    ''' Builds the CFDIsActvs report that the five cubes use as their source. Unlike the other
    ''' reports it attaches no Excel template.
    ''' </summary>
    Private Shared Function ReporteCFDIsActvs() As Integer
        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo

        Dim SPScript As String = CLS_BasicReportsDAO.GetBasicReportCFDsActvs()

        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        'Verificar si el reporte ya existe
        objReport = objReportBAL.GetReport(BasicReportsBAL.Name.CFDIsActvs)

        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()
        End If

        ' Atributos del reporte
        With objReport
            .Name = BasicReportsBAL.Name.CFDIsActvs
            .Description = BasicReportsBAL.Label.CFDIsActvs
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = SPScript
        End With

        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Id_Company_Op
        End With

        ' Se agrega la primera pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo

        ' Atributos del reporte
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_CfdiPeriodo
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Periodo
            .FieldType = BasicReportsBAL.Tags.Id_Company_Type
            .CompareOperator = BasicReportsBAL.Tags.Facturas_De_Op
        End With

        ' Se agrega la segunda pregunta a la lista
        questions.Add(question)

        'Si se va a guardar el reporte
        If objReport.ActualizarPorChk Then
            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)
        End If

        'Reporte ya existe
        If objReport.Id > 0 Then
            intReportId = objReport.Id
        Else
            intReportId = intReportId
        End If

        ' Se libera al reporte
        objReport = Nothing

        ' This id becomes the cube source. It is 0 when the report is new and ActualizarPorChk is
        ' false.
        Return intReportId
    End Function

    ''' <summary>
    ''' Se genera el reporte base.....
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Public Function ReporteBaseFirmasDeFacturasRecibidas(ByVal IdCiclo As Integer) As Integer
        ' Builds the received-invoices signature report for one fiscal cycle by filling table-name
        ' placeholders and the cycle id into the SQL template. This variant also fills
        ' [HEFOS_FACTURAS].
        Dim ScriptSql As String
        Dim strFirmasFacturasRecibidas_FACTURAS As String
        Dim strHCFD_FACTURAS As String
        Dim strHFISC_FACTURAS As String
        Dim strHEFOS_FACTURAS As String

        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo
        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL

        Dim objMAESTRA As New CLS_MAESTRA

        ' The table names come from CLS_MAESTRA by key and are spliced into the SQL text exactly
        ' as returned.
        strFirmasFacturasRecibidas_FACTURAS = objMAESTRA.GetHeaderTableName(ReporteCicloFirmasRecibidas)
        strHCFD_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoCFD)
        strHEFOS_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoEFOS)
        strHFISC_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoFISC)

        ScriptSql = GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasAnuales_CICLO.ToString()
        ScriptSql = ScriptSql.Replace("[FirmasFacturasRecibidas_FACTURAS]", strFirmasFacturasRecibidas_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HCFD_FACTURAS]", strHCFD_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HEFOS_FACTURAS]", strHEFOS_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HFISC_FACTURAS]", strHFISC_FACTURAS)
        ' IdCiclo is inserted as its decimal text, e.g. cycle 7 turns every "[ID_CICLO_EJERCICIO]"
        ' into 7. The report stores this finished SQL, not the template, so all placeholders are
        ' filled before saving.
        ScriptSql = ScriptSql.Replace("[ID_CICLO_EJERCICIO]", IdCiclo)

        ' The report is looked up by a fixed name that does not include IdCiclo. Once it exists,
        ' it is returned unchanged and the SQL built above for a later cycle is discarded. The
        ' stored script keeps the cycle id of the run that created it.
        objReportBAL = New CLS_ReportBAL()

        ' Se consulta al reporte por su nombre para verificar su existencia.
        objReport = objReportBAL.GetReport(Reporte.ReporteBaseFirmasDeFacturasRecibidasAnuales)

        ' Si no existe, se crea el objeto que define al reporte
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()

            ' Atributos del reporte
            With objReport
                .Name = Reporte.ReporteBaseFirmasDeFacturasRecibidasAnuales
                .Description = "PARA LOS CLIENTES EN ISTMO"
                .ReportType = CLS_ReportInfo.eReportType.SqlStatement
                .SQLStatement = ScriptSql
            End With
            'Preguntas
            Dim questions As List(Of CLS_ReportQuestionInfo)
            Dim question As CLS_ReportQuestionInfo
            ' Arreglo de preguntas
            questions = New List(Of CLS_ReportQuestionInfo)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo
            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.AREA
                .FilterPrompt = "Area"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)
            question = New CLS_ReportQuestionInfo
            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.DEPARTAMENTO
                .FilterPrompt = "Dpto"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)

            'Reporte ya existe
            If objReport.Id > 0 Then
                intReportId = objReport.Id
            Else
                intReportId = intReportId
            End If

            ' Se libera al reporte
            objReport = Nothing
            Return intReportId
        Else
            ' An existing report is returned as it is; its script and questions are not touched.
            Return objReport.Id
        End If

    End Function

    ''' <summary>
    ''' Se genera el reporte base.....
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Public Function ReporteBaseFirmasDeFacturasRecibidasGenerales(ByVal IdCiclo As Integer) As Integer
        ' Same pattern as the annual report, with three table placeholders and no
        ' [HEFOS_FACTURAS].
        Dim ScriptSql As String
        Dim strFirmasFacturasRecibidas_FACTURAS As String
        Dim strHCFD_FACTURAS As String
        Dim strHFISC_FACTURAS As String

        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo
        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL

        Dim objMAESTRA As New CLS_MAESTRA

        strFirmasFacturasRecibidas_FACTURAS = objMAESTRA.GetHeaderTableName(ReporteCicloFirmasRecibidas)
        strHCFD_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoCFD)
        strHFISC_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoFISC)

        ScriptSql = GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasGenerales_CICLO.ToString()
        ScriptSql = ScriptSql.Replace("[FirmasFacturasRecibidas_FACTURAS]", strFirmasFacturasRecibidas_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HCFD_FACTURAS]", strHCFD_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HFISC_FACTURAS]", strHFISC_FACTURAS)
        ScriptSql = ScriptSql.Replace("[ID_CICLO_EJERCICIO]", IdCiclo)

        Dim SPScript As String = ScriptSql

        ' Fixed report name without the cycle, so only the first cycle's SQL is ever stored.
        objReportBAL = New CLS_ReportBAL()

        ' Se consulta al reporte por su nombre para verificar su existencia.
        objReport = objReportBAL.GetReport(Reporte.ReporteBaseFirmasDeFacturasRecibidasTotales)
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()

            ' Atributos del reporte
            With objReport
                .Name = Reporte.ReporteBaseFirmasDeFacturasRecibidasTotales
                .Description = "PARA LOS CLIENTES DE ISTMO"
                .ReportType = CLS_ReportInfo.eReportType.SqlStatement
                .SQLStatement = SPScript
            End With


            'Preguntas
            Dim questions As List(Of CLS_ReportQuestionInfo)
            Dim question As CLS_ReportQuestionInfo
            ' Arreglo de preguntas
            questions = New List(Of CLS_ReportQuestionInfo)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo
            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.AREA
                .FilterPrompt = "Area"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            question = New CLS_ReportQuestionInfo
            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.DEPARTAMENTO
                .FilterPrompt = "Dpto"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)

            'Reporte ya existe
            If objReport.Id > 0 Then
                intReportId = objReport.Id
            Else
                intReportId = intReportId
            End If

            ' Se libera al reporte
            objReport = Nothing

            Return intReportId
        Else
            Return objReport.Id

        End If

    End Function

    ''' <summary>
    ''' Se genera el reporte base.....
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Public Function ReporteBaseFirmasDeFacturasRecibidasFirmadas(ByVal IdCiclo As Integer) As Integer
        Dim ScriptSql As String
        Dim strFirmasFacturasRecibidas_FACTURAS As String
        Dim strHCFD_FACTURAS As String
        Dim strHFISC_FACTURAS As String
        Dim strHFIRMAS_FACTURAS As String

        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo
        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL

        Dim objMAESTRA As New CLS_MAESTRA
        strFirmasFacturasRecibidas_FACTURAS = objMAESTRA.GetHeaderTableName(ReporteCicloFirmasRecibidas)
        strHCFD_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoCFD)
        strHFISC_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoFISC)
        strHFIRMAS_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoFirmas)

        ScriptSql = GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasFirmadas_CICLO.ToString()
        ScriptSql = ScriptSql.Replace("[FirmasFacturasRecibidas_FACTURAS]", strFirmasFacturasRecibidas_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HCFD_FACTURAS]", strHCFD_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HFIRMAS_FACTURAS]", strHFIRMAS_FACTURAS)
        ScriptSql = ScriptSql.Replace("[ID_CICLO_EJERCICIO]", IdCiclo)

        ' Fixed report name without the cycle, so only the first cycle's SQL is ever stored.
        objReportBAL = New CLS_ReportBAL()

        ' Se consulta al reporte por su nombre para verificar su existencia.
        objReport = objReportBAL.GetReport(Reporte.ReporteBaseFirmasDeFacturasRecibidasFirmadas)
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()

            ' Atributos del reporte
            With objReport
                .Name = Reporte.ReporteBaseFirmasDeFacturasRecibidasFirmadas
                .Description = "Muestra Firmas de Facturas Recibidas Firmadas"
                .ReportType = CLS_ReportInfo.eReportType.SqlStatement
                .SQLStatement = ScriptSql
            End With

            'Preguntas
            Dim questions As List(Of CLS_ReportQuestionInfo)
            Dim question As CLS_ReportQuestionInfo
            ' Arreglo de preguntas
            questions = New List(Of CLS_ReportQuestionInfo)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo
            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.AREA
                .FilterPrompt = "Area"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo

            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.DEPARTAMENTO
                .FilterPrompt = "Dpto"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo

            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.USUARIO
                .FilterPrompt = DB_eBook_v82_463.Campos.USUARIO
                .FieldType = CLS_ReportQuestionInfo.eFieldType.eString
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
                .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVar.User
                ' The USUARIO prompt takes its value from the User environment variable and is
                ' marked SoloLectura, so it is not typed in by the person running the report.
                .SoloLectura = True

            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)
            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)

            'Reporte ya existe
            If objReport.Id > 0 Then
                intReportId = objReport.Id
            Else
                intReportId = intReportId
            End If

            ' Se libera al reporte
            objReport = Nothing

            Return intReportId
        Else
            Return objReport.Id

        End If

    End Function

    ''' <summary>
    ''' Se genera el reporte base.....
    ''' </summary>
    ''' <returns>El Id del reporte generado.</returns>
    Public Function ReporteBaseFirmasDeFacturasRecibidasPorRealizar(ByVal IdCiclo As Integer) As Integer
        Dim ScriptSql As String
        Dim strFirmasFacturasRecibidas_FACTURAS As String
        Dim strHCFD_FACTURAS As String
        Dim strHFISC_FACTURAS As String
        Dim strHFIRMAS_FACTURAS As String
        Dim strFirmas As String

        Dim intReportId As Integer = 0

        ' Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo
        ' Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL

        Dim objMAESTRA As New CLS_MAESTRA
        strFirmasFacturasRecibidas_FACTURAS = objMAESTRA.GetHeaderTableName(ReporteCicloFirmasRecibidas)
        strHCFD_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoCFD)
        strHFISC_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoFISC)
        strHFIRMAS_FACTURAS = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.HistoricoFirmas)
        strFirmas = objMAESTRA.GetHeaderTableName(DB_eBook_v82_463.Singular.Firma)

        ScriptSql = GET_RFC_BY_ReporteBaseFirmasDeFacturasRecibidasPorRealizar_CICLO.ToString()
        ScriptSql = ScriptSql.Replace("[FirmasFacturasRecibidas_FACTURAS]", strFirmasFacturasRecibidas_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HCFD_FACTURAS]", strHCFD_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HFISC_FACTURAS]", strHFISC_FACTURAS)
        ScriptSql = ScriptSql.Replace("[HFIRMAS_FACTURAS]", strHFIRMAS_FACTURAS)
        ScriptSql = ScriptSql.Replace("[Firmas]", strFirmas)
        ' Here ToUpper runs on the whole script before the cycle id goes in, so all of the stored
        ' SQL is upper case, quoted literals included. The "[ID_CICLO_EJERCICIO]" search still
        ' matches because that placeholder is already upper case.
        ScriptSql = ScriptSql.ToUpper.Replace("[ID_CICLO_EJERCICIO]", IdCiclo)

        ' Fixed report name without the cycle, so only the first cycle's SQL is ever stored.
        objReportBAL = New CLS_ReportBAL()

        ' Se consulta al reporte por su nombre para verificar su existencia.
        objReport = objReportBAL.GetReport(Reporte.ReporteBaseFirmasDeFacturasRecibidasPorRealizar)
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()

            ' Atributos del reporte
            With objReport
                .Name = Reporte.ReporteBaseFirmasDeFacturasRecibidasPorRealizar
                .Description = "Muestra Firmas de Facturas Recibidas"
                .ReportType = CLS_ReportInfo.eReportType.SqlStatement
                .SQLStatement = ScriptSql
            End With

            'Preguntas
            Dim questions As List(Of CLS_ReportQuestionInfo)
            Dim question As CLS_ReportQuestionInfo
            ' Arreglo de preguntas
            questions = New List(Of CLS_ReportQuestionInfo)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo
            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.AREA
                .FilterPrompt = "Area"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo

            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.DEPARTAMENTO
                .FilterPrompt = "Dpto"
                .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            ' Codigo que se utiliza para crear nuevas preguntas en caso de ser necesario.
            question = New CLS_ReportQuestionInfo

            ' Atributos del reporte
            With question
                ' Atributos de la pregunta
                .FilterName = Constante.USUARIO
                .FilterPrompt = DB_eBook_v82_463.Campos.USUARIO
                .FieldType = CLS_ReportQuestionInfo.eFieldType.eString
                .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
                .EnvironmentVariable = CLS_ReportQuestionInfo.eEnvironmentVar.User
                .SoloLectura = True
            End With
            ' El arreglo se le agrega la pregunta
            questions.Add(question)

            ' Se inserta el nuevo reporte
            intReportId = objReportBAL.Save(objReport, questions)

            'Reporte ya existe
            If objReport.Id > 0 Then
                intReportId = objReport.Id
            Else
                intReportId = intReportId
            End If

            ' Se libera al reporte
            objReport = Nothing

            Return intReportId
        Else
            Return objReport.Id

        End If

    End Function

    ''' <summary>
    ''' Determina si se cumple los requisitos para la existencia de un procedimiento para el reporte de VM32
    ''' </summary>
    Public Function VerifyGetCFDIProcedure() As Boolean
        Return (New CLS_BasicReportsDAO).VerifyGetCFDIProcedure()
    End Function

    ''' <summary>
    ''' Determina si se cumple los requisitos para la existencia de un procedimiento para el reporte de VM32
    ''' </summary>
    Public Function VerifyGetCFDIRecibidoProcedure() As Boolean
        Return (New CLS_BasicReportsDAO).VerifyGetCFDIRecibidoProcedure()
    End Function

    ''' <summary>
    ''' Report "ResultadoArchivo", found by this literal name. It has five prompts: the first three
    ''' are plain strings and the last two are dtCboPmySql combos.
    ''' </summary>
    Private Shared Function ReporteResultadoArchivo() As Integer
        Dim intReportId As Integer = 0
        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo


        'Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo
        Dim strReportName As String = "ResultadoArchivo"

        ' String.Format puts SPResultName into the {0} slot of spGetResultFile. Any other literal
        ' brace in that script must be doubled as {{ or }}, or Format throws FormatException.
        Dim strSQLStatement As String = String.Format(BasicReportsByPlaform.Platforms.Istmo.Clientes.DIOTScript.spGetResultFile, BasicReportsByPlaform.Platforms.Istmo.Clientes.DIOTScript.SPResultName)

        'Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        'Se consulta al reporte por su nombre para verificar su existencia.
        objReport = objReportBAL.GetReport(strReportName)
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()
        End If

        ' Atributos del reporte
        With objReport
            .Name = strReportName
            .Description = "Resultado de Archivo"
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = strSQLStatement
        End With

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company_Diot
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa_Diot
            .FieldType = CLS_ReportQuestionInfo.eFieldType.eString
            .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
        End With

        'Agregar la primer pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo

        ' Atributos del reporte
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Fecha_Rev
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_FechaRev
            .FieldType = CLS_ReportQuestionInfo.eFieldType.eString
            .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
        End With

        ' Se agrega la segunda pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la tercer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Diot_Filtro3
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Diot_Filtro3
            .FieldType = CLS_ReportQuestionInfo.eFieldType.eString
            .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
        End With

        ' Se agrega la tercer pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la cuarta pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Diot_Filtro4
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Diot_Filtro4
            .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
            .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
        End With

        ' Se agrega la cuarta pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la quinta pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Diot_Filtro5
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Diot_Filtro5
            .FieldType = CLS_ReportQuestionInfo.eFieldType.dtCboPmySql
            .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
        End With

        ' Se agrega la quinta pregunta a la lista
        questions.Add(question)

        If objReport.ActualizarPorChk Then

            'Verificar que existe la plantilla del reporte
            CLS_BasicReportsDAO.VerifiySPGetResultFile()
            intReportId = objReportBAL.Save(objReport, questions)
        End If
        'Reporte ya existe
        If objReport.Id > 0 Then
            intReportId = objReport.Id
        Else
            intReportId = intReportId
        End If

        If objReport.ActualizarPorChk Then
            'Adjuntar plantilla
            Dim AttachFile As Byte() = BasicReportsByPlaform.Platforms.Istmo.Clientes.FileAttachment.LoadFile
            Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim attachedFile As New CLS_FileAttachInfo

            With attachedFile
                .ProgramSec = Etiquetas.ProgramSec.Minetra_SAL_GRP_JURIDIC
                .IdSec = intReportId
                .AttachDate = Now
                .FileName = BasicReportsByPlaform.Platforms.Istmo.Clientes.FileAttachment.FileName
                .FileData = AttachFile
            End With
            fileBAL.Save(attachedFile)
        End If
        Return intReportId

    End Function

    ''' <summary>
    ''' Report "ResultadoImportacion", found by this literal name, with two string prompts.
    ''' </summary>
    Private Shared Function ReporteImportResult() As Integer
        Dim intReportId As Integer = 0
        Dim questions As List(Of CLS_ReportQuestionInfo)
        Dim question As CLS_ReportQuestionInfo

        'Objeto que se utiliza para definir al nuevo reporte
        Dim objReport As CLS_ReportInfo
        Dim strReportName As String = "ResultadoImportacion"

        ' Same rule as ResultadoArchivo: SPImportResultName fills {0}, and any other brace in
        ' spGetImportResult must be doubled.
        Dim strSQLStatement As String = String.Format(BasicReportsByPlaform.Platforms.Istmo.Clientes.DIOTScript.spGetImportResult, BasicReportsByPlaform.Platforms.Istmo.Clientes.DIOTScript.SPImportResultName)

        'Objeto de la logica de negocios de reportes
        Dim objReportBAL As CLS_ReportBAL = New CLS_ReportBAL()

        'Se consulta al reporte por su nombre para verificar su existencia.
        objReport = objReportBAL.GetReport(strReportName)
        If objReport Is Nothing OrElse objReport.Id <= 0 Then
            objReport = New CLS_ReportInfo()
        End If

        ' Atributos del reporte
        With objReport
            .Name = strReportName
            .Description = "Resultado de Importación"
            .ReportType = CLS_ReportInfo.eReportType.SqlStatement
            .SQLStatement = strSQLStatement
        End With

        'Formatear las preguntas
        questions = New List(Of CLS_ReportQuestionInfo)

        ' Objeto que va a contener la primer pregunta
        question = New CLS_ReportQuestionInfo

        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Id_Company_Diot
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_Empresa_Diot
            .FieldType = CLS_ReportQuestionInfo.eFieldType.eString
            .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
        End With

        'Agregar la primer pregunta a la lista
        questions.Add(question)

        ' Objeto que va a contener la segunda pregunta
        question = New CLS_ReportQuestionInfo

        ' Atributos del reporte
        With question
            .FilterName = BasicReportsBAL.Tags.Tag_Fecha_Rev
            .FilterPrompt = BasicReportsBAL.Tags.Prompt_FechaRev
            .FieldType = CLS_ReportQuestionInfo.eFieldType.eString
            .CompareOperator = CLS_ReportQuestionInfo.eCompareType.eEqual
        End With

        ' Se agrega la segunda pregunta a la lista
        questions.Add(question)

        If objReport.ActualizarPorChk Then

            ' Runs before Save, so a failure here leaves the import report unsaved.
            CLS_BasicReportsDAO.VerifiySPGetImportResult()

            intReportId = objReportBAL.Save(objReport, questions)
        End If
        'Reporte ya existe
        If objReport.Id > 0 Then
            intReportId = objReport.Id
        Else
            intReportId = intReportId
        End If

        If objReport.ActualizarPorChk Then
            'Adjuntar plantilla
            Dim AttachFile As Byte() = BasicReportsByPlaform.Platforms.Istmo.Clientes.FileAttachmentImport.LoadFile
            Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim attachedFile As New CLS_FileAttachInfo

            With attachedFile
                .ProgramSec = Etiquetas.ProgramSec.Minetra_SAL_GRP_JURIDIC
                .IdSec = intReportId
                .AttachDate = Now
                .FileName = BasicReportsByPlaform.Platforms.Istmo.Clientes.FileAttachmentImport.FileName
                .FileData = AttachFile
            End With
            fileBAL.Save(attachedFile)
        End If
        Return intReportId

    End Function

    ''' <summary>
    ''' Creates one OLAP cube over report strReportId and attaches its XML layout. The function has
    ''' no Return, so it yields 0 on every path, and the shown callers ignore the value.
    ''' </summary>
    Private Shared Function AddCubeReports(strCubeName As String, strReportId As String, cubeFilePath As String) As Integer
        Try
            'Buscar si el cubo ya existe
            Dim CubeOLAP As New CLS_OLAPCubeInfo
            CubeOLAP.Name = strCubeName

            Dim CubeBAL As New CLS_OLAPCube

            Dim existingCubes As List(Of CLS_OLAPCubeInfo) = CubeBAL.FindBy(CubeOLAP)

            ' A cube is created only when no cube with this name exists. An existing cube is left
            ' as it is, so a changed layout file or a new source report id never reaches it.
            If existingCubes Is Nothing OrElse existingCubes.Count <= 0 Then
                Dim CubeReportID As Integer = 0

                'Crear cubo
                CubeOLAP = New CLS_OLAPCubeInfo With {
                                                        .Name = strCubeName,
                                                        .Description = strCubeName,
                                                        .ReportSourceId = CInt(strReportId),
                                                        .AllowExportExcel = True,
                                                        .AllowPrintPreview = True
                                                        }

                ' Save returns the new cube id, which the layout attachment needs as its IdSec.
                CubeReportID = CubeBAL.Save(CubeOLAP)
                CubeOLAP.Id = CubeReportID

                Dim CubeAttach As Byte()
                ' cubeFilePath is an embedded resource name, so each CubeLayoutXmlFileName
                ' constant must match a resource in the assembly. The same text is stored as the
                ' attachment FileName.
                CubeAttach = CLS_ReflectionDAO.LoadEmbeddedFileResource(cubeFilePath)

                Dim fileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                Dim attachedFile As New CLS_FileAttachInfo

                'Agregar archivo XML al cubo
                With attachedFile
                    ' Cube layouts are filed under CLS_ReportesCubeBAL.cProgramSec, not the
                    ' ProgramSec used for the reports' Excel templates.
                    .ProgramSec = CLS_ReportesCubeBAL.cProgramSec
                    .IdSec = CubeReportID
                    .AttachDate = Now
                    .FileName = cubeFilePath
                    .FileData = CubeAttach
                End With

                fileBAL.Save(attachedFile)
            End If

        Catch ex As Exception
            Dim ErrorMessage As String = ($"Ocurrio un error al generar la plantilla de la Factura MP.{ vbNewLine}Error:{ex.Message}")
            Console.WriteLine(ErrorMessage)
            ' Only the message is carried over; the original exception type and stack are not
            ' attached.
            Throw New Exception(ErrorMessage)
        End Try

    End Function

End Class
End Namespace
